' Publishes the local SDO file geodatabase of the network chosen in the networks combo, from an
' ArcMap command. The constructor sets the caption, message and icon, and replaces the caption
' with a regional text when the dictionary has an entry for the command's ProgId. OnCreate keeps
' the application hook and enables the command only inside ArcMap, and Enabled also requires a
' connection string in g_oGlobals. OnClick builds a cSDO for the selected network, stops with an
' error if its local database is missing, and calls PublicarSDO only after the user confirms.
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The ProgId here is the same text the constructor upper-cases to look up the regional caption, so
''' renaming one without the other loses that caption.
''' </summary>
<ComClass(cmdPublicaSDOContratista.ClassId, cmdPublicaSDOContratista.InterfaceId, cmdPublicaSDOContratista.EventsId), _
 ProgId("VELROLIX.cmdPublicaSDO")> _
Public NotInheritable Class cmdPublicaSDOContratista
    Inherits BaseCommand


    Private m_docEvents As IDocumentEvents_Event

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
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces give literal braces around the GUID, so the key reads
        ' HKEY_CLASSES_ROOT\CLSID\{guid} for the class being registered or unregistered.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region

    Public Const ClassId As String = "c35816e5-012d-4817-a0ec-b32270e3b8ac"
    Public Const InterfaceId As String = "99363eb2-f8fb-4e9d-b21d-f0995ddfea1e"
    Public Const EventsId As String = "446459f6-7517-4bc9-b91f-19ffd65a7e92"
    Private m_application As IApplication

    Public Sub New()
        MyBase.New()

        'Nombre en TOC y Ctrl+Z
        MyBase.m_category = "" 'localize text
        MyBase.m_caption = "Publica SDO" '"localize text"
        MyBase.m_message = "Sube a ArcGisOnLine (Portal) los elementos de la base de datos SDO.FGD local marcados con el atributo [publicar] = 'SI'" & vbCrLf &
            "Se abrirá una carpeta donde deberá ejecutar el archivo 'PiblicarSDO.bat'." & vbCrLf &
            "Deberá tener ArcGisPro instalado y las respectivas credenciales de Portal." ' localize text
        MyBase.m_toolTip = ""  'localize text 
        MyBase.m_name = ""
        Try
            ' The icon is an embedded resource named after the class, here
            ' cmdPublicaSDOContratista.bmp; if it is missing the exception is only traced and the
            ' command shows no bitmap.
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

        '21/4/2010
        Dim sCurrentCommand As String
        ' The dictionary is queried with the upper-case key VELROLIX.CMDPUBLICASDO; without a
        ' matching entry the Spanish caption set above stays.
        sCurrentCommand = UCase("VELROLIX.cmdPublicaSDO")
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sCurrentCommand)) = True Then
            MyBase.m_caption = g_oRegional.dControlTextDic(UCase(sCurrentCommand))
        End If
    End Sub

    ''' <summary>
    ''' Returns False while no connection string has been set, whatever OnCreate decided; otherwise
    ''' the base value, which reflects m_enabled.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            '17/2/2010
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            Else
                Return MyBase.Enabled
            End If
        End Get
    End Property

    Public Sub SetUpDocumentEvent(ByVal myDocument As IDocument)

    End Sub

    Public Overloads Sub OnNewDocument()
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook IsNot Nothing Then
            ' The hook is cast to IApplication before the ArcMap test, so the cast runs for any
            ' non-null hook and only IMxApplication hooks enable the command.
            m_application = CType(hook, IApplication)

            'Disable if it is not Arcmap
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()

        ' The network name is the combo's selected text; cSDO uses it to locate that network's
        ' local SDO database.
        Dim sRED As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls)
        Dim oSDO As New cSDO(g_oGlobals, sRED)
        ' With no local SDO.gdb nothing is published and no confirmation is asked.
        If oSDO.SDOExists = False Then
            MessageBox.Show("No se ha creado la BD local del SDO. Deberá generar SDO.gdb en local.", "SIGOPRAM", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub

        End If

        Dim sTxt As String
        sTxt = "Atención! Se subirán los elementos de la base de datos local " & oSDO.sPathSDOGeoFolder & "\SDO.gdb marcados con [publicar]='SI' al SDO-Contratistal." &
            vbCrLf & "Deberá ejecutar el archivo 'PublicarSDO.bat' en la carpeta que se abrirá a continuación." &
            vbCrLf & "Desea continuar?"

        Dim dResult As DialogResult
        dResult = MessageBox.Show(sTxt, "SIGOPRAM", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
        ' Only OK leads to PublicarSDO; Cancel or closing the dialog leaves everything untouched.
        If dResult = Windows.Forms.DialogResult.OK Then
            oSDO.PublicarSDO("PPI")
        End If


    End Sub
End Class
