' Provides an ArcMap tool whose click reads the simulation chosen in the network list combo box.
' It builds a cSDO for that simulation and passes "NO" to UpdateSelectedFeaturesPublicar. The
' constructor sets the texts and tries to load an image and cursor from embedded resources, then
' swaps in a regional caption when the dictionary has one. OnCreate keeps the application in a
' field and in g_App and enables the tool only under ArcMap. Enabled additionally needs
' g_oGlobals.sConnString to be set.
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports VB = Microsoft.VisualBasic
Imports System

<ProgId("VELROLIX.ToolSDO_PublicaNO"), _
ComClass(ToolSDO_PublicaNO.ClassId, ToolSDO_PublicaNO.InterfaceId, _
ToolSDO_PublicaNO.EventsId)> _
   Partial Public NotInheritable Class ToolSDO_PublicaNO
	 Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseTool

#Region "eventos documeto"

    Private m_docEvents As ESRI.ArcGIS.ArcMapUI.IDocumentEvents_Event

#End Region
    
    ''' <summary>
    ''' These GUIDs feed the ComClass attribute and must differ from those of toolSDO_PublicaSI;
    ''' changing one makes COM see a new class.
    ''' </summary>
    Public Const ClassId As String = "db37deba-af21-44c7-94ac-e0bda9184295"
    Public Const InterfaceId As String = "b082c018-485a-48e2-a9cd-6216e2050f23"
    Public Const EventsId As String = "5df57ec0-4c3a-4f2b-bfc2-9c45d73724a9"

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
        ' The doubled braces yield literal braces, giving HKEY_CLASSES_ROOT\CLSID\{g} for a GUID
        ' g; tools register under MxCommands, not the command-bar category used by menus.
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
        m_caption = "[Publica] = 'NO'" ' localizable text 
        m_message = "Marca los elementos de la base de datos SDO.fdb con [Publica]='NO'. Si hay selección en pantalla marca todos los elementos selccionados caso contrio debe clickar en cada elemento a marcar." ' localizable text
        m_toolTip = "" ' localizable text 
        m_name = "" 'unique id, non-localizable (e.g. "MyCategory_MyTool") 'Called to initialize the button.
        Try
            ' Resources are looked up as the class name plus .bmp or .cur, e.g.
            ' ToolSDO_PublicaNO.bmp. If either is missing, the exception is only traced and
            ' construction goes on; a bitmap that loaded before a cursor failure stays set.
            Dim bitmapResourceName As String = Me.GetType().Name & ".bmp"
            m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
            m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name + ".cur")
        Catch ex As System.Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
        Dim sText As String
        ' The key is the upper-cased ProgId, VELROLIX.TOOLSDO_PUBLICANO. g_oRegional must exist
        ' before construction. Only the caption is replaced; the message keeps its literal text.
        sText = UCase("VELROLIX.ToolSDO_PublicaNO")
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sText)) Then
            m_caption = g_oRegional.dControlTextDic(UCase(sText))
        End If


    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' A Nothing connection string disables the tool whatever the host. Once it is set, the
            ' result falls back to the base Enabled, which reflects m_enabled from OnCreate.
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
                ' Only an ArcMap host enables the tool; any other application hook leaves
                ' m_enabled False.
                m_enabled = True
            Else
                m_enabled = False
            End If

        End If

        ' Runs whether or not hook was Nothing, and takes the document from g_oGlobalsArcGis
        ' rather than from the hook.
        SetUpDocumentEvent(g_oGlobalsArcGis.oMxDoc)


    End Sub

    Public Sub OnNewDocument()
    End Sub

    Public Overrides Sub OnClick()
        Dim sSimul As String
        ' A new cSDO is built on every click from the shared globals and the simulation currently
        ' selected in cbxSimuls, so changing the combo between clicks targets another simulation.
        sSimul = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)
        Dim oSdo As cSDO
        oSdo = New cSDO(g_oGlobals, sSimul)
        ' The literal "NO" is the only functional difference from toolSDO_PublicaSI, which passes
        ' "SI" to the same method.
        oSdo.UpdateSelectedFeaturesPublicar("NO")
    End Sub

    ''' <summary>
    ''' Map mouse events are accepted but left empty; the marking runs from OnClick.
    ''' </summary>
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub
    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub
    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub

End Class
