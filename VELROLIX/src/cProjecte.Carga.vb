' Loads one network's data from the geodatabase into the shared fields of cProjecte and runs
' per-node and per-hydrant calculations over those fields. Each loader builds a helper class,
' stores its list or dictionary in a class field, and often disposes the helper.
' InicializarTopologia and InicialitzarRedCompleja chain the loads in order: meta, then parcels,
' then nodes keyed into DicNodos, then arcs resolved against DicNodos and split into ordinary and
' mesh ("M") lists, then links and validation. Later loaders read earlier fields, so call order
' matters. Option Compare Text makes string tests such as TIPUS = "M" and DNForzado = "SI"
' case-insensitive.
Option Compare Text

Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI

Partial Public Class cProjecte

    ''' <summary>
    ''' Runs the opening-probability calculation for every node in the given month. It needs a meta
    ''' entry for the current sRED and returns silently without one. bToma, set by Get_ListMeta,
    ''' picks the outlet formula or the hydrant (HID) formula. A single oNodo2 instance is reused,
    ''' so SetCFCNode must run before each node's calculation.
    ''' </summary>
    Public Sub CalcularProbabilitatAbertura2(lNodos As List(Of cNodos), iMes As Short)
        Dim oNodo As cNodos
        Dim oNodo2 As New cNodos
        Dim bUsaVarP As Boolean
        Dim oMeta As cMeta = lMeta.Find(Function(w) w.NomRed = sRED)

        If oMeta Is Nothing Then Exit Sub
        bUsaVarP = oMeta.bUsaVarp
        Dim oLTab_VariacionP As New List(Of cTab_VariacionP)

        If bUsaVarP = True Then
            oLTab_VariacionP = lTab_VariacionP
        End If

        For Each oNodo In lNodos
            oNodo.iMes = iMes
            oNodo2.SetCFCNode(oNodo)
            If bToma = True Then
                oNodo2.CalcularProbabilidadAbertura(oNodo)
            Else
                oNodo2.CalcularProbabilidadAberturaHID(oNodo)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sizes each hydrant from the node behind its grouping: Agrupacio gives the parcel, and the
    ''' parcel's ID_ARQUETA gives the node. Results are copied onto the hydrant only when
    ''' DimensionaHidrante returns something, so a Nothing result leaves the hydrant's previous
    ''' values in place.
    ''' </summary>
    Public Sub HidrantesDimensionar(lHidrantes As List(Of cHidrantes), PDinVHVLimit As Double, sRed As String)
        Dim sparc As String
        Try

            For Each oHid In lHidrantes
                sparc = oHid.Agrupacio
                Dim oParcela As cParcelas = lParceles.Find(Function(w) w.ID = sparc)
                Dim oNodo As cNodos = Nothing
                If oParcela IsNot Nothing Then
                    oNodo = GetNodo(oParcela.ID_ARQUETA)
                End If
                If oNodo Is Nothing Then
                    ' Return ends the whole loop, so hydrants after the first one without a node
                    ' keep their old values.
                    MsgBox("Hidrante (OID=" & oHid.OBJECTID & " ) sin agrupación  " & sparc, MsgBoxStyle.Exclamation, "SIGOPRAM")
                    Return
                End If

                Dim oReturnHid As cDimensionadoHidrante
                Dim sDiamHid As String
                ' A forced diameter ("SI") passes the current DNCuello through to
                ' DimensionaHidrante. Nothing lets the sizing choose the diameter.
                If oHid.DNForzado = "SI" Then
                    sDiamHid = oHid.DNCuello
                Else
                    sDiamHid = Nothing
                End If
                oReturnHid = oNodo.DimensionaHidrante(Me, sRed, PDinVHVLimit, sDiamHid)
                If oReturnHid IsNot Nothing Then
                    oHid.oNode = oNodo
                    oHid.DNCuello = oReturnHid.DNCuello
                    oHid.lDimensionaTomas = oReturnHid.lDimesionaTomas
                    oHid.NTomas = oReturnHid.NTomas
                    oHid.Qls = oReturnHid.Qls
                    oHid.Tipo = oReturnHid.Tipo
                    oHid.Tipo2 = oReturnHid.Tipo2
                    oHid.Tipo3 = oReturnHid.Tipo3
                    ' Se pasan de este Modulo para no machacarlos por el userform
                    oHid.reduct_P = oReturnHid.reduct_P
                    If oReturnHid.oTab_Hidrante Is Nothing Then
                        oHid.Precio = 0
                    Else
                        oHid.Precio = oReturnHid.oTab_Hidrante.Precio
                    End If
                    oHid.RelPEstMinPTarat = oReturnHid.RelPestMinPTarat
                    ' Pressures come from the first outlet in the list. An empty list raises an
                    ' exception, which the Catch below reports, and the remaining hydrants are
                    ' skipped.
                    oHid.PDinamica = oReturnHid.lDimesionaTomas(0).PDinHID
                    oHid.PEstatica = oReturnHid.lDimesionaTomas(0).PEstHID
                    ' Counts the outlets flagged for placement. For example, three outlets with
                    ' one flagged give NTomas_Col = 1 and Obra "SI". Zero flagged gives Obra "NO".
                    oHid.NTomas_Col = oReturnHid.lDimesionaTomas.FindAll(Function(w) w.bcolocaToma).Count
                    If oHid.NTomas_Col = 0 Then
                        oHid.Obra = "NO"
                    Else
                        oHid.Obra = "SI"
                    End If
                End If
            Next
        Catch ex As Exception
            ' sparc holds the grouping of the hydrant being processed. It is Nothing if the
            ' failure happens before the first assignment, and then it shows as empty text.
            MsgBox("Error Hidrante " & sparc & vbCrLf & ex.Message & ex.StackTrace)

        End Try

    End Sub
    ''' <summary>
    ''' Groups the ordinary arcs (lArcos) into branches by iRamalId, one cRamals per distinct id.
    ''' For example, arcs with ids 5, 5 and 7 give two branches holding two arcs and one arc. Mesh
    ''' arcs in lArcosMalla are not included.
    ''' </summary>
    Public Function GetRamals() As List(Of cRamals)
        Dim lRamals As New List(Of cRamals)
        Dim ilRamId As List(Of Integer) = lArcos.Select(Function(w) w.iRamalId).ToList

        ilRamId = ilRamId.Distinct.ToList
        For Each iRamId As Integer In ilRamId
            Dim oRamal As New cRamals
            oRamal.lArcos = lArcos.FindAll(Function(w) w.iRamalId = iRamId)
            lRamals.Add(oRamal)
        Next
        Return lRamals
    End Function

    ''' <summary>
    ''' Single-hydrant form of the sizing. It wraps the hydrant in a one-item list and uses the
    ''' current sRED as the network.
    ''' </summary>
    Public Sub HidrantesDimensionar(oHidrante As cHidrantes, PDInLimitVHV As Double)
        Dim lHid As New List(Of cHidrantes)

        lHid.Add(oHidrante)
        HidrantesDimensionar(lHid, PDInLimitVHV, sRED)
    End Sub
    ''' <summary>
    ''' The table loaders below fill one lookup list each. Some open through sConStringGeo and
    ''' others through oGlobals.sGeoPath.
    ''' </summary>
    Public Sub GetTab_HidrantesList()
        Dim oTabhid As New cTab_Hidrantes(sConStringGeo)
        lTab_Hidrantes = oTabhid.GetListOfTab_Hidrantes
        oTabhid.Dispose()
    End Sub
    Public Sub GetTab_VariacionPList(sAred As String)
        Dim oTabVarP As New cTab_VariacionP(sConStringGeo)
        lTab_VariacionP = oTabVarP.GetList_TabVariacionP(sAred)
        oTabVarP.Dispose()

    End Sub
    Public Sub GetTab_MacizosList()
        Dim oTabMac As New cTab_Macizos(sConStringGeo)
        lTab_Macizos = oTabMac.GetListOfMacizos
        oTabMac.Dispose()
    End Sub

    Public Sub GetTab_EmisoresList()
        Dim oTabEmis As New cTab_Emisores(oGlobals.sGeoPath)
        lTab_Emisores = oTabEmis.GetListOfElements
    End Sub


    ''' <summary>
    ''' Builds topology for a network. It sets sRED and a fresh validator, loads meta, and reads the
    ''' head-loss formula. It then loads nodes and arcs and calls CreaTopologia from each start
    ''' node. lPatronsReg and lNodosRED are used as they already stand. Parcels are reloaded only
    ''' when WithParcelas is True, so otherwise the existing lParceles feeds the node load.
    ''' </summary>
    Private Sub InicializarTopologia(sRedName As String, Optional WithParcelas As Boolean = False, Optional bWithLR As Boolean = True, Optional ByVal aTopologia As cTopologia = Nothing)
        Try
            Dim Valid As cValidador

            Valid = New cValidador(Me)
            sRED = sRedName
            oValidador = Valid

            Dim oMeta_Gral As cMetaGeneral
            Dim oMeta As New cMeta(Me.sConStringGeo)
            lMeta = oMeta.GetListOfMeta
            oMeta.Dispose()
            oMeta = GetMeta(sRedName)
            If oMeta IsNot Nothing Then
                iTipoProj = oMeta.eTipo_Red
            End If
            oMeta_Gral = New cMetaGeneral(ModVar.g_oGlobals.sGeoPath)
            sHeadLossformula = oMeta_Gral.sHeadLossFormula

            Dim oParcelas As cParcelas
            If WithParcelas Then

                oParcelas = New cParcelas(oGlobals.sGeoPath)
                Dim dicparc As Dictionary(Of String, cParcelas) = Nothing
                lParceles = oParcelas.GetListOfParcelas("", bOnlySelectedRed, dicparc)
                dicParcelas = dicparc

            End If

            Dim oNodes As New cNodos(Me.sConStringGeo)
            lNodes = oNodes.GetListOfNodes(lParceles, lPatronsReg, lNodosRED, sRedName, True, DicNodos, bOnlySelectedRed)
            Dim oArcos As New cArcos(ModVar.g_oGlobals.sGeoPath)
            Dim bFounErrors As Boolean

            Dim lArcosAux As List(Of cArcos) = oArcos.GetListOfArcs(DicNodos, sRedName, True, DicArcos, bFounErrors, bOnlySelectedRed, "")

            ' Invalid arcs go to the validator's warnings, and topology is not built.
            If bFounErrors Then
                oValidador.lArcosWarnings.AddRange(lArcosAux.FindAll(Function(w) w.bValidat = False))
                oValidador.bValidat = False
                Exit Sub
            End If
            ' Ahora dejamos los ramales separados entre normales y malla
            lArcos = lArcosAux.FindAll(Function(w) w.TIPUS <> "M")
            lArcosMalla = lArcosAux.FindAll(Function(w) w.TIPUS = "M")

            ' Parent and child links must exist before CreaTopologia walks the network.
            CreaNodeArcParesiFills()
            Dim lNod As New List(Of cNodos)
            ' An empty network name starts from every "RES" node. Otherwise it starts from the
            ' nodes whose TIPUS_RED matches the name.
            If sRedName = "" Then
                lNod = lNodes.FindAll(Function(w) w.TIPUS = "RES")
            Else
                lNod = lNodes.FindAll(Function(w) w.TIPUS_RED = sRedName)
            End If
            If bWithLR Then
                Dim i As Integer = 0
                For Each [oN] As cNodos In lNod
                    i += 1
                    ' Only the first start node passes True as CreaTopologia's third argument. The
                    ' loop stops at the first start node that returns False.
                    If i = 1 Then
                        If CreaTopologia([oN], False, True, aTopologia) = False Then
                            Exit Sub
                        End If
                    Else
                        If CreaTopologia([oN], False, False, aTopologia) = False Then
                            Exit Sub
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Full load with validation for one network. It loads meta, patterns, network nodes and
    ''' parcels, then nodes and arcs. After that it computes per-node flows and links and validates
    ''' arcs, nodes and network nodes, in that order. Each stage runs only if the earlier ones
    ''' passed. oValidador is replaced only when the method reaches Salida.
    ''' </summary>
    Private Sub InicialitzarRedCompleja(sRedName As String, bShowAlertas As Boolean, Optional bValidaSoloRedseleccionada As Boolean = False)

        Try


            Dim Valid As cValidador

            Valid = New cValidador(Me)
            Dim correcte As Boolean = True
            sRED = sRedName

            Dim oMeta As New cMeta(Me.sConStringGeo)
            lMeta = oMeta.GetListOfMeta
            correcte = oMeta.bValidat
            oMeta.Dispose()
            ' An invalid meta table exits before oValidador is assigned, so the previous validator
            ' stays.
            If correcte = False Then Exit Sub
            oMeta = GetMeta(sRedName)

            Dim oMeta_Gral As New cMetaGeneral(ModVar.g_oGlobals.sGeoPath)
            sHeadLossformula = oMeta_Gral.sHeadLossFormula

            Dim OPREG As New cPatronesReg(Me.sConStringGeo)
            ' Patterns are built from lDotacions as it currently stands. lNodosRED then depends on
            ' those patterns.
            lPatronsReg = OPREG.GetListOfPatronsReg(lDotacions)
            OPREG.Dispose()

            Dim OND As New cNodosRed(Me.sConStringGeo)
            lNodosRED = OND.GetListOfNodesRed(lPatronsReg)
            OND.Dispose()

            Dim oParcelas As New cParcelas(oGlobals.sGeoPath)
            Dim dicPorc As Dictionary(Of String, cParcelas)
            lParceles = oParcelas.GetListOfParcelas(sRedName, True, dicPorc)
            dicParcelas = dicPorc


            Valid.ValidateParcels(False)
            SetStatistics("PARCELAS")

            getPatronesMixtos()

            ' Failing parcel validation skips node and arc loading and goes straight to the
            ' report.
            If Valid.bValidat = False Then GoTo Salida

            Dim [ON] As New cNodos(Me.sConStringGeo)
            lNodes = [ON].GetListOfNodes(lParceles, lPatronsReg, lNodosRED, sRedName, False, DicNodos, False)
            Dim OA As New cArcos(ModVar.g_oGlobals.sGeoPath)
            Dim bFounErrors As Boolean
            Dim lArcosAux As List(Of cArcos) = OA.GetListOfArcs(DicNodos, sRedName, False, DicArcos, bFounErrors, False, "")
            If bFounErrors Then
                Valid.lArcosWarnings.AddRange(lArcosAux.FindAll(Function(w) w.bValidat = False))
                Valid.bValidat = False
            Else
                ' Ahora dejamos los ramales separados entre normales y malla
                lArcos = lArcosAux.FindAll(Function(w) w.TIPUS <> "M")
                lArcosMalla = lArcosAux.FindAll(Function(w) w.TIPUS = "M")

                ' With no ordinary arcs, the method exits without assigning oValidador and without
                ' node statistics.
                If lArcos.Count = 0 Then Exit Sub

                ' Turns are loaded before the per-node loop. Each node gets its nominal flow, its
                ' child arcs and its parent arc before the arc and node validations run.
                GetTurnosNodes()
                For Each ON1 In lNodes
                    ON1.CalcularCaudalNominal(ON1)

                    ON1.SetListArcsFillsOfNode(ON1, lArcos)
                    ON1.SetArcPareOfNode(ON1, lArcos)
                Next

                Valid.ValidateArcs(bValidaSoloRedseleccionada)
                If Valid.bValidat = False Then GoTo Salida

                Valid.ValidateNodes(bValidaSoloRedseleccionada)
                If Valid.bValidat = False Then GoTo Salida

                Valid.ValidateNodosRed(bValidaSoloRedseleccionada)

            End If
Salida:

            Dim i As Integer = 1


            ' The report form appears only when validation failed and alerts were requested. It is
            ' owned by the application's main window through its hWnd.
            If Valid.bValidat = False And bShowAlertas Then
                Dim oFrm As New frmSplashReport
                oFrm.RichTextBox1.Text = "Errores Detectados"
                Valid.ShowWarnings(oFrm)
                oFrm.Visible = False
                oFrm.Show(New Win32HWNDWrapper(g_App.hWnd))
            End If

            ' The validator is stored whether it passed or not, so callers can check bValidat and
            ' the warnings.
            oValidador = Valid
            SetStatistics("NODOS")
        Catch ex As Exception
            MsgBox((ex.Message & ex.StackTrace), MsgBoxStyle.Critical)

        End Try
    End Sub

    Public Sub Get_ListaHidrantes(sRed As String)
        Dim oClase As New cHidrantes(oGlobals.sGeoPath)
        lHidrantes = oClase.GetHidrantes(sRed)
    End Sub
    Public Sub Get_ListaEstaciones(sRed As String)
        Dim oClase As New cEstaciones(oGlobals.sGeoPath)
        ' The three Nothing arguments are passed straight to GetEstaciones.
        lEstaciones = oClase.GetEstaciones(sRed, Nothing, Nothing, Nothing)
    End Sub
    Public Sub Get_ListaTomas_lin(sRed As String)
        Dim Dic As New Dictionary(Of String, cTomas_Lin)
        Dim oClase As New cTomas_Lin(oGlobals.sGeoPath)
        lTomas_lin = oClase.GetTomasLin(sRed, Dic)
        ' Each outlet is drawn to its node (Tomas_Lin.IDNode), which the SDO finds by the node's sGUID;
        ' its arc (iArcId, which the tertiaries match) is the T arc that ends at that node.
        If lTomas_lin IsNot Nothing Then lTomas_lin.ForEach(Sub(t) t.sGUID_Nodo = GetNodo2(t.IDNode)?.sGUID)
        ' Needs lArcos already loaded. An outlet whose node ends no "T" arc gets iArcId 0.
        If lTomas_lin IsNot Nothing Then lTomas_lin.ForEach(Sub(t) t.iArcId = If(lArcos.Find(Function(a) a.TIPUS = "T" AndAlso a.NFIN = t.IDNode)?.iArcId, 0))
        ' dicTomas_Lin is the dictionary that GetTomasLin filled by reference.
        dicTomas_Lin = Dic
    End Sub
    ''' <summary>
    ''' sRed is untyped here, so CStr converts it before the call.
    ''' </summary>
    Public Sub Get_ListNodos(sRed)
        Dim oClase As New cNodos(Me.sConStringGeo)
        lNodes = oClase.GetListOfNodes(CStr(sRed), False, Nothing)
    End Sub
    Public Sub Get_ListTabTuberias()
        Dim oClase As New cTuberias(Me.sConStringGeo)
        lTab_Tuberias = oClase.GetListTuberies
        oClase.Dispose()
    End Sub
    Public Sub Get_ListTabVentosas()
        Dim oClase As New cTab_ventosas(sConStringGeo)
        lTab_Ventosas = oClase.GetListOfTab_Ventosas
        oClase.Dispose()
    End Sub
    ''' <summary>
    ''' Reuses the dictionary form of GetListOfNodes, so DicNodos is refreshed alongside lNodes.
    ''' </summary>
    Public Sub Get_ListNodos(alParceles, alPatronsReg, alNodosRED, sRed)
        Dim oClase As New cNodos(Me.sConStringGeo)
        lNodes = oClase.GetListOfNodes(alParceles, alPatronsReg, alNodosRED, CStr(sRed), False, DicNodos, False)
    End Sub
    Public Sub Get_ListaPatronesReg()
        Dim oClase As New cPatronesReg(Me.sConStringGeo)
        ' Dotations are read only when the list is empty, and lDotacions must already exist. Mixed
        ' patterns are derived after the regular patterns are loaded.
        If lDotacions.Count = 0 Then

            Dim oDot As New cDotaciones(Me.sConStringGeo)
            lDotacions = oDot.GetListOfDotacions
            oDot.Dispose()
        End If
        lPatronsReg = oClase.GetListOfPatronsReg(lDotacions)
        getPatronesMixtos()
        oClase.Dispose()
    End Sub

    Public Sub Get_ListaTab_Tomas()
        Dim oClase As New cTab_Tomas(oGlobals.sGeoPath)
        lTab_Tomas = oClase.GetListOfTomas
    End Sub
    ''' <summary>
    ''' Rows with IDRamal -1 are dropped. When the caller passes a dictionary, it is filled keyed by
    ''' IDRamal as text, with the tertiary flag set on each branch. Dictionary.Add throws on a
    ''' repeated IDRamal.
    ''' </summary>
    Public Sub Get_ListaTab_Ramals(sRed As String, Optional ByRef DicTabRamals As Dictionary(Of String, cTab_Ramals) = Nothing)
        Dim oClase As New cTab_Ramals(Me.sConStringGeo)
        lTab_Ramals = oClase.GetListOfRamlas(sRed).FindAll(Function(w) w.IDRamal <> -1)
        oClase.Dispose()
        If Not DicTabRamals Is Nothing Then
            For Each oRam As cTab_Ramals In lTab_Ramals
                oRam.bIsRamal3ria = isRamal3ria(CStr(oRam.IDRamal))
                DicTabRamals.Add(CStr(oRam.IDRamal), oRam)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Same load as Get_ListaTab_Ramals, but it always builds a new dicTabRamals field instead of
    ''' filling a caller's dictionary.
    ''' </summary>
    Public Sub Get_ListaTab_Ramals2(sRed As String)
        Dim oClase As New cTab_Ramals(Me.sConStringGeo)
        lTab_Ramals = oClase.GetListOfRamlas(sRed).FindAll(Function(w) w.IDRamal <> -1)
        oClase.Dispose()

        Dim Dic As New Dictionary(Of String, cTab_Ramals)
        For Each oRam As cTab_Ramals In lTab_Ramals
            oRam.bIsRamal3ria = isRamal3ria(CStr(oRam.IDRamal))
            Dic.Add(CStr(oRam.IDRamal), oRam)
        Next
        dicTabRamals = Dic
    End Sub
    ''' <summary>
    ''' Adopts the caller's list as given, with no -1 filter, and rebuilds dicTabRamals and the
    ''' tertiary flags from it. A repeated IDRamal makes Add throw.
    ''' </summary>
    Public Sub Set_ListTab_Ramals(lTabRamals As List(Of cTab_Ramals))
        lTab_Ramals = lTabRamals
        Dim Dic As New Dictionary(Of String, cTab_Ramals)
        For Each oRam As cTab_Ramals In lTab_Ramals
            oRam.bIsRamal3ria = isRamal3ria(CStr(oRam.IDRamal))
            Dic.Add(CStr(oRam.IDRamal), oRam)
        Next
        dicTabRamals = Dic
    End Sub

    Public Sub Get_ListaParcelas(sRed As String)
        Dim oclase As New cParcelas(oGlobals.sGeoPath)
        Dim dic As Dictionary(Of String, cParcelas)
        ' The parcel scope follows bOnlySelectedRed. The dictionary is filled by reference and
        ' then stored.
        lParceles = oclase.GetListOfParcelas(sRed, bOnlySelectedRed, dic)
        dicParcelas = dic
        SetStatistics("PARCELAS")
    End Sub
    Public Sub Get_ListArcos(sRed As String)
        Dim oClase As New cArcos(ModVar.g_oGlobals.sGeoPath)
        Dim bFounErrors As Boolean
        ' Arcs are resolved against DicNodos, so nodes must be loaded first. On errors, lArcos and
        ' lArcosMalla keep their previous contents, and the invalid arcs go to the existing
        ' oValidador.
        Dim lArcosAux As List(Of cArcos) = oClase.GetListOfArcs(DicNodos, sRed, True, DicArcos, bFounErrors, False, "")
        If bFounErrors Then
            oValidador.lArcosWarnings.AddRange(lArcosAux.FindAll(Function(w) w.bValidat = False))
            oValidador.bValidat = False
        Else
            ' Ahora dejamos los ramales separados entre normales y malla
            lArcos = lArcosAux.FindAll(Function(w) w.TIPUS <> "M")
            lArcosMalla = lArcosAux.FindAll(Function(w) w.TIPUS = "M")
        End If
    End Sub

    Public Sub Get_ArcosAttributes(sRed As String)
        Dim oClase As New cArcos(ModVar.g_oGlobals.sGeoPath)
        ' Attributes are read into the already loaded lArcos.
        oClase.GetAtributos(lArcos, sRed)
    End Sub
    Public Sub Get_NodossAttributes(sRed As String)
        Dim oClase As New cNodos(Me.sConStringGeo)
        ' Attributes are read into the already loaded lNodes.
        oClase.GetAtributos(lNodes, sRed)
    End Sub
    Public Sub Get_ListMeta()
        Dim oMeta As New cMeta(Me.sConStringGeo)
        lMeta = oMeta.GetListOfMeta
        oMeta.Dispose()

        ' Only the meta entry for the current sRED is used. If none exists, iTipoProj, bToma and
        ' the variation table stay unchanged.
        oMeta = GetMeta(Me.sRED)
        If oMeta IsNot Nothing Then
            iTipoProj = oMeta.eTipo_Red
            ' A ClementToma of 1 or -1 selects the outlet formula in
            ' CalcularProbabilitatAbertura2. Any other value selects the hydrant formula.
            If oMeta.ClementToma = 1 Or oMeta.ClementToma = -1 Then
                bToma = True
            Else
                bToma = False
            End If

            ' Interior networks exit here, before the variation table and the head-loss formula
            ' are read, so sHeadLossformula keeps its earlier value.
            If oMeta.eTipo_Red = cMeta.enumTipo_Reg.Reg_Interior Then Exit Sub
            If oMeta.bUsaVarp = True Then
                Dim otab As New cTab_VariacionP(Me.sConStringGeo)
                lTab_VariacionP = otab.GetList_TabVariacionP(sRED)
                otab.Dispose()
            Else
                ' An empty list, rather than Nothing, lets later code iterate lTab_VariacionP
                ' without a null check.
                Dim lVaria As New List(Of cTab_VariacionP)
                lTab_VariacionP = lVaria
            End If

        End If
        Dim oMeta_Gral As New cMetaGeneral(ModVar.g_oGlobals.sGeoPath)
        sHeadLossformula = oMeta_Gral.sHeadLossFormula

    End Sub

End Class
