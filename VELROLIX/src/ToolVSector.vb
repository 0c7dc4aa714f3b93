' Implements an ArcMap tool that marks sector valves ("VSC") on the water network. A left click on
' an existing node toggles it between "NOD" and "VSC" after confirmation. A click on an arc with
' no node creates a node there, types it "VSC", and re-reads the arc's vertices. Either path can
' then call VinculaNodoValvula to create or attach sector equipment. OnMouseMove keeps the shared
' g_MousePoint snapped, and OnMouseDown works on that point rather than on its own X/Y. Option
' Compare Text makes string comparisons such as the type checks case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Controls



''' <summary>
''' COM-visible ArcMap tool; the ProgId and the three GUIDs below are how ArcMap finds and
''' instantiates it.
''' </summary>
<ComClass(ToolVSector.ClassId, ToolVSector.InterfaceId, ToolVSector.EventsId), _
 ProgId("VELROLIX.ToolVSector")> _
Public NotInheritable Class ToolVSector
    Inherits BaseTool

#Region "COM GUIDs"
    ''' <summary>
    ''' These identities are written to the registry at registration, so changing them orphans any
    ''' toolbar that already holds the tool.
    ''' </summary>
    Public Const ClassId As String = "e6cfbb30-da9f-4a1a-8e0f-7298a779d58d"
    Public Const InterfaceId As String = "b363807c-56d2-46d8-ad3d-d71fd70f1542"
    Public Const EventsId As String = "57e301c8-bac4-4c3e-a3bf-deb6ef390e13"
#End Region

#Region "Component Category Registration"
    ''' <summary>
    ''' Runs when the assembly is registered for COM and adds the class to ArcMap's command
    ''' category.
    ''' </summary>
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)

        'Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)

        'Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

    End Sub

    ''' <summary>
    ''' The doubled braces are literal braces in String.Format, giving a key of the form
    ''' HKEY_CLASSES_ROOT\CLSID\{guid}.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region


    ''' <summary>
    ''' Set from the hook in OnCreate and also published as the global g_App.
    ''' </summary>
    Private m_application As IApplication
    ''' <summary>
    ''' Spanish defaults apply first and are replaced only when the regional dictionary holds both
    ''' the caption and the message keys.
    ''' </summary>
    Public Sub New()
        m_category = "Válvula de Sector" 'localizable text
        m_caption = "Válvula de Sector"  'localizable text 
        m_message = "Válvula de Sector"  'localizable text
        m_toolTip = ""  'localizable text
        m_name = "" 'unique id, non-localizable (e.g. "MyCategory_ArcMapTool")
        ' Lookup keys come from this literal, not from the type name, and are upper-cased, e.g.
        ' "VELROLIX.TOOLRI_VSECTOR.CAPTION".
        Dim cKeyClass As String = "VELROLIX.ToolRI_VSector"
        If (g_oRegional.dControlTextDic.ContainsKey(UCase(cKeyClass & ".caption")) And g_oRegional.dControlTextDic.ContainsKey(UCase(cKeyClass & ".message"))) Then
            m_caption = g_oRegional.GetRegionalText(UCase(cKeyClass & ".caption"), "", "", "", "")  'localizable text 
            m_toolTip = m_caption
            m_message = g_oRegional.GetRegionalText(UCase(cKeyClass & ".message"), "", "", "", "")  'localizable 
        End If
        ' Icon and cursor are embedded resources named after the type ("ToolVSector.bmp",
        ' "ToolVSector.cur"); if the bitmap fails the cursor is not tried, and the error is only
        ' traced.
        Try
            Dim cFileName = Me.GetType.Name & ".bmp"
            m_bitmap = New Bitmap(Me.GetType, cFileName)

            m_cursor = New System.Windows.Forms.Cursor(Me.GetType, Me.GetType.Name & ".cur")
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

    ''' <summary>
    ''' The tool stays disabled until a database connection string exists; after that, the base
    ''' class value set by OnCreate decides.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            If (g_oGlobals.sConnString Is Nothing) Then
                Return False
            Else
                Return MyBase.Enabled
            End If
        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' A null hook leaves m_enabled at its default and the globals untouched.
        If hook Is Nothing Then Exit Sub
        m_application = hook
        g_App = m_application

        'Disable if it is not ArcMap
        If TypeOf hook Is IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Loads the project feature classes and refreshes the network list; with an empty arc class
    ''' there is nothing to click on, so the tool deactivates itself.
    ''' </summary>
    Public Overrides Sub OnClick()
        If g_oGlobalsArcGis.GetProjectFClasses(g_oLicense.bFlagControlLic) = True Then
            theRedesListCtrl.RefreshRedes()
            If g_oGlobalsArcGis.oArcFClass.FeatureCount(Nothing) = 0 Then
                MsgBox(g_oRegional.GetRegionalText("spmsg149", "", "", "", ""), MsgBoxStyle.Exclamation, "SIGOPRAM")
                DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
                g_hasMouseMoved = False
            Else
                ' Enables one snapping option among the eleven flags before the user starts
                ' clicking.
                SetSnapEnv(False, True, False, False, False, False, False, False, False, False, False)
            End If
        End If
    End Sub


    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        ' Only the left button (1) acts; other buttons are ignored.
        If Button <> 1 Then Exit Sub

        ' Snaps the point last set by OnMouseMove again, so a click lands on the same snapped
        ' location that was shown as feedback.
        Dim pSnapResult As ESRI.ArcGIS.Controls.ISnappingResult = m_Snapper.Snap(g_MousePoint)
        If (Not pSnapResult Is Nothing) Then
            g_MousePoint = pSnapResult.Location
        End If

        ''Si hay nodo convertir a NOD
        Dim pFeatCursor As IFeatureCursor
        ' Nodes take precedence: an arc is searched only when no node lies under the point.
        pFeatCursor = SearchFeature(g_oGlobalsArcGis.oNodFClass, g_MousePoint, "", "", -1)
        Dim pFeat As IFeature = pFeatCursor.NextFeature
        If pFeat Is Nothing Then
            'Si no hay nodo, verificar si hay arco
            Dim intIndexValueField As Integer = -1
            ' The COM cursor is released before the variable is reused, so the node-search cursor
            ' is not left open.
            If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)
            pFeatCursor = SearchFeature(g_oGlobalsArcGis.oArcFClass, g_MousePoint, "", "", intIndexValueField)
            Dim pFeatArc As IFeature = pFeatCursor.NextFeature
            If pFeatArc Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)
                Exit Sub
            End If
            ' The arc's "RED" value names the network and keys the project cache.
            Dim sRed As String = CStr(pFeatArc.Value(pFeatArc.Fields.FindField("RED")))
            If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)

            'Agregar como VSC
            'Obtener proyect
            Dim cProj As cProjecte
            ' One cProjecte per network is created on first use and kept in gm_dicProjectes for
            ' later clicks.
            If gm_dicProjectes.ContainsKey(sRed) Then
                cProj = gm_dicProjectes.Item(sRed)
            Else
                cProj = New cProjecte(g_oGlobals.sConnString, sRed,
                                        g_oGlobals, 2, False, False, False, True, False, Nothing, False, False)
                gm_dicProjectes.Add(sRed, cProj)
            End If

            StopEditing()

            Dim ptPoint As IPoint = g_MousePoint
            ' CreaNodo_ reports its results through the dictionary keys NewIDNode, IDRamal and
            ' NewIDArc; the conversions below rely on those keys being present.
            Dim dicCreaNod As Dictionary(Of String, Object) = CreaNodo_(ptPoint, "NOD", Nothing, "", "", "", g_oGlobalsArcGis.bUse3D, cProj, True)
            Dim lIDNode As Long = dicCreaNod("NewIDNode")
            Dim lIDRamal As Long = dicCreaNod("IDRamal")
            Dim lIDArc As Long = dicCreaNod("NewIDArc")

            'Actualizar tipo
            SetSnapEnv(False, True, True, False, False, False, False, False, False, False, False)
            ' Re-reads the just-created node by IDNode to set it as an active valve (Tipus "VSC",
            ' EN_STATUS 1); the precondition is that the search returns that row.
            Dim pQFilter As IQueryFilter = New QueryFilter
            pQFilter.WhereClause = "IDNode='" & lIDNode & "'"
            Dim pFCursor As IFeatureCursor = g_oGlobalsArcGis.oNodFClass.Search(pQFilter, False)
            Dim pfeatUpdate As IFeature = pFCursor.NextFeature
            pfeatUpdate.Value(pfeatUpdate.Fields.FindField("Tipus")) = "VSC"
            pfeatUpdate.Value(pfeatUpdate.Fields.FindField("EN_STATUS")) = 1
            pfeatUpdate.Store()
            If System.Runtime.InteropServices.Marshal.IsComObject(pFCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFCursor)

            ' An IDRamal of -1 means the node belongs to no branch, so vertex recalculation and
            ' equipment linking are skipped. Otherwise a fresh project object, not stored in the
            ' cache, supplies the new node.
            If lIDRamal <> -1 Then
                cProj = New cProjecte(g_oGlobals.sConnString, sRed,
                                        g_oGlobals, 2, False, False, False, True, False, Nothing, False, False)
                Dim cNewNod As cNodos = cProj.GetNodo(lIDNode)
                g_oGlobalsArcGis.GetArcosVerticesSegments(cProj, Nothing, lIDArc, lIDRamal, True)

                VinculaNodoValvula(cProj, cNewNod)
            End If

            ' Redraws only the geography phase so the new symbol appears.
            g_oGlobalsArcGis.oMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)

        Else
            Dim sIDNode As String = CStr(pFeat.Value(pFeat.Fields.FindField("idnode")))
            Dim sTipoElem As String = CStr(pFeat.Value(pFeat.Fields.FindField("Tipus")))
            Dim sRed As String = CStr(pFeat.Value(pFeat.Fields.FindField("red")))

            Dim sNewTipo As String
            ' Only NOD and VSC swap; with Option Compare Text, "vsc" also becomes "NOD". Any other
            ' type is refused.
            If sTipoElem = "VSC" Then
                sNewTipo = "NOD"
            ElseIf sTipoElem = "NOD" Then
                sNewTipo = "VSC"
            Else
                MsgBox("No se puede convertir el nodo en Seccionamiento", MsgBoxStyle.Exclamation)
                If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)
                Exit Sub
            End If

            ' Cancel leaves the feature unchanged, but the cursor is still released and the view
            ' refreshed below.
            Dim Result = MsgBox("Convertir nodo al tipo '" & sNewTipo & "'?", MsgBoxStyle.OkCancel, "SIGOPRAM")
            If Result = MsgBoxResult.Ok Then
                pFeat.Value(pFeat.Fields.FindField("Tipus")) = sNewTipo
                pFeat.Value(pFeat.Fields.FindField("EN_STATUS")) = 1
                pFeat.Store()


                Dim cProj As cProjecte
                If gm_dicProjectes.ContainsKey(sRed) Then
                    cProj = gm_dicProjectes.Item(sRed)
                Else
                    cProj = New cProjecte(g_oGlobals.sConnString, sRed,
                                            g_oGlobals, 2, False, False, False, True, False, Nothing, False, False)
                    gm_dicProjectes.Add(sRed, cProj)
                End If
                ' The cached node object is updated too, so it agrees with the stored feature;
                ' equipment is offered only when the node becomes a valve.
                Dim cNewNod As cNodos = cProj.GetNodo(sIDNode)
                cNewNod.TIPUS = sNewTipo

                If sNewTipo = "VSC" Then
                    VinculaNodoValvula(cProj, cNewNod)
                End If

            End If
            If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)
            g_oGlobalsArcGis.oMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)

        End If

    End Sub

    ''' <summary>
    ''' Asks whether to attach equipment. The answer "-1" creates new sector equipment at the node.
    ''' An empty answer, which is also what Cancel returns, does nothing. Any other text is matched
    ''' against OBJECTID in the node's network.
    ''' </summary>
    Private Sub VinculaNodoValvula(oproj As cProjecte, newNod As cNodos)
        Dim sOpc As MsgBoxResult
        sOpc = MsgBox("Desea crear o asociar equipo al nodo VSC?", MsgBoxStyle.YesNo, "SIGOPRAM")
        If sOpc = MsgBoxResult.Yes Then
            Dim sId As String
            sId = InputBox("Introduzca el OBJECTID del equipo, o -1 crear uno nuevo.", "SIGOPRAM", "-1")

            If sId = "-1" Then
                'vincula valvula nueva - crear un equipo seccionamento
                Dim cTabRamal As cTab_Ramals = oproj.lTab_Ramals.Find(Function(w As cTab_Ramals) w.IDRamal = newNod.idRamal)
                If cTabRamal Is Nothing Then
                    cTabRamal = New cTab_Ramals()
                    cTabRamal.IDRamal = newNod.idRamal
                End If
                ' Registers a new Seccionamiento element on the branch profile at the node's
                ' chainage (pK), tied to the node's IDNode.
                g_oGlobalsArcGis.AddElementoPerfilPlanta(oproj, cTabRamal,
                                         newNod.pK,
                                        cGlobalsArcMap.tipoElementPerfilPlanta.Seccionamiento,
                                        "Tipo", "Label" _
                                        , newNod.IDNode)
            Else
                If sId = "" Then
                    Exit Sub
                Else
                    'vincula valvula existente
                    Dim cSece As New cSeccionament
                    ' Every sector device of the node's network is loaded and searched; for
                    ' example, typing "15" selects the one whose OBJECTID is 15.
                    Dim lSecc As List(Of cSeccionament) = cSece.GetListOfSeccionaments(newNod.RED)
                    Dim cNewSecc As cSeccionament = lSecc.Find(Function(w As cSeccionament) w.OBJECTID = sId)
                    If Not cNewSecc Is Nothing Then
                        Dim cTabRamal As cTab_Ramals = oproj.lTab_Ramals.Find(Function(w As cTab_Ramals) w.IDRamal = newNod.idRamal)
                        If cTabRamal Is Nothing Then
                            cTabRamal = New cTab_Ramals()
                            cTabRamal.IDRamal = newNod.idRamal
                        End If

                        ' The device takes the node's ID, branch, branch name, chainage and
                        ' coordinates before moveSeccionamento relocates it.
                        cNewSecc.IDNode = newNod.IDNode
                        cNewSecc.IDRamal = newNod.idRamal
                        cNewSecc.Ramal = cTabRamal.NomRamal
                        cNewSecc.pk = newNod.pK
                        cNewSecc.X = newNod.X
                        cNewSecc.Y = newNod.Y
                        g_oGlobalsArcGis.moveSeccionamento(cNewSecc)
                    Else
                        MsgBox("No se encontró ningun equipo seccionamiento con OBJECTID = " & sId, MsgBoxStyle.Exclamation, "SIGOPRAM")
                    End If

                End If
            End If
        End If

    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        ' Converts screen pixels to map coordinates and stores them in the global point shared
        ' with OnMouseDown.
        g_MousePoint = g_oGlobalsArcGis.oMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)

        Dim pSnapResult As ESRI.ArcGIS.Controls.ISnappingResult = m_Snapper.Snap(g_MousePoint)
        ' Feedback is updated even when nothing snaps, which clears the previous snap marker.
        m_SnappingFeedback.Update(pSnapResult, 0)
        If (Not pSnapResult Is Nothing) Then
            g_MousePoint = pSnapResult.Location
        End If

        ' Drags the rubber-band line, if another operation left one active.
        If Not g_pNewlinefeedback Is Nothing Then g_pNewlinefeedback.MoveTo(g_MousePoint)
    End Sub

    ''' <summary>
    ''' Intentionally empty; all work happens on mouse down.
    ''' </summary>
    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub

    Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer)
        ' Escape with no modifier keys ends the current edit session.
        If keyCode = System.Windows.Forms.Keys.Escape And shift = 0 Then StopEditing()
    End Sub

End Class
