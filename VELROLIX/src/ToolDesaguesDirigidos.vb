' Provides an ArcMap tool that draws a drain arc ending in a free end instead of connecting to an
' existing node. OnClick loads the project feature classes and either prepares snapping or redraws
' a line already in progress. OnMouseMove keeps the shared g_MousePoint updated, snapped where
' possible. OnMouseDown adds a vertex at that point. OnMouseUp with Shift finishes the arc through
' TerminarTramo_. The methods communicate through shared globals (g_MousePoint,
' g_pNewlinefeedback, g_Tipo_proj), so the call order matters: the mouse-move handler must set the
' point before a click or release uses it.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports System.Drawing

<ComClass(ToolDesaguesDirigidos.ClassId, ToolDesaguesDirigidos.InterfaceId, ToolDesaguesDirigidos.EventsId)> _
<ProgId("VELROLIX.ToolDesaguesDirigidos")> _
Public NotInheritable Class ToolDesaguesDirigidos
    Inherits BaseTool

    ''' <summary>
    ''' These three GUIDs are the COM identities given to ComClass; changing them registers the tool
    ''' as a different component.
    ''' </summary>
    Public Const ClassId As String = "6f49ebfb-29b6-4b7d-83f4-03c071bfc88b"
    Public Const InterfaceId As String = "06e3c50c-73c9-4638-9617-02cba9151dd6"
    Public Const EventsId As String = "9f224028-006d-4191-b2f1-a636039e32fc"

    Private m_application As IApplication

#Region "Component Category Registration"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The tripled braces produce literal braces around the GUID, giving a key such as
        ' HKEY_CLASSES_ROOT\CLSID\{6f49ebfb-...}.
        Dim sKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(sKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim sKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(sKey)
    End Sub

#End Region
    Public Sub New()
        m_category = ""
        m_caption = "Desagüe dirigido"


        m_message = "Se crea un arco tipo 'D' con nodo final tipo 'DES' representando una tuberia de desagüe. " & _
                    "Estos arcos no entran en el proceso de dimensionamiento de la red y el usuario debe asignar DN manualmente. " & _
                    "NOTA: se simula en EPANET como un reservatorio a la cota del terreno. " & _
                    "Para que no entre caudal por el dasagüe se debe añadir un arco con antiretorno ([EN_SETING]='CV') aguas arriba. "

        m_toolTip = "Exteder desagüe dirigido"
        m_name = ""

        Dim s As String = "VELROLIX.ToolDesaguesDirigidos"
        ' Regional text replaces the defaults only when both the caption and message keys exist,
        ' so the two are never mixed from different sources. The tooltip then takes the localized
        ' caption.
        If g_oRegional.dControlTextDic.ContainsKey(UCase$(s & ".caption")) And g_oRegional.dControlTextDic.ContainsKey(UCase$(s & ".message")) Then
            m_caption = g_oRegional.GetRegionalText(UCase$(s & ".caption"), "", "", "", "")
            m_toolTip = m_caption
            m_message = g_oRegional.GetRegionalText(UCase$(s & ".message"), "", "", "", "")
        End If

        ' The bitmap and cursor are loaded from embedded resources named after the type, such as
        ' ToolDesaguesDirigidos.bmp. If the bitmap fails, the cursor load is skipped and only a
        ' trace line is written.
        Try
            Dim sNomBmp As String = Me.GetType().Name + ".bmp"
            m_bitmap = New Bitmap(Me.GetType(), sNomBmp)
            m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name + ".cur")

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub
    ''' <summary>
    ''' The tool stays disabled until a geodatabase connection string has been set.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled As Boolean
        Get
            ''si está llena la conexión a la gdb
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            Else
                Return MyBase.Enabled
            End If

        End Get
    End Property
    ''' <summary>
    ''' If hook is Nothing, m_enabled is left unchanged. Otherwise it becomes True only inside
    ''' ArcMap.
    ''' </summary>
    Public Overrides Sub OnCreate(hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)

            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
    End Sub
    Public Overrides Sub OnClick()
        ' The project dictionary is cleared before the feature classes are reloaded. If loading
        ' fails, the tool does nothing.
        gm_dicProjectes.Clear()
        If Not g_oGlobalsArcGis.GetProjectFClasses(g_oLicense.bFlagControlLic) Then Exit Sub

        Dim sPathLyrs As String = g_oGlobals.sLyrsPath

        g_hasMouseMoved = False
        ' With no line feedback active, a new arc begins with snapping reset. If feedback survives
        ' from earlier, it is redrawn so drawing can continue.
        If g_pNewlinefeedback Is Nothing Then
            SetSnapEnv(True, True, True, False, False, False, False, False, False, False, False)
        Else
            DrawlineFeedback()
        End If

    End Sub
    Public Overrides Sub OnMouseDown(Button As Integer, Shift As Integer, X As Integer, Y As Integer)
        If Not g_oGlobalsArcGis.GetProjectFClasses(False) Then Exit Sub
        If Button = 1 Then
            ' The vertex uses g_MousePoint, the snapped point from the last mouse move, rather
            ' than the raw X and Y.
            FeedBackLineDraw(g_MousePoint, TipoElemento.Arc_Desague, False)
        Else
            ' Any button other than the left one ends the tool.
            DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
        End If
    End Sub
    Public Overrides Sub OnMouseMove(Button As Integer, Shift As Integer, X As Integer, Y As Integer)
        ' The pointer is snapped while no line is being drawn, and always in Reg_Interior
        ' projects. In other projects, once drawing starts, the document's current location is
        ' used without snapping.
        If g_pNewlinefeedback Is Nothing Or g_Tipo_proj = TipoProj.Reg_Interior Then
            g_MousePoint = g_oGlobalsArcGis.oMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)
            Dim pSnapResult As ISnappingResult
            pSnapResult = m_Snapper.Snap(g_MousePoint)
            m_SnappingFeedback.Update(pSnapResult, 0)
            If Not pSnapResult Is Nothing Then g_MousePoint = pSnapResult.Location
            If Not g_pNewlinefeedback Is Nothing Then g_pNewlinefeedback.MoveTo(g_MousePoint)

        Else
            g_MousePoint = g_oGlobalsArcGis.oMxDoc.CurrentLocation
            g_pNewlinefeedback.MoveTo(g_MousePoint)
        End If

    End Sub
    Public Overrides Sub OnMouseUp(Button As Integer, Shift As Integer, X As Integer, Y As Integer)
        ' Only a release with Shift held (Shift = 1) finishes the arc. Plain releases do nothing.
        If Shift = 1 Then
            Dim pSnapResult As ISnappingResult
            pSnapResult = m_Snapper.Snap(g_MousePoint)
            ' With no snap target, the arc ends in empty space with end type "DES". On success,
            ' the feedback is cleared, snapping is reset and the geography is refreshed.
            If pSnapResult Is Nothing Then

                If TerminarTramo_("DES", False, Nothing, "", "", Nothing, Nothing, "", "", False) Then
                    g_pNewlinefeedback = Nothing
                    SetSnapEnv(True, True, True, False, False, False, False, False, False, False, False)
                    g_oGlobalsArcGis.oMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)
                End If

            Else
                Dim pNodFClass As IFeatureClass = g_oGlobalsArcGis.oNodFClass

                Dim oFeatCursor As IFeatureCursor
                Dim oFeat As IFeature

                ' Looks for a node under the point, ignoring nodes whose TIPUS is HID, RES or TOM.
                oFeatCursor = MODGIS_F.SearchFeature(pNodFClass, g_MousePoint, "TIPUS <> 'HID' and TIPUS <> 'RES' and TIPUS <> 'TOM'", "", -1)

                oFeat = oFeatCursor.NextFeature
                If Not oFeat Is Nothing Then
                    ' Ending on such a node is refused: the feature is released, a message is
                    ' shown and no arc is finished.
                    If Runtime.InteropServices.Marshal.IsComObject(oFeat) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeat)
                    MsgBox("Use InsertArc Tool instead")

                Else
                    ' The cursor is released before finishing, because the search found nothing.
                    If Runtime.InteropServices.Marshal.IsComObject(oFeatCursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeatCursor)
                    'añadir al feature buffer
                    If TerminarTramo_("DES", False, Nothing, "", "", Nothing, Nothing, "", "", False) Then
                        g_pNewlinefeedback = Nothing
                        SetSnapEnv(True, True, True, False, False, False, False, False, False, False, False)
                        g_oGlobalsArcGis.oMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)
                    End If

                End If
                ' Releases the cursor in the branch where a node was found.
                If Not (oFeatCursor Is Nothing) AndAlso Runtime.InteropServices.Marshal.IsComObject(oFeatCursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeatCursor)

            End If

        Else

        End If
    End Sub

    Public Overrides Sub OnKeyDown(keyCode As Integer, shift As Integer)
        ' Key code 27 is Escape, and it counts only with no modifier. Editing stops and the tool
        ' is deactivated.
        If keyCode = 27 And shift = 0 Then
            StopEditing()
            DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
        End If
    End Sub

End Class
