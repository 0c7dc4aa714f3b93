' Adds an ArcMap tool that lays out a grid of irrigation laterals from a clicked origin point and
' a direction. OnClick opens the shared form theRI_MallaForm, and OnMouseUp then steps through
' phases: the first click picks the parcel, the second fixes the origin and starts a rubber-band
' line, and the third sets the direction and makes the form draw the grid. OnMouseMove snaps the
' cursor and drags that line. State is shared through globals (g_MousePoint, g_pNewlinefeedback,
' m_Snapper) and the form itself. Enter asks the form to consolidate the grids, and Escape ends
' editing.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Catalog.DDL
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.GeoDatabaseExtensions
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports stdole
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ADODB
Imports System.Windows.Forms
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports Microsoft.Office.Interop
Imports System.Runtime.Serialization.Formatters.Binary
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Display

''' <summary>
''' Herramienta que construye la malla de laterales a partir de un punto y una dirección.
''' </summary>
<ComClass(Tool_RI_MallaPuntoSlope.ClassId, Tool_RI_MallaPuntoSlope.InterfaceId, Tool_RI_MallaPuntoSlope.EventsId)> _
<ProgId("VELROLIX.Tool_RI_MallaPuntoSlope")> _
Public NotInheritable Class Tool_RI_MallaPuntoSlope
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseTool

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "75bb2f7b-3ca6-4e16-b0be-989b905b1b8b"
    Public Const InterfaceId As String = "bf1e308b-1fda-411a-958d-0a71d79b8f45"
    Public Const EventsId As String = "0f21b5eb-44ea-444e-8289-05da6518e7f7"
#End Region
    ''' <summary>
    ''' Set in OnCreate from the hook; OnClick later uses its window handle to own the form.
    ''' </summary>
    Dim m_application As IApplication
    
    Dim m_MouseOverParcela As Long
    ' Edit phase: 1 pick a parcel, 2 start and direction points, 4 manual angle.
    Dim m_DynEditPhase As Integer = 1
    ''' <summary>
    ''' Origin of the grid while a direction is being picked; Nothing means the next phase-2 click
    ''' sets the origin rather than the direction.
    ''' </summary>
    Dim m_dynSlopepoint1 As PointClass
    Dim m_dynSlopepoint2 As IPoint
    ''' <summary>
    ''' Rise over run between the two picked points, stored when the direction is set.
    ''' </summary>
    Dim m_DynSlope As Double
    
#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisibleAttribute(False)> _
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
        ' The tripled braces give literal braces around the GUID, e.g.
        ' HKEY_CLASSES_ROOT\CLSID\{75bb2f7b-...}, which is the key MxCommands expects.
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

    Public Sub New()
        MyBase.m_category = ""  'localizable text 
        MyBase.m_caption = "Crear malla a partir de punto y dirección" 'localizable text 
        MyBase.m_message = "" 'localizable text
        MyBase.m_toolTip = "Crea la malla de laterales a partir de un punto y dirección. 1º Click: selecciona la parcela. 2º Click: Punto donde se ubacará un aspersor o porta goteros. 3º Click: Orientación del lateral. Presiona [Enter] para consolidar malla. [Shift+Click] para mover punto de referencia" 'localizable text 
        MyBase.m_name = "" 'unique id, non-localizable (e.g. "MyCategory_MyTool")
        Try
            ' Key prefix for the regional text dictionary; both the caption and message keys must
            ' exist, or the defaults set above stay.
            Dim sClase As String = "VELROLIX.Tool_RI_MallaPuntoSlope" 
            'textos localizables
            If g_oRegional.dControlTextDic.ContainsKey(UCase(sClase & ".caption")) And g_oRegional.dControlTextDic.ContainsKey(UCase(sClase & ".message")) Then
                MyBase.m_caption = g_oRegional.GetRegionalText(UCase(sClase & ".caption"), "", "", "", "")
                MyBase.m_toolTip = MyBase.m_caption
                MyBase.m_message = g_oRegional.GetRegionalText(UCase(sClase & ".message"), "", "", "", "")
            End If

            ' Bitmap and cursor are loaded as embedded resources named after the class; if either
            ' is missing, the exception is only traced and the tool keeps its text settings.
            Dim _name As String = Me.GetType().Name & ".bmp"
            MyBase.m_bitmap = New Bitmap(Me.GetType(), _name)
            MyBase.m_cursor = New System.Windows.Forms.Cursor(Me.GetType, Me.GetType.Name & ".cur")
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub
    Public Overrides ReadOnly Property Enabled() As Boolean

        Get
            ' The tool stays disabled until a database connection string has been set elsewhere.
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            End If
            Return MyBase.Enabled
        End Get
    End Property

    Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer)
        ' Escape counts only with no modifier keys; it ends the edit and deactivates the tool
        ' without touching the form.
        If keyCode = Keys.Escape And shift = 0 Then
            StopEditing()
            DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
        ElseIf keyCode = Keys.Enter Then
            ' Enter is ignored until OnClick has created the form.
            If theRI_MallaForm IsNot Nothing Then theRI_MallaForm.ConsolidarMallas()
        End If

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)

        If Not hook Is Nothing Then

            m_application = hook

            ' Only ArcMap hosts enable the tool; other hosts get a disabled one.
            If TypeOf (hook) Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If

        End If
    End Sub


    Public Overrides Sub OnClick()


        ' The form is created once and reused, and only a fresh form resets the phase to parcel
        ' selection.
        If theRI_MallaForm Is Nothing Then
            theRI_MallaForm = New frmRI_Malla
            theRI_MallaForm.Show(New Win32HWNDWrapper(g_App.hWnd))
            ' Makes the ArcMap window the owner of the form, so the form stays above it and closes
            ' with it.
            SetWindowLong(theRI_MallaForm.Handle.ToInt32, GWL_HWNDPARENT, m_application.hWnd)
            m_DynEditPhase = 1
        End If
        ' Snapping is reset on every click of the tool, even when the form already exists.
        SetSnapEnv(True, False, True, True, False, False, False, False, False, False, False)
    End Sub

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub

    ''' <summary>
    ''' Each move converts screen pixels to map units, snaps, and updates the snap marker before
    ''' moving the rubber-band line to the snapped point.
    ''' </summary>
    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        g_MousePoint = g_oGlobalsArcGis.oMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)

        Dim Result As ESRI.ArcGIS.Controls.ISnappingResult = m_Snapper.Snap(g_MousePoint)
        m_SnappingFeedback.Update(Result, 0)
        If Not Result Is Nothing Then g_MousePoint = Result.Location
        ' Before an origin is picked the feedback object is Nothing, so the error from MoveTo is
        ' swallowed here.
        On Error Resume Next
        g_pNewlinefeedback.MoveTo(g_MousePoint)

    End Sub

    ''' <summary>
    ''' The click point is converted but not snapped here; the phase-2 branches snap it themselves.
    ''' </summary>
    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

        g_MousePoint = g_oGlobalsArcGis.oMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)

        If theRI_MallaForm Is Nothing Then Exit Sub
        ' ArcObjects reports Shift as 1, so only a Shift-click with no other modifier moves the
        ' reference point straight away, using the angle already in the form.
        If Shift = 1 Then
            Dim slopeDeg As Double
            If Not Double.TryParse(theRI_MallaForm.txtslope.Text, slopeDeg) Then Exit Sub
            m_DynEditPhase = 1
            m_dynSlopepoint1 = New PointClass
            m_dynSlopepoint1.X = g_MousePoint.X
            m_dynSlopepoint1.Y = g_MousePoint.Y
            theRI_MallaForm.txtX.Text = m_dynSlopepoint1.X
            theRI_MallaForm.txtY.Text = m_dynSlopepoint1.Y
            ' The text box holds degrees, and its text is parsed above. For example, "90"
            ' becomes π/2 ≈ 1.5708. Empty or non-numeric text leaves the click ignored.
            Dim alpha As Double = Math.PI * slopeDeg / 180

            ' The form draws the grid from the origin and the angle in radians; the state is then
            ' cleared so the next click starts a new pick.
            theRI_MallaForm.PintaMallaGraphicos(m_dynSlopepoint1, alpha)
            m_DynEditPhase = 1
            m_dynSlopepoint1 = Nothing
            m_dynSlopepoint2 = Nothing

            g_pNewlinefeedback = Nothing
            Exit Sub

        End If

        ' Phase 1 removes the previous parcel buffer graphic and builds the margin polygon for the
        ' parcel under the click.
        If m_DynEditPhase = 1 Then
            'Buscamos la parcela seleccionada.
            theRI_MallaForm.RemoveGraphicFromMap(g_oGlobalsArcGis.oMxDoc.FocusMap, theRI_MallaForm.m_theParcelBuffer)
            theRI_MallaForm.CreateParcelMarginPoligon2(g_MousePoint)

            m_DynEditPhase = 2
        ElseIf m_DynEditPhase = 2 Then
            ' Within phase 2, whether an origin is already held decides between starting the line
            ' and finishing it.
            If m_dynSlopepoint1 Is Nothing Then
                'Punto de Inicio
                g_pNewlinefeedback = New NewLineFeedback()
                With g_pNewlinefeedback
                    With DirectCast(.Symbol, ISimpleLineSymbol)
                        .Color = New RgbColorClass With {.Red = 255, .Green = 0, .Blue = 0}
                        .Style = esriSimpleLineStyle.esriSLSDashDot
                    End With
                    Dim screenDisplay As IScreenDisplay = g_oGlobalsArcGis.oMxDoc.ActiveView.ScreenDisplay
                    .Display = screenDisplay
                    Dim Result As ESRI.ArcGIS.Controls.ISnappingResult = m_Snapper.Snap(g_MousePoint)
                    If Not Result Is Nothing Then g_MousePoint = Result.Location
                    ' The origin is copied into a new point, so later changes to g_MousePoint do
                    ' not move it.
                    m_dynSlopepoint1 = New PointClass
                    m_dynSlopepoint1.X = g_MousePoint.X
                    m_dynSlopepoint1.Y = g_MousePoint.Y

                    .Start(g_MousePoint)

                End With
            Else
                'Punto final;
                Dim Result As ESRI.ArcGIS.Controls.ISnappingResult = m_Snapper.Snap(g_MousePoint)
                If Not Result Is Nothing Then g_MousePoint = Result.Location
                m_dynSlopepoint2 = g_MousePoint
                ' With doubles, a vertical direction gives an infinite slope here rather than an
                ' error.
                m_DynSlope = (m_dynSlopepoint2.Y - m_dynSlopepoint1.Y) / (m_dynSlopepoint2.X - m_dynSlopepoint1.X)
                ' The helper's result is used as radians, since the next line turns it into
                ' degrees, e.g. π/4 becomes 360·0.7854/6.2832 = 45.
                Dim alpha As Double = g_oGlobalsArcGis.GetAlphaPolar2(m_dynSlopepoint1, m_dynSlopepoint2, False)
                Dim angle1 As Double = 360 * alpha / (2 * Math.PI)
                ' The angle and origin are written back to the form, so a later Shift-click or
                ' manual change reuses them.
                theRI_MallaForm.txtslope.Text = (angle1)
                theRI_MallaForm.txtX.Text = m_dynSlopepoint1.X
                theRI_MallaForm.txtY.Text = m_dynSlopepoint1.Y

                theRI_MallaForm.PintaMallaGraphicos(m_dynSlopepoint1, alpha)
                ' The cycle returns to phase 1, so the next plain click selects a parcel again.
                m_DynEditPhase = 1
                m_dynSlopepoint1 = Nothing
                m_dynSlopepoint2 = Nothing

                g_pNewlinefeedback = Nothing
            End If
        ElseIf m_DynEditPhase = 4 Then
            'Cambio manual
            m_DynEditPhase = 1
            m_dynSlopepoint1 = New PointClass
            m_dynSlopepoint1.X = g_MousePoint.X
            m_dynSlopepoint1.Y = g_MousePoint.Y
            theRI_MallaForm.txtX.Text = m_dynSlopepoint1.X
            theRI_MallaForm.txtY.Text = m_dynSlopepoint1.Y
            ' Unlike the Shift-click branch, the slope text is converted implicitly here, so "90"
            ' gives π/2 ≈ 1.5708.
            Dim alpha As Double = Math.PI * theRI_MallaForm.txtslope.Text / 180

            theRI_MallaForm.PintaMallaGraphicos(m_dynSlopepoint1, alpha)
            m_DynEditPhase = 1
            m_dynSlopepoint1 = Nothing
            m_dynSlopepoint2 = Nothing

            g_pNewlinefeedback = Nothing
        End If

    End Sub


End Class
