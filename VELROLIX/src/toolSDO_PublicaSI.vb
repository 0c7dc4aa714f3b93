' Provides an ArcMap tool that passes "SI" to UpdateSelectedFeaturesPublicar on a cSDO built for
' the simulation selected in the network list combo box. Construction sets the texts, attempts to
' load a bitmap and cursor from resources named after the class, and takes a regional caption when
' one is keyed by the upper-cased ProgId. OnCreate records the application in a field and in g_App
' and enables the tool only under ArcMap. Enabled additionally returns False while g_oGlobals has
' no connection string.
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports VB = Microsoft.VisualBasic
Imports System

<ProgId("VELROLIX.toolSDO_PublicaSI"), _
ComClass(toolSDO_PublicaSI.ClassId, toolSDO_PublicaSI.InterfaceId, _
toolSDO_PublicaSI.EventsId)> _
   Partial Public NotInheritable Class toolSDO_PublicaSI
	 Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseTool

#Region "eventos documeto"

    Private m_docEvents As ESRI.ArcGIS.ArcMapUI.IDocumentEvents_Event

#End Region

    ''' <summary>
    ''' The ComClass attribute reads these GUIDs; they must stay distinct from ToolSDO_PublicaNO,
    ''' and changing one registers a different COM class.
    ''' </summary>
    Public Const ClassId As String = "ae74035b-d98c-4d7c-8f4b-f5beba53d7df"
    Public Const InterfaceId As String = "afd850b0-187b-43ce-831c-db5f20b3b1bf"
    Public Const EventsId As String = "2a85f5f5-4064-463e-aac6-e6f16eb3a303"

    ''' <summary>
    ''' The arcGIS Application object.
    ''' </summary>
    Private m_application As ESRI.ArcGIS.Framework.IApplication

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

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' With the braces escaped, a GUID g produces HKEY_CLASSES_ROOT\CLSID\{g}; MxCommands is
        ' the category for individual commands and tools.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub

#End Region

    Public Sub New()

        m_category = ""
        m_caption = "[Publica] = 'SI'" ' localizable text 
        m_message = "Marca los elementos de la base de datos SDO.fdb con [Publica]='SI'. Si hay selección en pantalla marca todos los elementos selccionados caso contrio debe clickar en cada elemento a marcar." ' localizable text
        m_toolTip = "" ' localizable text 
        m_name = "" 'unique id, non-localizable (e.g. "MyCategory_MyTool") 'Called to initialize the button.
        Try
            ' The resource names come from the type name, e.g. toolSDO_PublicaSI.bmp and
            ' toolSDO_PublicaSI.cur. A failure is only written to the trace, so the tool is still
            ' created, possibly without an image or cursor.
            Dim bitmapResourceName As String = Me.GetType().Name & ".bmp"
            m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
            m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name + ".cur")
        Catch ex As System.Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

        Dim sText As String
        ' The key is VELROLIX.TOOLSDO_PUBLICASI, the upper-cased ProgId. A missing entry keeps the
        ' literal caption. g_oRegional has to be initialised before this constructor runs.
        sText = UCase("VELROLIX.toolSDO_PublicaSI")
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sText)) Then
            m_caption = g_oRegional.dControlTextDic(UCase(sText))
        End If


    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' While the connection string is Nothing the tool stays disabled. Otherwise the base
            ' Enabled applies, returning the m_enabled value chosen in OnCreate.
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            Else
                Return MyBase.Enabled
            End If

        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, ESRI.ArcGIS.Framework.IApplication)
            g_App = m_application 'para capurar errores, ver mas ArcGIS.vb

            'Disable if it is not ArcMap
            If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
                ' m_enabled is True only for an IMxApplication hook, that is, ArcMap; other hosts
                ' set it False.
                m_enabled = True
            Else
                m_enabled = False
            End If

        End If

        ' Called even when hook is Nothing, using the document held in g_oGlobalsArcGis instead of
        ' one obtained from the hook.
        SetUpDocumentEvent(g_oGlobalsArcGis.oMxDoc)

    End Sub

    Public Sub OnNewDocument()
    End Sub

    Public Overrides Sub OnClick()
        Dim sSimul As String
        ' Every click builds a fresh cSDO from the globals and the simulation shown in cbxSimuls
        ' at that moment, so a different combo choice affects the next click.
        sSimul = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)
        Dim oSdo As cSDO
        oSdo = New cSDO(g_oGlobals, sSimul)
        ' Passing "SI" here is what distinguishes this tool from ToolSDO_PublicaNO, which calls
        ' the same method with "NO".
        oSdo.UpdateSelectedFeaturesPublicar("SI")
    End Sub

    ''' <summary>
    ''' Mouse handlers on the map are empty; all the work happens in OnClick.
    ''' </summary>
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub
    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub
    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub

End Class
