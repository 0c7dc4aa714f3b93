Option Compare Text

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF.CATIDs

''' <summary>
''' Command that works in ArcMap/Map/PageLayout
'''</summary>
<ComClass(cmdFlagNodeBuscar.ClassId, cmdFlagNodeBuscar.InterfaceId, cmdFlagNodeBuscar.EventsId), _
 ProgId("VELROLIX.cmdFlagNodeBuscar")> _
Public NotInheritable Class cmdFlagNodeBuscar
    Inherits BaseCommand

#Region "COM GUIDs"
    ''' <summary>
    ''' COM identity of this command; changing it needs unregistering and registering again.
    ''' </summary>
    Public Const ClassId As String = "0de71fed-8184-4acd-92cf-08e032252581"
    Public Const InterfaceId As String = "6c5a3d77-468b-481d-9116-f480ecf60226"
    Public Const EventsId As String = "3cc20830-69b7-4442-982c-18b3cb6f5236"
#End Region

    Private m_application As IApplication

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registration places the class in the ArcMap commands category.
    ''' </summary>
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

        'Add any COM registration code after the ArcGISCategoryRegistration() call

    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call

    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' For example HKEY_CLASSES_ROOT\CLSID\{0de71fed-8184-4acd-92cf-08e032252581}.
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
        MyBase.New()
        MyBase.m_category = "" 'localizable text 
        MyBase.m_caption = "Generar Flag Nodes"
        ' The message defines a branch as the arcs sharing one IdRamal value, and says
        ' IDRamalGen is written on the end nodes of each branch.
        MyBase.m_message = "Genera los FlagNode a partir de la codificación IDRamal de la capa de Arcos." & vbCrLf & _
                           "Informa el campo [IDRamalGen] de los nodos extremos de cada ramal." & vbCrLf & _
                           "Un ramal será el cunjunto de arcos que comparte el mismo valor de [IdRamal]"
        ' The tooltip differs from the caption and is not replaced by the regional lookup
        ' below.
        MyBase.m_toolTip = "Buscar Flag Node" 'localizable text 
        MyBase.m_name = "" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

        ' Only the caption is overridden, keyed by VELROLIX.CMDFLAGNODEBUSCAR.
        Dim sTmp As String = UCase("VELROLIX.cmdFlagNodeBuscar")
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sTmp)) Then
            MyBase.m_caption = g_oRegional.dControlTextDic.Item(UCase(sTmp))
        End If
        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            End If
            Return MyBase.Enabled
        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = hook
            ' Stores the application in the shared g_App that other commands read for the
            ' ArcMap window handle.
            g_App = m_application
            ' Enabled only under ArcMap; a null hook leaves the base state unchanged.
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        ' The end node of each branch (reached by the branch, no child arc of it) becomes its flag node; the topology is stored.
        Dim sRed As String = ModF.getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls)
        Dim oProj As New cProjecte(g_oGlobals.sConnString, sRed, g_oGlobals, 2, True, False, False, True, False, Nothing, False, False)
        For Each oNod As cNodos In oProj.lNodes
            Dim oArc As cArcos = oNod.oArcPare
            oNod.idRamalGen = If(oArc IsNot Nothing AndAlso oArc.iRamalId <> -1 AndAlso Not oNod.lArcsFills.Exists(Function(x) x.iRamalId = oArc.iRamalId), oArc.iRamalId, -1)
            oNod.FlagNode = If(oNod.idRamalGen = -1, 0, 1)
        Next
        NetClass_SaveTopologicalData2(oProj, sRed, True)
    End Sub
End Class
