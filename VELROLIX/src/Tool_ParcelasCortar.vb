Option Strict Off
Option Explicit On


Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Data.OleDb

<ComClass(Tool_ParcelasCortar.ClassId, Tool_ParcelasCortar.InterfaceId, Tool_ParcelasCortar.EventsId), _
 System.Runtime.InteropServices.ProgId("VELROLIX.Tool_ParcelasCortar")> _
Public NotInheritable Class Tool_ParcelasCortar
    Inherits BaseTool

#Region "Class Constructor"

    Public Sub New()

        m_category = ""  'localizable text
        m_caption = "Cortar Parcela"
        m_message = "Cortar Parcela"
        m_toolTip = "Cortar Parcela" 'localizable text
        m_name = "" 'unique id, non-localizable (e.g. "MyCategory_MyTool")

        Dim sKey As String = "VELROLIX.Tool_ParcelasCortar"

        If g_oRegional.dControlTextDic.ContainsKey(UCase(sKey & ".caption")) And _
         g_oRegional.dControlTextDic.ContainsKey(UCase(sKey & ".message")) Then

            m_caption = g_oRegional.GetRegionalText(UCase(sKey & ".caption"), "", "", "", "")
            m_toolTip = m_caption
            m_message = g_oRegional.GetRegionalText(UCase(sKey & ".message"), "", "", "", "")
        End If

        Try
            Dim bitmapResourceName As String = GetType(Tool_ParcelasCortar).Name + ".bmp"
            m_bitmap = New Bitmap(GetType(Tool_ParcelasCortar), bitmapResourceName)
            m_cursor = New System.Windows.Forms.Cursor(GetType(Tool_ParcelasCortar), GetType(Tool_ParcelasCortar).Name + ".cur")
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

#End Region

    Private m_application As IApplication

    ' A creatable COM class must have a Guid attribute to specify 
    'a fixed GUID, and a ProgId attribute to specify the string name 
    'that identifies the class to COM. If either attribute is missing or 
    ' invalid, the class cannot be registered.
    ' DO NOT change the GUID value below, unless you are defining
    ' a different CoClass with the same programmatic identifier (ProgId).

    Public Const ClassId As String = "52aad4eb-cb7c-48df-bb3f-5494d2d73587"
    Public Const InterfaceId As String = "34ab02c2-a467-457c-b588-f82a5b1c928b"
    Public Const EventsId As String = "238464e1-0b2e-455c-a78d-80e43edd1499"

    ' These routines are called when the class is registered, or unregistered,
    ' from the Component Category Registrar. Do not modify these routines.
    'Registers the ArcGIS Desktop commands category.
    <System.Runtime.InteropServices.ComRegisterFunction(), System.Runtime.InteropServices.ComVisible(False)> _
     Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ArcGISCategoryRegistration(registerType)
    End Sub

    'Unregisters the ArcGIS Desktop commands category.
    <System.Runtime.InteropServices.ComUnregisterFunction(), System.Runtime.InteropServices.ComVisible(False)> _
     Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook IsNot Nothing Then
            m_application = CType(hook, IApplication)

            'Disable if it is not ArcMap
            If (TypeOf hook Is IMxApplication) Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If

    End Sub

#Region "events"

    ''' <summary>
    ''' Parcel cutting is drawn as a feedback line: left clicks add vertices and a Shift release
    ''' finishes the line.
    ''' </summary>
    Public Overrides Sub OnClick()

        If g_oGlobalsArcGis.GetProjectFClasses(g_oLicense.bFlagControlLic) Then

            Dim sFilePaht As String
            sFilePaht = g_oGlobals.sLyrsPath

            g_hasMouseMoved = False

            ' The first activation sets up snapping with every option off. Later activations reuse
            ' the existing feedback line and only check that it is ready.
            If g_pNewlinefeedback Is Nothing Then

                ' Initialize line feedback and the Snap Environment, also the
                'constraints
                SetSnapEnv(False, False, False, False, False, False, False, False, False, False, False)

            Else

                ' verify line feedback object in initialized state
                DrawlineFeedback()

            End If
        End If

    End Sub

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

        ' Project classes are checked on each click with False, whereas OnClick passes the license
        ' flag.
        If g_oGlobalsArcGis.GetProjectFClasses(False) Then

            If Button = 1 Then  'Left Button
                ' Each left click adds a vertex at g_MousePoint as last set by OnMouseMove, using
                ' the Arc_Ramal element type.
                FeedBackLineDraw(g_MousePoint, TipoElemento.Arc_Ramal, False)
            Else
                DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
            End If

        End If


    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

        ' Errors while moving are ignored, so a failed snap or feedback update does not break the
        ' drawing in progress.
        On Error Resume Next
        ' Snapping applies only when no line is being drawn or the project is Reg_Interior.
        ' Otherwise the line follows the document's unsnapped current location.
        If (g_pNewlinefeedback Is Nothing) Or (g_Tipo_proj = TipoProj.Reg_Interior) Then 'It means you have changed of tool and you don't need to snap anymore...
            g_MousePoint = g_oGlobalsArcGis.oMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)
            Dim pSnappingResult As Esri.ArcGIS.Controls.ISnappingResult = m_Snapper.Snap(g_MousePoint)

            m_SnappingFeedback.Update(pSnappingResult, 0)

            If Not pSnappingResult Is Nothing Then
                g_MousePoint = pSnappingResult.Location
            End If

            If Not g_pNewlinefeedback Is Nothing Then
                g_pNewlinefeedback.MoveTo(g_MousePoint)
            End If

        Else
            g_MousePoint = g_oGlobalsArcGis.oMxDoc.CurrentLocation
            g_pNewlinefeedback.MoveTo(g_MousePoint)


        End If

    End Sub

    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Dim pGeom As IGeometry


        ' Shift alone has the value 1, so a release with Shift plus another modifier does not
        ' finish the line.
        If Shift = 1 Then   'Shift Button clicked...
            pGeom = g_pNewlinefeedback.Stop()
            CortarParcela(pGeom)
            ' Clearing the feedback line makes the next OnClick set up snapping again and lets the
            ' next click start a new line.
            g_pNewlinefeedback = Nothing
            g_oGlobalsArcGis.oMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)

        End If
    End Sub

    Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer)
        ' Escape with no modifier keys ends editing and deactivates the tool.
        If keyCode = 27 And shift = 0 Then ' ESC key
            StopEditing()
            DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
        End If
    End Sub
#End Region

#Region "Estat de la comanda"

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            Else
                Return MyBase.Enabled
            End If
        End Get
    End Property

#End Region

End Class
