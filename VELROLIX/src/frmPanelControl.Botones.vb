' Form button handlers that act on the networks picked in ListBox1, whose selected items are
' network names used as the Red key. One handler opens a child window, one marks points along a
' branch at a fixed chainage step, and one snaps oVentosasFClass points onto their nearest branch
' arc. Another groups the network's elements into stations and writes them to the Estaciones
' class, and another validates networks before running the TCQ split. Most handlers build a
' cProjecte per network from g_oGlobals.sConnString and the item text, and all rely on the shared
' g_oGlobals and g_oGlobalsArcGis objects. Option Compare Text makes every string = comparison
' below case-insensitive, including those inside lambdas, so "zzz" matches "ZZZ" and a Tipus of
' "r" matches "R".
Option Compare Text

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geometry


Partial Public Class frmPanelControl
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each handler reads SelectedItems as strings, so the list must hold plain network names.
    ''' </summary>
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    ''' <summary>
    ''' Its hWnd becomes the owner of child forms via SetWindowLong, so it must be set before any
    ''' handler that opens a form runs.
    ''' </summary>
    Private m_application As IApplication

    ''' <summary>
    ''' Toggles on the held reference: with none, it creates and shows the form; otherwise it only
    ''' drops the reference, so the next click builds a fresh instance.
    ''' </summary>
    Private Sub Button6_Click_2(sender As Object, e As EventArgs)
        If theAjustaTrazadoForm Is Nothing Then
            theAjustaTrazadoForm = New frmAjustaTrazado
            ' Shown owned by the ArcMap window, then GWL_HWNDPARENT is set to the application
            ' handle so the form stays above the main window.
            theAjustaTrazadoForm.Show(New Win32HWNDWrapper(g_App.hWnd))
            Call SetWindowLong(theAjustaTrazadoForm.Handle.ToInt32, GWL_HWNDPARENT, m_application.hWnd)
        Else
            theAjustaTrazadoForm = Nothing
        End If
    End Sub

    Private Sub Button3_Click_4(sender As Object, e As EventArgs)
        ' InputBox returns text that is implicitly converted to Integer, so an empty answer (as on
        ' Cancel) or non-numeric text throws before any network is processed.
        Dim iIDRamal As Integer = InputBox("IDRamal", "")
        Dim ArcposPk As Integer = InputBox("dPK", "")

        ' For each network the walk starts at chainage 0 and advances by ArcposPk, drawing a red
        ' point at each step until no arc covers the chainage or no point is returned. Example:
        ' step 50 with branch arcs covering 0–120 gives points at 0, 50 and 100, and stops at 150.
        ' The step must be positive for iPk to advance.
        For Each s As String In ListBox1.SelectedItems
            Dim iPk As Integer
            Dim oProjecte As New cProjecte(g_oGlobals.sConnString, s, g_oGlobals, 2, True, False, False, True, False, Nothing, False, False)
            g_oGlobalsArcGis.GetArcosVerticesSegments(oProjecte, Nothing, "", CStr(iIDRamal), False)
            iPk = 0
            Dim oArcos As cArcos
            Dim oArcosFilter As List(Of cArcos)
            Dim oArcosVertices As cArcosVertices
            Do
                ' Only Tipus "R" arcs of the requested branch are candidates, and the filter is
                ' rebuilt on each pass.
                oArcosFilter = oProjecte.lArcos.FindAll(Function(x) x.Tipus = "R" And x.Idramal = iIDRamal)
                ' Find returns the first arc in list order whose range contains iPk, so at a
                ' shared boundary (one arc ending at 100, the next starting at 100) the earlier
                ' arc in the list wins.
                oArcos = oArcosFilter.Find(Function(x) x.pk_inicial <= iPk And x.pk_final >= iPk)
                If oArcos Is Nothing Then Exit Do
                oArcosVertices = oProjecte.GetPointFromRamalPK(oArcos.lVertices, iPk)
                If oArcosVertices Is Nothing Then Exit Do
                Dim ip As New PointClass
                ip.PutCoords(oArcosVertices.X, oArcosVertices.Y)
                Call AddPointGraphicToMap(ip, Color.Red, 4, 0, 0, "")
                iPk += ArcposPk
            Loop Until oArcosVertices Is Nothing
        Next
    End Sub

    ''' <summary>
    ''' Walks every feature of oVentosasFClass with an update cursor and handles only those whose
    ''' RED is "ZZZ". Each such point is moved to the nearest point on the closest Tipus R arc of
    ''' its own branch. X and Y are then rewritten, Z is sampled from oMDT and PK is recomputed
    ''' along the chosen arc before the row is written back.
    ''' </summary>
    Private Sub Button3_Click_5(sender As Object, e As EventArgs)
        ' Declared as Object, so the later GetArco2 call on it is resolved late-bound.
        Dim oProjecteZZZ As Object = New cProjecte(g_oGlobals.sConnString, "ZZZ", g_oGlobals, 2, False, False, False, True, True, Nothing, False, False)
        Dim oproxOp As ESRI.ArcGIS.Geometry.IProximityOperator
        Dim sRed As String
        Dim iIDRamal As Integer

        Dim oFeatureClass As IFeatureClass = g_oGlobalsArcGis.oVentosasFClass
        Dim oFeatureCursor As IFeatureCursor = oFeatureClass.Update(Nothing, False)
        Dim oFeature As IFeature = oFeatureCursor.NextFeature
        Do Until oFeature Is Nothing
            sRed = CStr(oFeature.Value(oFeature.Fields.FindField("RED")))
            iIDRamal = CInt(oFeature.Value(oFeature.Fields.FindField("IDRamal")))
            If sRed = "ZZZ" Then
                Dim oPoint As IPoint = oFeature.Shape
                Dim oQueryFilter As IQueryFilter = New QueryFilterClass
                ' sRed is always "ZZZ" here, so the search returns only R arcs of that network and
                ' of the feature's branch.
                oQueryFilter.WhereClause = "Red='" & sRed & "' and IDRamal=" & CStr(iIDRamal) & " And TIPUS ='R'"
                Dim oFcCursor As IFeatureCursor = g_oGlobalsArcGis.oArcFClass.Search(oQueryFilter, False)
                Dim oFeat As IFeature
                oFeat = oFcCursor.NextFeature
                Dim dist, mdist As Double
                ' Sentinel distance: the first arc found replaces it. If the search returns no
                ' arc, iOIdVace stays 0 and GetFeature below is asked for ObjectID 0.
                mdist = 999999999
                Dim iOIdVace = 0
                Dim iIdArc = 0
                Do Until oFeat Is Nothing
                    oproxOp = oFeat.Shape
                    dist = oproxOp.ReturnDistance(oFeature.Shape)
                    ' A strict comparison keeps the first of several equally distant arcs.
                    If dist < mdist Then
                        iOIdVace = CInt(oFeat.Value(oFeat.Fields.FindField("OBJECTID")))
                        iIdArc = CInt(oFeat.Value(oFeat.Fields.FindField("IDArc")))
                        mdist = dist
                    End If
                    oFeat = oFcCursor.NextFeature
                Loop
                ' The search cursor is released on each outer pass so it does not hold its COM
                ' resources while the next feature is read.
                If System.Runtime.InteropServices.Marshal.IsComObject(oFcCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFcCursor)

                Dim oGeometry As IGeometry = g_oGlobalsArcGis.oArcFClass.GetFeature(iOIdVace).ShapeCopy
                oproxOp = oGeometry
                ' esriNoExtension keeps the result on the arc itself rather than on a prolongation
                ' past its ends.
                Dim oPointProx As IPoint = oproxOp.ReturnNearestPoint(oPoint, esriSegmentExtension.esriNoExtension)
                oFeature.Shape = oPointProx
                oFeature.Value(oFeature.Fields.FindField("X")) = oPointProx.X
                oFeature.Value(oFeature.Fields.FindField("Y")) = oPointProx.Y
                ' Elevation is read from the oMDT raster at the snapped point, with oSRVector
                ' passed as the vector spatial reference.
                oFeature.Value(oFeature.Fields.FindField("Z")) = GetPixelValue(g_oGlobalsArcGis.oMDT, oPointProx, g_oGlobalsArcGis.oSRVector)
                ' Loads the chosen arc and branch into the ZZZ project before GetArco2 looks the
                ' arc up by its IDArc.
                Call g_oGlobalsArcGis.GetArcosVerticesSegments(oProjecteZZZ, Nothing, CStr(iIdArc), CStr(iIDRamal), True)

                Dim oArco As cArcos = oProjecteZZZ.GetArco2(iIdArc)
                ' PK is measured along that arc at the snapped coordinates, so it stays consistent
                ' with the new shape.
                oFeature.Value(oFeature.Fields.FindField("PK")) = oArco.GetPk(oPointProx.X, oPointProx.Y)
                oFeatureCursor.UpdateFeature(oFeature)
            End If
            oFeature = oFeatureCursor.NextFeature
        Loop
    End Sub

    ''' <summary>
    ''' The form is created only while none is held, so m_red comes from the first selected network.
    ''' Later iterations just show that same form again.
    ''' </summary>
    Private Sub Button3_Click_6(sender As Object, e As EventArgs)

        'Para publicar los archivos SDO de las redes seleccionadas
        For Each s As String In ListBox1.SelectedItems
            If theSDOPublicarForm Is Nothing Then
                theSDOPublicarForm = New frmSDOPublicar
                Call SetWindowLong(theSDOPublicarForm.Handle.ToInt32, GWL_HWNDPARENT, m_application.hWnd)
                theSDOPublicarForm.m_red = s
            End If
            theSDOPublicarForm.Show(New Win32HWNDWrapper(g_App.hWnd))
        Next

        Try

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' For each selected network, the existing Estaciones rows are cleared first. Seccionaments,
    ''' generic elements, Desagues and Ventosas are then clustered into stations by distance, the
    ''' stations are inserted into the Estaciones class, and the four element lists are saved back.
    ''' </summary>
    Private Sub Button3_Click_7(sender As Object, e As EventArgs)
        Dim oFeatureClass As IFeatureClass = Nothing
        Dim oFeatureCursor As IFeatureCursor = Nothing
        For Each s As String In ListBox1.SelectedItems
            Dim lEstaciones As New List(Of cEstaciones)
            ' The earlier stations of this network are removed first so a rerun does not duplicate
            ' them. Embedded single quotes are doubled for the SQL literal.
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("DELETE * FROM Estaciones Where Red='" & Replace(s, "'", "''") & "'")
            Dim oProjecte As New cProjecte(g_oGlobals.sConnString, s, g_oGlobals, 2, True, False, False, True, False, Nothing, False, False)
            ' Keyed by branch ID as text, which is why the lookup below converts IDRamal with
            ' CStr.
            Dim dctTabRamals As New Dictionary(Of String, cTab_Ramals)
            oProjecte.Get_ListaTab_Ramals(s, dctTabRamals)
            Dim oSeccionament As New cSeccionament
            Dim lSeccionaments As List(Of cSeccionament) = oSeccionament.GetListOfSeccionaments(s)
            Dim oElementoGenerico As New cElementosGenericos
            Dim lElementosGenericos As List(Of cElementosGenericos) = oElementoGenerico.GetListOfElements().FindAll(Function(w) w.Red = s)
            Dim oDesague As New cDesagues(g_oGlobals.sGeoPath)
            Dim lDesagues As List(Of cDesagues) = oDesague.GetListOfDesagues(s)
            Dim oVentosas As New cVentosas(g_oGlobals.sGeoPath)
            Dim lVentosas As List(Of cVentosas) = oVentosas.GetListOfVentosas(s)

            Try
                Dim hdAux As Double = 10
                ' Held as Object, so idEstacion, x, y, idRamal, pk and red are resolved late-bound
                ' on each element type.
                Dim lElements As New List(Of Object)
                lElements.AddRange(lSeccionaments)
                lElements.AddRange(lElementosGenericos)
                lElements.AddRange(lDesagues)
                lElements.AddRange(lVentosas)
                ' -1 marks an element not yet assigned to a station.
                lElements.ForEach(Sub(x) x.idEstacion = -1)
                Dim ID As Integer = 0
                Dim oElemento As Object = lElements.Find(Function(x) x.idEstacion = -1)
                Dim ListTmp As List(Of Object)
                Do Until oElemento Is Nothing
                    ID += 1

                    oElemento.idEstacion = ID
                    ' Clustering is greedy around the seed, not transitive: only unassigned
                    ' elements within hdAux of the seed itself join. Example: A(0,0), B(8,0),
                    ' C(16,0) with A as seed puts B with A (8 ≤ 10), but C is 16 from A and starts
                    ' its own station even though it is 8 from B.
                    ListTmp = lElements.FindAll(Function(x) x.idEstacion = -1 And Math.Sqrt((x.x - oElemento.x) ^ 2 + (x.y - oElemento.y) ^ 2) <= hdAux)
                    ListTmp.ForEach(Sub(x) x.idEstacion = ID)
                    ListTmp.Add(oElemento)
                    ' The station takes the lowest branch ID present in its cluster.
                    Dim idRamalMin As Integer = CInt(ListTmp.Select(Function(x) x.idRamal).Min)
                    Dim oEstacion As New cEstaciones
                    oEstacion.IDRamal = idRamalMin
                    ' pk is the mean of the integer-rounded pk of the members on that branch.
                    ' Example: 100 and 105 give 205 / 2 = 102.5, since / is floating division.
                    oEstacion.pk = ListTmp.FindAll(Function(x) x.idRamal = idRamalMin).Sum(Function(x) CInt(x.pk)) / ListTmp.FindAll(Function(x) x.idRamal = idRamalMin).Count
                    Dim oTab_Ramal As cTab_Ramals = Nothing
                    ' TryGetValue leaves oTab_Ramal as Nothing for an unknown branch, which
                    ' selects the "Ramal ID=" label.
                    dctTabRamals.TryGetValue(CStr(oEstacion.IDRamal), oTab_Ramal)
                    Dim sRamal As String
                    If oTab_Ramal Is Nothing Then
                        sRamal = "Ramal ID=" & CStr(oEstacion.IDRamal)
                    Else
                        sRamal = oTab_Ramal.NomRamal
                    End If
                    oEstacion.Ramal = sRamal
                    oEstacion.Red = oElemento.red
                    oEstacion.ID = ID
                    oEstacion.NEquips = ListTmp.Count


                    ' A multi-element station is placed on its branch at the averaged pk, falling
                    ' back to the seed's coordinates when no point is found. A single element
                    ' keeps its own position.
                    If ListTmp.Count > 1 Then
                        Dim oPoint As IPoint = New PointClass
                        oPoint = g_oGlobalsArcGis.GetPointFromRamalPK(oEstacion.IDRamal, oEstacion.pk, oProjecte, "R")
                        If oPoint Is Nothing Then
                            oPoint = New PointClass
                            oPoint.PutCoords(oElemento.x, oElemento.y)
                        End If
                        oEstacion.Shape = oPoint
                        oEstacion.x = oPoint.X
                        oEstacion.y = oPoint.Y
                    Else
                        Dim oPoint As IPoint = New PointClass
                        oPoint.PutCoords(oElemento.x, oElemento.y)
                        oEstacion.Shape = oPoint
                        oEstacion.x = oPoint.X
                        oEstacion.y = oPoint.Y
                    End If
                    lEstaciones.Add(oEstacion)

                    oElemento = lElements.Find(Function(x) x.idEstacion = -1)
                Loop
            Catch ex As Exception
                Call MsgBox(ex.Message & vbNewLine & ex.StackTrace)
                Exit Sub
            End Try
            Try
                oFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Estaciones", True)
                Dim oFeatureBuffer As IFeatureBuffer = oFeatureClass.CreateFeatureBuffer
                ' Insert(True) buffers the rows, and the Flush below writes them before the class
                ' and cursor are released.
                oFeatureCursor = oFeatureClass.Insert(True)
                Dim i As Integer = 0
                ' Rows are numbered by Ramal name and then pk, so TAG and Orden follow that order
                ' while id keeps the clustering order.
                For Each oEstacion As cEstaciones In lEstaciones.OrderBy(Function(x) x.Ramal).ThenBy(Function(x) x.pk).ToList
                    i += 1
                    oFeatureBuffer.Shape = oEstacion.Shape
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("id")) = oEstacion.ID
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("idramal")) = oEstacion.IDRamal
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("ramal")) = oEstacion.Ramal
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("red")) = oEstacion.Red
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("pk")) = oEstacion.pk
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("NEquips")) = oEstacion.NEquips
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("x")) = oEstacion.x
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("y")) = oEstacion.y
                    ' The counter is zero-padded to its last three digits: i = 7 gives "000D007",
                    ' and i = 1234 gives "0001234", whose last three characters are "234".
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("TAG")) = "000D" & Microsoft.VisualBasic.Right("000" & CStr(i), 3)
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Orden")) = i
                    Call oFeatureCursor.InsertFeature(oFeatureBuffer)
                Next

                oFeatureCursor.Flush()
                If oFeatureClass IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oFeatureClass) Then Call System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeatureClass)
                If oFeatureCursor IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oFeatureCursor) Then Call System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeatureCursor)
                ' The saved element objects now carry the idEstacion values assigned during
                ' grouping.
                g_oGlobalsArcGis.SaveVentosas(lVentosas, s, oProjecte.lTab_Ramals, True)
                g_oGlobalsArcGis.SaveDesagues(lDesagues, s, oProjecte.lTab_Ramals, True)
                g_oGlobalsArcGis.SaveSeccionamentos(lSeccionaments, s, oProjecte.lTab_Ramals, True)
                g_oGlobalsArcGis.saveElementosGenericos(lElementosGenericos, s, oProjecte.lTab_Ramals, True)

            Catch ex As Exception
                Call MsgBox(ex.Message & vbNewLine & ex.StackTrace)
                If oFeatureClass IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oFeatureClass) Then Call System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeatureClass)
                If oFeatureCursor IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oFeatureCursor) Then Call System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeatureCursor)
            End Try
        Next

    End Sub


    ''' <summary>
    ''' Empty handler with no effect.
    ''' </summary>
    Private Sub CheckBox36_CheckedChanged(sender As Object, e As EventArgs)

    End Sub


    ''' <summary>
    ''' For each selected network, the project's validator checks the TCQ pack. On warnings the user
    ''' may continue and optionally have the progress records corrected, and the split by material
    ''' then runs.
    ''' </summary>
    Private Sub cmdTCQ_Click(sender As Object, e As EventArgs)
        Try
            Dim sFileMDB = g_oGlobals.sDatosPath & "/DefSimul/geo.mdb"
            Dim sGeoPath As String = g_oGlobals.sGeoPath
            ' Declared outside the loop, so a refusal on one network leaves bError True for the
            ' following ones. Those networks then show the continue prompt again and are not split
            ' unless the user accepts.
            Dim bError As Boolean

            For Each s As String In ListBox1.SelectedItems
                Dim oProjecte As Object = New cProjecte(g_oGlobals.sConnString, s, g_oGlobals, 2, True, False, False, True, False, Nothing, False, False)
                With oProjecte
                    .oValidador.reset()
                    .oValidador.ValidaPackSeguimientoObraTCQ(.sRED)
                    If .oValidador.bValidat = False Then
                        bError = True
                        .oValidador.ShowWarnings()
                    End If


                    If bError Then
                        Dim msgBx As MsgBoxResult = MsgBox("Se han detactado alertas de falta de integridad en la BD. Desea continuar con el proceso?", MsgBoxStyle.YesNo, "SIGOPRAM")
                        If msgBx = MsgBoxResult.Yes Then
                            bError = False
                            ' The correction offer appears only when the validator flagged the
                            ' progress error specifically.
                            If .oValidador.bErrorAvanceObra = True Then
                                'compruebo que es solo el error del avance de obra, y pregunto si quiere que lo corrija, para contunuar con el calculo del trazado
                                msgBx = MsgBox("Desea corregir automaticamente los avances de obra?", MsgBoxStyle.YesNo, "SIGOPRAM")
                                If msgBx = MsgBoxResult.Yes Then
                                    .oValidador.CorrigeAvancesObra(s)
                                End If
                            End If
                            ' Clears the validator's state once the user has chosen to continue.
                            .oValidador.reset()
                        End If
                    End If
                    If Not bError Then
                        ' Only the geodatabase path is passed, not the network name, so each
                        ' accepted network runs the split against the same path.
                        ModTCQ.SplitAvanceObraPorMaterial(g_oGlobals.sGeoPath)
                    End If
                End With
            Next
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub CheckBox19_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub CheckBox31_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

End Class
