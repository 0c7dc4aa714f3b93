' An ArcMap command that refreshes the branch data of the selected project and then, if confirmed,
' centres equipment on stations within a radius. OnClick checks the project feature classes and,
' in demo mode, the project itself, then builds a cProjecte from the connection string. It runs
' three steps on that object in a fixed order: update Tab_Ramales, classify nodes against branch
' PKs, and update PKs of plan elements using q.lTab_Ramals. OnCreate also sets the shared globals
' g_App and g_MxApp.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI

<ComClass(cmdSnapToArcos.ClassId, cmdSnapToArcos.InterfaceId, cmdSnapToArcos.EventsId), _
ProgId("VELROLIX.cmdSnapToArcos")> _
Public NotInheritable Class cmdSnapToArcos
    Inherits BaseCommand
    Public Const ClassId As String = "2ac6dfde-0166-4995-93a4-e2e29577a666"
    Public Const InterfaceId As String = "1188b43b-38bb-4277-a468-495021623145"
    Public Const EventsId As String = "92863b94-92ae-40d6-beb8-88e04f5b06c4"

    'a reference to the application object
    Dim m_application As IApplication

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
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

#End Region

    Public Sub New()
        MyBase.m_category = "" 'localizable text
        MyBase.m_caption = "Ubicar elementos trazado sobre arcos"  'localizable text
        MyBase.m_message = "Ubicar elementos trazado sobre arcos"  'localizable text
        MyBase.m_toolTip = "Ubicar elementos trazado sobre arcos"  'localizable text
        MyBase.m_name = ""  'unique id, non-localizable (e.g. "MyCategory_MyCommand")

        ' The key is the upper-cased ProgId, VELROLIX.CMDSNAPTOARCOS; if the regional dictionary
        ' has it, its text replaces the default caption, otherwise the default stays.
        Dim sCod As String = UCase("VELROLIX.cmdSnapToArcos")
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sCod)) Then MyBase.m_caption = g_oRegional.dControlTextDic(UCase(sCod))

        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    ''' <summary>
    ''' Beyond the base state, the command is disabled whenever g_oGlobals.sConnString is Nothing.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            If g_oGlobals.sConnString Is Nothing Then Return False
            Return MyBase.Enabled
        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then
            Exit Sub
        End If

        m_application = CType(hook, IApplication)
        ' Both globals receive the same host object.
        g_App = m_application
        g_MxApp = g_App

        'Disable if it is not ArcMap
        If TypeOf hook Is IMxApplication Then
            MyBase.m_enabled = True
        Else
            MyBase.m_enabled = False
        End If

    End Sub

    Public Overrides Sub OnClick()

        ' A False result from GetProjectFClasses, given the license control flag, ends the click
        ' before the project is even read.
        If g_oGlobalsArcGis.GetProjectFClasses(g_oLicense.bFlagControlLic) = False Then Return
        Dim sProjecte As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)
        If sProjecte Is Nothing Then Return
        ' In demo mode the project must also pass CheckMododemo, or nothing is changed.
        If g_oLicense.bDemoMode Then
            If Not CheckMododemo(sProjecte) Then Return
        End If
        ' Builds the project object from the connection string, project name and globals with
        ' fixed option flags; the three calls below all work on this same q.
        Dim q As New cProjecte(g_oGlobals.sConnString, sProjecte, g_oGlobals, 2, False, False, False, True, True, Nothing, False, False)

        'update Tab_Ramales y Tab_Projects
        g_oGlobalsArcGis.ActualizaTab_Ramales(q)

        'Modifica les relacions planetes hi tab_ramales
        q.ClasificaNodosConRamalPks()

        ' Uses the branch list q.lTab_Ramals, which holds whatever the two preceding steps left in
        ' q.
        g_oGlobalsArcGis.UpdatePksElementosPlanta(q, sProjecte, q.lTab_Ramals)
        '6: CENTRAR EQUIPOS (Desagues, Ventosas) EN ESTACIONES
        Dim result As MsgBoxResult
        ' Cancel ends here with the earlier updates already applied; only OK leads to centring.
        result = MsgBox("Centrar Equipos (Ventosas, Desgües, etc.) cerca de Estaciones ?", vbOKCancel, "SIGOPRAM")
        If result = vbOK Then
            Dim radi As Double
            ' The box opens with 3. Entering 2.5 centres equipment within 2.5 m, while a cancelled
            ' (empty) or non-numeric entry returns silently without centring.
            Dim sRadi As String = InputBox("Radio sobre Estacion (m)", "SIGOPRAM", 3)
            If Not IsNumeric(sRadi) Then Return
            radi = CDbl(sRadi)
            g_oGlobalsArcGis.CentratEquiposenEstaciones(sProjecte, radi)
        End If
    End Sub
End Class
