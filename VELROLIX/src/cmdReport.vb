Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.CATIDs

''' <summary>
''' ArcMap command that refreshes the network tables, rebuilds the report database and can export
''' its reports to PDF.
''' </summary>
<ComClass(cmdReport.ClassId, cmdReport.InterfaceId, cmdReport.EventsId), _
 ProgId("VELROLIX.cmdReport")> _
Public NotInheritable Class cmdReport
    Inherits BaseCommand

#Region "COM Registration Function(s)"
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

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

#Region "COM GUIDs"
    Public Const ClassId As String = "b93af9f4-936c-41bd-8e2f-860f31603288"
    Public Const InterfaceId As String = "ab0edade-2127-4b75-9a7d-62a821b716e3"
    Public Const EventsId As String = "7efedd98-c073-4a28-bc4b-9d0a5c2781d2"
#End Region

    Private m_application As IApplication

    Public Sub New()
        MyBase.m_category = ""  'localizable text
        MyBase.m_caption = "Crear Informe"  'localizable text
        MyBase.m_message = "Crear Informe"   'localizable text 
        MyBase.m_toolTip = "Crear Informe"   'localizable text 
        MyBase.m_name = ""   'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

        'get custom text from SIGOPRAMdic language file if exists
        If g_oRegional.dControlTextDic.ContainsKey(UCase("VELROLIX.cmdReport")) Then
            MyBase.m_caption = g_oRegional.dControlTextDic(UCase("VELROLIX.cmdReport"))
        End If

        Try
            Dim bitmapResourceName As String = Me.GetType().Name & ".bmp"
            m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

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
        If hook Is Nothing Then Return

        m_application = hook
        'Disable if it is not ArcMap
        If TypeOf hook Is IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
    End Sub

    Public Overrides Sub OnClick()
        'Create Projecte Object containing required tables
        'Arcos, Hidrantes, Nodos, Parcelas, Circuitos conities
        'Setup project information

        Dim oProjecte As New cProjecte(g_oGlobals.sConnString, "", g_oGlobals, 6, True, False, False, True, False, Nothing, False, False)
        Dim oReporting As New cReporting(g_oGlobals, oProjecte)

        Try
            'Actualiza tpo secundario de arcos según diametro
            g_oGlobalsArcGis.ActualizaTabla_Arcos_T("") 'Arcos de toda la red
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            'Copnia de la base de datos de informe desde DefSimul para evitar problemas con consultas
            oReporting.CopyDefSimulReports()
            'Actualiza el Tipo de Diámetro en TAb_Ramals
            g_oGlobalsArcGis.ActualizaTab_Ramales(oProjecte)
            ' False is passed because the fresh copy was made just above. Tab_Ramals was updated
            ' before this call, so the copied table includes that update.
            oReporting.UpdateReportTables(False)
            MsgBox("Base de datos de Informe creada en " & oReporting.sReportDBPath, vbInformation + vbOKOnly)
            Dim response As MsgBoxResult = MsgBox("Desea Exportar Informes a PDF?", vbYesNo)

            If response = MsgBoxResult.Yes Then
                ' False leaves the PDFs unopened. The user is told the folder instead, which
                ' avoids opening seven viewers.
                oReporting.CreateDocument(False)
                MsgBox("Informes en formato PDF en la carpeta " & oReporting.sPDFFileFolderPath, vbInformation + vbOKOnly)

            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + ex.StackTrace)
            Return
        End Try


    End Sub
End Class
