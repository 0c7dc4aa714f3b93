' An ArcMap tool that, when the mouse is released on the map, reads the cursor location, projects
' it to EPSG 4326 to get latitude and longitude, and passes those values plus an unprojected copy
' of the point to a shared solar-park form that runs the calculations. The class registers itself
' as an ArcMap command through COM. It takes its caption and message from the regional text
' dictionary when both keys exist. It stays disabled until a connection string is set. The form is
' shared global state: it is created on the first click and reused afterwards.
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports Point = ESRI.ArcGIS.Geometry.Point
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework

<ComClass(ToolParqueSolar.ClassId, ToolParqueSolar.InterfaceId, ToolParqueSolar.EventsId), _
 ProgId("VELROLIX.ToolParqueSolar")> _
Public NotInheritable Class ToolParqueSolar
    Inherits BaseTool

#Region "COM GUIDs"
    Public Const ClassId As String = "6b44f478-ff62-48c0-a8a3-683473f90f54"
    Public Const InterfaceId As String = "bfaf2cc1-d1d6-4617-bdff-d4d1209c3c44"
    Public Const EventsId As String = "9c2e8bcc-1cbc-472e-becf-846463091116"
#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces produce literal braces, so the key reads
        ' HKEY_CLASSES_ROOT\CLSID\{6b44f478-ff62-48c0-a8a3-683473f90f54} for this class.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region

    Private m_application As IApplication

    Public Sub New()
        MyBase.New()

        m_category = "" 'localizable text 
        m_caption = "Dimensionar Parque Solar"  'localizable text 
        m_message = "" 'localizable text 
        m_toolTip = "" 'localizable text 
        m_name = ""   'unique id, non-localizable (e.g. "MyCategory_MyTool")
        Dim sSection As String = "VELROLIX.ToolParqueSolar"
        ' Regional text replaces the defaults only when both the caption and message keys exist,
        ' looked up in upper case. Otherwise the Spanish caption stays and the tooltip remains
        ' empty.
        If (g_oRegional.dControlTextDic.ContainsKey(UCase((sSection & ".caption"))) = True) And _
        (g_oRegional.dControlTextDic.ContainsKey(UCase((sSection & ".message"))) = True) Then

            m_caption = g_oRegional.GetRegionalText(UCase((sSection & ".caption")), "", "", "", "")
            m_toolTip = m_caption
            m_message = g_oRegional.GetRegionalText(UCase((sSection & ".message")), "", "", "", "")
        End If

        ' The resources are named after the type, so "ToolParqueSolar.bmp" and
        ' "ToolParqueSolar.cur". A missing resource is only traced, so the tool still constructs.
        ' If the bitmap fails, the cursor is never loaded because it comes after the bitmap.
        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
            m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name + ".cur")
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message + ex.StackTrace, "Invalid Bitmap")
        End Try
    End Sub

    ''' <summary>
    ''' Returns False whenever no connection string is set. Otherwise it falls back to the base
    ''' value, which OnCreate controls through m_enabled.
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

    ''' <summary>
    ''' The hook is also stored in the global g_App. The tool is enabled only when the host is
    ''' ArcMap (IMxApplication).
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Exit Sub
        m_application = CType(hook, IApplication)
        g_App = m_application
        If TypeOf hook Is IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
    End Sub

    Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer)
        ' Key code 27 is Escape. A shift value of 0 means no modifier keys are held.
        If keyCode = 27 And shift = 0 Then
            StopEditing()
            DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
        End If
    End Sub

    Public Overrides Sub OnClick()
        If Not g_oGlobalsArcGis.GetProjectFClasses(g_oLicense.bFlagControlLic) Then Exit Sub
        'Form Redes Cargadas
        theRedesListCtrl.RefreshRedes()
        Dim sLyrPath As String = g_oGlobals.sLyrsPath
    End Sub

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    End Sub

    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

        Dim pointTemp As IPoint
        pointTemp = g_oGlobalsArcGis.oMxDoc.CurrentLocation

        Dim pPointWgs As IPoint
        ' The copy must be made before Project runs, because Project changes pointTemp in place.
        ' pPointWgs therefore keeps the original map coordinates, and no spatial reference is
        ' assigned to it.
        pPointWgs = New Point
        pPointWgs.X = pointTemp.X
        pPointWgs.Y = pointTemp.Y

        pointTemp.Project(GetSpatialReferenceFromEPSG(4326))
        Dim dLon As Double = pointTemp.X
        Dim dLat As Double = pointTemp.Y

        ' Only the first click creates and shows the form; later clicks reuse the same instance.
        If theParqueSolarForm Is Nothing Then
            theParqueSolarForm = New frmParqueSolar()
            theParqueSolarForm.Show()
        End If
        theParqueSolarForm.bForHasCompletelyLoaded = False

        theParqueSolarForm.m_PtCenterClick = pPointWgs

        ' The Double values are converted to text implicitly, using the current culture's number
        ' format.
        theParqueSolarForm.txtLat.Text = dLat
        theParqueSolarForm.txtLon.Text = dLon

        ' The calculation receives the unprojected copy, not the projected latitude and longitude.
        theParqueSolarForm.CalculaTodo(pPointWgs)
        theParqueSolarForm.Refresh()

    End Sub
End Class
