' Provides an ArcMap tool that lets the user pick two points on network arcs and then hands them
' to a radius form that builds a circular fillet between the two axes. OnCreate stores the host
' application and enables the tool only inside ArcMap, and OnClick loads the project feature
' classes and clears earlier marks. OnMouseMove keeps the shared g_MousePoint on the snapped map
' location, and OnMouseDown uses that point. The first click builds the project and fillet object;
' the second completes the pair and opens or reuses the radius form. Escape clears graphics and
' clicks and deactivates the tool.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Framework

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The ProgId VELROLIX.ToolFilletArc is the name COM clients use to create the tool.
''' </summary>
<ComClass(ToolFilletArc.ClassId, ToolFilletArc.InterfaceId, ToolFilletArc.EventsId), _
ProgId("VELROLIX.ToolFilletArc")> _
Public NotInheritable Class ToolFilletArc
    Inherits BaseTool

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "ecce7722-20af-4c91-87a1-a4f8ed0a5b4a"
    Public Const InterfaceId As String = "f6bb827b-9389-49d1-8b15-adb4b86d237c"
    Public Const EventsId As String = "79837614-2697-45ad-bfcf-2caacc48cdbf"
#End Region

#Region "Class Construction"
    ' A creatable COM class must have no constructors with parameters,
    ' otherwise, the COM registration function(s) will not be able to 
    ' instantiate the class. 
#End Region

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Runs when the assembly is registered for COM; ComVisible(False) keeps this helper off the
    ''' class's COM interface.
    ''' </summary>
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
        ' The doubled braces are literal, so for this class the key reads
        ' HKEY_CLASSES_ROOT\CLSID\{ecce7722-20af-4c91-87a1-a4f8ed0a5b4a}.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' Files the class under ArcMap's command category so ArcMap can offer the tool.
        MxCommands.Register(regKey)

    End Sub
    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' Removes the same category entry that registration added.
        MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region

    ' Class members
    Private m_application As IApplication
    ''' <summary>
    ''' Fillet builder for the current pair; it is recreated on each first click and then passed to
    ''' the radius form.
    ''' </summary>
    Private m_oAcuerdoCircular As cTrazado.cAcuerdoCircular
    ''' <summary>
    ''' Project for the network of the first clicked arc; its lArcos list is searched by OBJECTID on
    ''' both clicks.
    ''' </summary>
    Private m_oProjecte As cProjecte
    ''' <summary>
    ''' RED value of the first clicked arc, read only on the first click of a pair.
    ''' </summary>
    Private m_sRed As String
    ''' <summary>
    ''' Points of the current pair; its count (0, 1 or 2) decides what OnMouseDown does, and it is
    ''' cleared after the second click, on error, on Escape and in OnClick.
    ''' </summary>
    Private m_lPTClick As List(Of IPoint)

    Public Sub New()
        ' Created first so the other methods never find the list unset.
        m_lPTClick = New List(Of IPoint)
        MyBase.m_category = "" 'localizable text 

        ' Spanish defaults, kept unless the regional lookup below finds both texts.
        m_caption = "Acuerdo Circular"
        m_message = "Definir el acuerdo circular entre 2 ejes." & vbCrLf &
                                "1º click define tangente en punto inicial." & vbCrLf &
                                "2º click define tangente en punto final." & vbCrLf &
                                "El primer punto debe estar aguas arriba del segundo y el respeectivo acuerdo debe de ser posible." & vbCrLf &
                                "En ventana emergente se definirá el radio de curvatura a implementar."
        m_toolTip = "Acuerdo Circular"
        m_name = "" 'unique id, non-localizable (e.g. "MyCategory_ArcMapTool")

        ' Lookups are upper-cased, giving keys such as VELROLIX.TOOLFILLETARC.CAPTION.
        Dim sKey As String = "VELROLIX.ToolFilletArc"
        ' Both caption and message keys must exist; if either is missing, all three texts keep
        ' their defaults, and the tooltip copies the regional caption.
        If (ModVar.g_oRegional.dControlTextDic.ContainsKey(UCase(sKey & ".caption")) And ModVar.g_oRegional.dControlTextDic.ContainsKey(UCase(sKey & ".message"))) Then
            m_caption = ModVar.g_oRegional.GetRegionalText(UCase(sKey & ".caption"))
            m_toolTip = m_caption
            m_message = ModVar.g_oRegional.GetRegionalText(UCase(sKey & ".message"))
        End If

        Try
            ' Resources are found by type name, giving ToolFilletArc.bmp and ToolFilletArc.cur
            ' embedded beside this type.
            Dim bitmapResourceName As String = Me.GetType().Name & ".bmp"
            m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
            m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name & ".cur")
        Catch ex As Exception
            ' A missing image is only traced; the tool still loads, and a bitmap read before a
            ' cursor failure is kept.
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' Without a connection string OnMouseDown cannot build a project, so the tool is
            ' greyed out; otherwise the base value, driven by m_enabled from OnCreate, applies.
            If (g_oGlobals.sConnString Is Nothing) Then
                Return False
            Else
                Return MyBase.Enabled
            End If
        End Get
    End Property

    Public Overloads Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)

            ' Published globally; OnMouseDown uses its window handle as owner of the radius form.
            g_App = m_application

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If

    End Sub

    Public Overrides Sub OnClick()
        Try
            ' If the feature classes cannot be loaded, earlier clicks and marks are left as they
            ' were.
            If Not (g_oGlobalsArcGis.GetProjectFClasses(g_oLicense.bFlagControlLic)) Then Exit Sub

            Call m_lPTClick.Clear()
            Call ModGIS_Snap2.SetSnapEnv(False)

            ' Removes every graphic on the focus map, not only this tool's PT marks.
            Dim pGra As IGraphicsContainer = g_oGlobalsArcGis.oMxDoc.FocusMap
            pGra.DeleteAllElements()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        ' Declared before Try so the Catch can still clear the graphics.
        Dim pGra As IGraphicsContainer = g_oGlobalsArcGis.oMxDoc.FocusMap
        Dim pElem As IElement
        Try
            'obtiene el punto de Click
            Dim pFCursor As IFeatureCursor
            Dim pFeature As IFeature
            Dim pFClass As IFeatureClass
            Dim pPointSnap As IPoint

            pFClass = g_oGlobalsArcGis.oArcFClass
            ' The snapped location written by OnMouseMove is used instead of the X and Y
            ' arguments, so the marked point is where the snap feedback showed it.
            pPointSnap = g_MousePoint
            Dim dX As Double
            Dim dY As Double
            Dim sWhere As String = ""
            Dim iStatus As Integer = -1
            Dim sKeyField As String = ""

            pFCursor = SearchFeature(pFClass, pPointSnap, sWhere, sKeyField, iStatus)
            dX = g_MousePoint.X
            dY = g_MousePoint.Y

            pFeature = pFCursor.NextFeature
            ' Only the first found feature is used, and the cursor is released at once.
            If Marshal.IsComObject(pFCursor) Then Marshal.ReleaseComObject(pFCursor)

            ' A click that hits no arc is ignored and leaves the pair unchanged.
            If Not pFeature Is Nothing Then
                Dim fno As Long = pFeature.OID
                ' The first click fixes the network: the arc's RED value selects the project, and
                ' the second arc is then looked up in that same project.
                If m_lPTClick.Count = 0 Then
                    m_sRed = pFeature.Value(pFeature.Fields.FindField("RED"))
                    m_oProjecte = New cProjecte(g_oGlobals.sConnString, m_sRed, g_oGlobals, 6, False)
                    m_oProjecte.Get_ListTabTuberias()
                    m_oAcuerdoCircular = New cTrazado.cAcuerdoCircular(g_oGlobalsArcGis, m_oProjecte)
                End If

                Dim pPT As New PointClass
                pPT.X = dX
                pPT.Y = dY
                ' The clicked feature is matched to its project arc by OBJECTID.
                Dim pArco As cArcos = m_oProjecte.lArcos.Find(Function(w As cArcos) w.OBJECTID = fno)

                If m_lPTClick.Count = 0 Then
                    ' Clears the previous pair's marks only on the first click, so the PT1 mark
                    ' stays visible during the second.
                    pGra.DeleteAllElements()
                    m_oAcuerdoCircular.oPT1 = pPT
                    m_oAcuerdoCircular.oArc1 = pArco
                    m_oAcuerdoCircular.CreaSegmentoTangenteExtendido(1, 3000)
                    Call m_lPTClick.Add(pPT)
                    ' Count is read after Add, so the labels come out as PT1 and PT2.
                    AddGraphicToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, pPT, Drawing.Color.Red, Drawing.Color.Red, pElem, "  PT" & m_lPTClick.Count, True, True, 6)
                ElseIf m_lPTClick.Count = 1 Then
                    m_oAcuerdoCircular.oPT2 = pPT
                    m_oAcuerdoCircular.oArc2 = pArco
                    ' Same steps as the first click, filling the second point and arc and passing
                    ' 2.
                    m_oAcuerdoCircular.CreaSegmentoTangenteExtendido(2, 3000)
                    Call m_lPTClick.Add(pPT)
                    AddGraphicToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, pPT, Drawing.Color.Red, Drawing.Color.Red, pElem, "  PT" & m_lPTClick.Count, True, True, 6)
                End If

                ' Once both points are set, the radius form takes over; clearing the clicks makes
                ' the next click start a new pair with a fresh project.
                If m_lPTClick.Count = 2 Then
                    ' One form is shared: the first completed pair creates it, owned by the ArcMap
                    ' window, and later pairs give it the new fillet object and restart it.
                    If theSetRadioCurvaturaForm Is Nothing Then
                        theSetRadioCurvaturaForm = New frmSetRadioCurvatura(m_oAcuerdoCircular)
                        theSetRadioCurvaturaForm.Show(New Win32HWNDWrapper(g_App.hWnd))
                    Else
                        theSetRadioCurvaturaForm.oAC = m_oAcuerdoCircular
                        theSetRadioCurvaturaForm.StartFilletTool()
                    End If
                    m_lPTClick.Clear()
                End If
            End If
        Catch ex As Exception
            ' Any failure closes the form and drops its reference, so the next pair opens a new form. It also
            ' clears marks and clicks, so the pair must be picked again.
            If theSetRadioCurvaturaForm IsNot Nothing AndAlso Not theSetRadioCurvaturaForm.IsDisposed Then theSetRadioCurvaturaForm.Close()
            theSetRadioCurvaturaForm = Nothing
            pGra.DeleteAllElements()
            m_lPTClick.Clear()
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        ' Screen pixels become map coordinates, then the snapped location replaces them when a
        ' snap is found; OnMouseDown reads the result.
        g_MousePoint = g_oGlobalsArcGis.oMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)
        Dim pNewSnappingResult As ESRI.ArcGIS.Controls.ISnappingResult
        pNewSnappingResult = m_Snapper.Snap(g_MousePoint)
        ' Feedback is updated with the result even when nothing snapped.
        m_SnappingFeedback.Update(pNewSnappingResult, 0)
        If Not pNewSnappingResult Is Nothing Then
            g_MousePoint = pNewSnappingResult.Location
        End If
        ' A line feedback, when one exists, follows the snapped point.
        If Not g_pNewlinefeedback Is Nothing Then g_pNewlinefeedback.MoveTo(g_MousePoint)
    End Sub

    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    End Sub

    Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer)
        ' shift = 0 means Escape counts only with no Shift, Ctrl or Alt held.
        If (keyCode = 27 And shift = 0) Then
            'ESC
            Dim pGra As IGraphicsContainer = g_oGlobalsArcGis.oMxDoc.FocusMap
            pGra.DeleteAllElements()

            ' Only the graphics phase is redrawn, which is enough to erase the deleted marks.
            g_oGlobalsArcGis.oMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)

            Call m_lPTClick.Clear()
            ' Editing is stopped and the tool deactivated, so a new pair needs the tool to be
            ' picked again.
            Call StopEditing()
            Call DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
        End If
    End Sub
End Class
