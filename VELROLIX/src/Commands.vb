' Four ArcMap commands work on the local SDO geodatabase of the network picked in the shared
' network combo: one compares it with the web as-built copy, one builds it, one opens a publishing
' form and one uploads it. Each class adds itself to ArcMap's command category through its COM
' register functions. Each takes its caption from the regional text dictionary when a key matches.
' Each stays disabled until the global connection string is set and OnCreate has seen an ArcMap
' hook. Click handlers read the combo text, build a cSDO for that network and drive it through a
' chain of dialogs. The classes share module-level state: g_oGlobals, g_oRegional,
' g_oGlobalsArcGis, theRedesListCtrl, the single theSDOPublicarForm and g_App, which only
' cmdCreaBD and cmdGridPublica assign, in their OnCreate.
Imports VELROLIX.ModVar
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Imports System.Runtime.CompilerServices
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Location

Imports Microsoft.Office.Interop.Access
Imports System.Windows.Forms.DataVisualization.Charting
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor

''' <summary>
''' Compares the local SDO.gdb with the web as-built SDO, either only checking which elements exist
''' or also moving web stations to match the local ones within a distance the user gives.
''' </summary>
<ComClass(cmdCheckSDOAsBuild.ClassId, cmdCheckSDOAsBuild.InterfaceId, cmdCheckSDOAsBuild.EventsId), _
 ProgId("VELROLIX.cmdCheckSDOAsBuild")> _
Public NotInheritable Class cmdCheckSDOAsBuild
    Inherits BaseCommand
    Private m_docEvents As IDocumentEvents_Event

#Region "COM GUIDs"
    ''' <summary>
    ''' These GUIDs are the COM identity given to ComClass and written to the registry; changing
    ''' them makes ArcMap see a different command, and toolbars that hold the old one lose it.
    ''' </summary>
    Public Const ClassId As String = "c03358fe-b1c9-4244-bf54-c2754cc9b3a2"
    Public Const InterfaceId As String = "f1703c8f-dde1-4617-b30a-0df2cf021c18"
    Public Const EventsId As String = "fca6d30e-7dd8-473e-a460-8ebd7caf9f05"
#End Region

    ''' <summary>
    ''' Set in OnCreate from the hook; stays Nothing if ArcMap passes no hook.
    ''' </summary>
    Private m_application As IApplication

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' COM registration runs this with the class type when the assembly is registered, so the
    ''' command appears in ArcMap's command category without further setup.
    ''' </summary>
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ArcGISCategoryRegistration(registerType)
    End Sub
    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ArcGISCategoryUnregistration(registerType)
    End Sub
    'registration and unregistration code prevents the 
    'Commands folder from being polluted
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces are literal braces in String.Format, so for this class the key is
        ' HKEY_CLASSES_ROOT\CLSID\{c03358fe-b1c9-4244-bf54-c2754cc9b3a2}, the CLSID key that
        ' MxCommands registers under.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        ' Builds the same key as registration so that unregistering removes exactly the entry that
        ' registration added.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    ''' <summary>
    ''' Sets the fixed texts ArcMap shows for the command; the caption may be replaced below by the
    ''' regional dictionary, but the message text is never replaced.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_category = ""
        m_caption = "Actualizar SDO WEB"
        m_message = "Compara los SDO As-Built Web y Local." + vbCrLf +
        "Puede OPTAR por solo comparar existencias o ACTUALIZAR la UBICACIÓN y PK de las estaciones del SDO Web haciendolas conicidir con las del SDO Local." + vbCrLf +
        "Se abrirá una carpeta donde deberá ejecutar el archivo 'CompararSDO.bat'."
        m_toolTip = ""
        m_name = ""   'unique id, non-localizable (e.g. "MyCategory_MyCommand")
        Try
            'For the ArcMap icon the property makes use of GetType().
            'Embed the icon into your add-in project. The default name space will be your
            'project's root name space. If a folder structure exists, e.g. Images (where the
            'icon is contained) then precede the name with the folder name, for example:
            '"Images.toitationicon16.bmp" where the root name space is not used.
            Dim bmpFileName As String = Me.GetType().Name + ".bmp"
            ' Loads an embedded resource named after the type, here "cmdCheckSDOAsBuild.bmp"; if
            ' it is not found the exception is only traced and the command shows no icon.
            m_bitmap = New Bitmap(Me.GetType(), bmpFileName)
        Catch ex As System.Exception
            Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
        ' Lookup keys are upper case, e.g. "VELROLIX.CMDCHECKSDOASBUILD". Without a matching entry
        ' the default caption above stays.
        Dim sClave As String = UCase("VELROLIX.cmdCheckSDOAsBuild")
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sClave)) Then
            m_caption = g_oRegional.dControlTextDic.Item(UCase(sClave))
        End If

    End Sub
    ''' <summary>
    ''' ArcMap polls this often; with no connection string the command is greyed out whatever
    ''' OnCreate decided, otherwise the base returns m_enabled as set in OnCreate.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            Else
                Return MyBase.Enabled
            End If
        End Get
    End Property
    Public Sub OnNewDocument()
    End Sub


    ''' <summary>
    ''' ArcMap calls this once with the application object; the cast throws if the hook does not
    ''' implement IApplication, and only an ArcMap hook (IMxApplication) enables the command.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook IsNot Nothing Then
            m_application = CType(hook, IApplication)

            If (TypeOf hook Is IMxApplication) Then
                m_enabled = True
            Else
                m_enabled = False
            End If

        End If


    End Sub
    ''' <summary>
    ''' Order matters: the existence check comes first, then the publish flags are refreshed, and
    ''' only then is the user asked whether to compare and how.
    ''' </summary>
    Public Overrides Sub OnClick()


        ' Comprobar si existe SDO folder y SDO.gdb y feature datasets
        Dim sRecinto As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)

        Dim oSDO As New cSDO(g_oGlobals, sRecinto)
        ' Without a local SDO.gdb there is nothing to compare, so the command stops before any
        ' changes.
        If oSDO.SDOExists = False Then
            MessageBox.Show("No se ha creado la BD local del SDO. Deberá generar SDO.gdb en local.", "SIGOPRAM", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Runs before the confirmation dialog, so the publish flags are refreshed even when the
        ' user then cancels.
        oSDO.Actualiza_AsBuit_Publicar_from_Estaciones3()

        ' The path comes from cSDO, so the message names the geodatabase of the selected network.
        Dim msg As String = "Se comparará los elementos Hidrantes, Tomas, Desagues, Ventosas, Seccionamientos y Genericas desde la base de datos local " + oSDO.sPathSDOGeoFolder + "\SDO.gdb con lo existente en el SDO Web" + vbCrLf +
            "Para tal, deberá ejecutar el archivo 'Comparar.bat' en la carpeta que se abrirá." + vbCrLf +
            "Desea continuar?"

        Dim dResult As DialogResult = MessageBox.Show(msg, "SIGOPRAM", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
        If dResult = Windows.Forms.DialogResult.OK Then
            msg = "Desea ACTUALIZAR UBICACIÓN de las estaciones en el SDO WEB?"
            ' Yes compares and moves web stations, No only compares, and Cancel does nothing
            ' further.
            dResult = MessageBox.Show(msg, "SIGOPRAM", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
            If dResult = DialogResult.Yes Then
                ' Offers 20 as the default; an empty or non-numeric answer, or closing the box,
                ' ends the command silently.
                Dim sDistancia As String = InputBox("Introduzca una distancia máxima de desplazamiento de seguridad.", "SIGOPRAM", 20)
                If Not IsNumeric(sDistancia) Then Exit Sub
                ' The implicit String to Integer conversion rounds, so "12.6" becomes 13 and
                ' "12.5" becomes 12 under VB's banker's rounding.
                Dim iMaximunDistanceReRober As Integer = sDistancia
                oSDO.CompararSDOAsBuild(True, iMaximunDistanceReRober)
            ElseIf dResult = DialogResult.No Then
                ' The distance argument here is the same 20 the prompt offers, sent with False so
                ' no positions change.
                oSDO.CompararSDOAsBuild(False, 20)
            ElseIf dResult = DialogResult.Cancel Then
                Exit Sub
            End If


        End If
    End Sub

End Class

<ComClass(cmdCreaBD.ClassId, cmdCreaBD.InterfaceId, cmdCreaBD.EventsId), _
 ProgId("VELROLIX.cmdCreaBD")> _
Partial Public NotInheritable Class cmdCreaBD
    Inherits BaseCommand
    ''' <summary>
    ''' Declared in every command class but never assigned or read by the code of these classes.
    ''' </summary>
    Private m_docEvents As IDocumentEvents_Event

#Region "COM GUIDs"
    Public Const ClassId As String = "23d69380-470d-4967-86f2-0b426aa9a685"
    Public Const InterfaceId As String = "f4847c6f-21be-4cdd-a6b7-967ed3a08e17"
    Public Const EventsId As String = "4b73710c-3c82-4b0c-b894-3e5bfb00f560"
#End Region

    Private m_application As IApplication

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ArcGISCategoryRegistration(registerType)
    End Sub
    <ComUnregisterFunction(), ComVisible(False)> _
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
#End Region

    ''' <summary>
    ''' Same setup pattern as the other commands: fixed texts, an embedded bitmap named after the
    ''' type, and an optional caption from the regional dictionary.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_category = ""
        m_caption = "Crea SDO.FGD"
        m_message = "Crea base de datos SDO.FGD en local. Sí hay Estaciones o Hidrantes SELECCIONADOS solos esos elementos serán añadidos a la base de datos SDO_Local. Caso contrário TODAS las estaciones y Hidrantes." + vbCrLf +
        "Solo se importrán ramalas con Clave_Obra (OT#4) informada!  "
        m_toolTip = ""
        m_name = ""
        Try
            Dim bmpFileName As String = Me.GetType().Name + ".bmp"
            m_bitmap = New Bitmap(Me.GetType(), bmpFileName)
        Catch ex As System.Exception
            Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
        Dim sClave As String = UCase("VELROLIX.cmdCreaBD")
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sClave)) Then
            m_caption = g_oRegional.dControlTextDic.Item(UCase(sClave))
        End If
    End Sub
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            Else
                Return MyBase.Enabled
            End If
        End Get
    End Property
    ''' <summary>
    ''' Besides enabling the command, stores the application in g_App, which cmdGridPublica's
    ''' OnClick uses as the owner window of its form.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook IsNot Nothing Then
            m_application = CType(hook, IApplication)
            g_App = m_application

            If (TypeOf hook Is IMxApplication) Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
        ' Runs outside the hook check, so it runs even when the hook is Nothing; it needs
        ' g_oGlobalsArcGis.oMxDoc to be set already.
        SetUpDocumentEvent(CType(g_oGlobalsArcGis.oMxDoc, IDocument))
    End Sub
    Public Sub OnNewDocument()
    End Sub
    ''' <summary>
    ''' Builds the local SDO.gdb: it collects the user's options through several dialogs, refreshes
    ''' the Recintos tags, and then calls GeneraBD.
    ''' </summary>
    Public Overrides Sub OnClick()
        Dim dResult As DialogResult = MessageBox.Show("No olvide informar [Parcelas.SDO_Contratistas] y Clave_obra en la tabla de ramales." + vbCrLf +
            "Solo las parcelas con [Contratistas_SDO] con informado y elementos de ramales con clave_obra informados con un código de 4 dígitos serán incorporados al SDO!", "SIGOPRAM", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
        If dResult = DialogResult.Cancel Then Exit Sub
        Dim sRecinto As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)
        Dim oSDO As New cSDO(g_oGlobals, sRecinto)
        Dim bOk As Boolean = True
        ' The selection decides the scope; for example, with 3 selected tags the prompt says 3
        ' elements will be migrated, and with none it says all elements will be uploaded.
        Dim iSelected As Integer = oSDO.lSelectedTAGs_Obra.Count
        Dim mResult As MsgBoxResult
        If iSelected > 0 Then
            mResult = MsgBox("Se migrarán los " & oSDO.lSelectedTAGs_Obra.Count & " relativos a elementos (Estaciones y Hidrantes) desde SIGOPRAM hacia el SDO Local." + vbCrLf + "Desea continuar?", MsgBoxStyle.YesNo, "SIGOPRAM")
            If mResult = MsgBoxResult.No Then Exit Sub
        Else
            mResult = MsgBox("Se subirán TODOS los elementos (Estaciones y Hidrantes) al SDO Local." + vbCrLf + "Desea continuar?", MsgBoxStyle.YesNo, "SIGOPRAM")
            If mResult = MsgBoxResult.No Then Exit Sub
        End If
        mResult = MsgBox("Desea borrar el contenido existente en el SDO Local?", MsgBoxStyle.YesNo, "SIGOPRAM")
        ' Kept as Object, bBorrar stays Nothing unless the answer is Yes; in the If below Nothing
        ' converts to False, so the delete confirmation appears only after Yes, and GeneraBD
        ' receives either True or Nothing.
        Dim bBorrar As Object = Nothing
        If mResult = MsgBoxResult.Yes Then bBorrar = True
        If bBorrar Then
            Dim dConfirm As DialogResult = MessageBox.Show("Atención! Ha seleccionado BORRAR TODO el contenido existente del SDO local (SDO.gdb)" + vbCrLf + "Está seguro que desea continuar?", "SIGOPRAM", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
            ' Cancelling here ends the whole command rather than just skipping the delete.
            If dConfirm = DialogResult.Cancel Then Exit Sub
        End If
        mResult = MsgBox("Desea informar las características de los hidrantes NO ejecutados?", MsgBoxStyle.YesNo, "SIGOPRAM")
        ' Defaults to True, so only an explicit No leaves out the non-built hydrants.
        Dim bNoEjecutados As Boolean = True
        If mResult = MsgBoxResult.No Then bNoEjecutados = False
        mResult = MsgBox("Desea usar geometrias de 3rias desde Ejes_3rias (3D)? No para usar Arcos (2D).", MsgBoxStyle.YesNo, "SIGOPRAM")
        ' Defaults to False, so only Yes selects the 3D axis geometries; No keeps the 2D arcs.
        Dim b3D As Boolean = False
        If mResult = MsgBoxResult.Yes Then b3D = True
        ' GeneraBD runs only when the Recintos layer is loaded and UpdateRecintosTags reports
        ' success for the selected network; otherwise nothing is built.
        If g_oGlobalsArcGis.oRecintosFClass Is Nothing Then
            MsgBox("Capa Recintos no encontrada!", MsgBoxStyle.Exclamation, "SIGOPRAM")
        Else
            Dim bUpdated As Boolean = g_oGlobalsArcGis.UpdateRecintosTags(sRecinto)
            ' The shape option for the tomas lines is fixed to the centroid shape; only the other
            ' four arguments come from the dialogs.
            If bUpdated Then oSDO.GeneraBD(cSdo_Tomas_Lin.optShape.Tomas_lin_Centroid_Shape, bBorrar, bOk, bNoEjecutados, b3D)
        End If
    End Sub
End Class

<ComClass(cmdGridPublica.ClassId, cmdGridPublica.InterfaceId, cmdGridPublica.EventsId), _
 ProgId("VELROLIX.cmdGridPublica")> _
Partial Public NotInheritable Class cmdGridPublica
    Inherits BaseCommand
    Private m_docEvents As IDocumentEvents_Event

#Region "COM GUIDs"
    Public Const ClassId As String = "6220d24a-7377-4814-8f79-19806788fcbc"
    Public Const InterfaceId As String = "a8035858-dff8-4791-a839-38a9a073f9e2"
    Public Const EventsId As String = "b1010274-cabf-4478-935b-63bb66c8a703"
#End Region

    Private m_application As IApplication

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ArcGISCategoryRegistration(registerType)
    End Sub
    <ComUnregisterFunction(), ComVisible(False)> _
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
#End Region

    ''' <summary>
    ''' Caption and message are fixed here; only the caption can be replaced by the regional
    ''' dictionary entry.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_category = ""
        m_caption = "Asistente de publicacion al SDO"
        m_message = "Asistente que permite gestionar las entidades del SDO.FDB a subir al SDO en la nube, por ramal pk y tipo de entidad."
        m_toolTip = ""
        m_name = ""
        Try
            Dim bmpFileName As String = Me.GetType().Name + ".bmp"
            m_bitmap = New Bitmap(Me.GetType(), bmpFileName)
        Catch ex As System.Exception
            Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
        Dim sClave As String = UCase("VELROLIX.cmdGridPublica")
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sClave)) Then
            m_caption = g_oRegional.dControlTextDic.Item(UCase(sClave))
        End If
    End Sub
    ''' <summary>
    ''' Stores g_App just like cmdCreaBD, so g_App is set here even when cmdCreaBD is not loaded.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook IsNot Nothing Then
            m_application = CType(hook, IApplication)
            g_App = m_application

            If (TypeOf hook Is IMxApplication) Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
        SetUpDocumentEvent(CType(g_oGlobalsArcGis.oMxDoc, IDocument))
    End Sub
    Public Sub OnNewDocument()
    End Sub
    ''' <summary>
    ''' Shows one shared publishing form for the selected network and hands it ArcMap as its owner.
    ''' </summary>
    Public Overrides Sub OnClick()
        Dim sRed As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)
        ' The form is created once and then reused. m_red is read when the form loads, so a form
        ' open on another network is closed and a new one made for the network now selected.
        If Not theSDOPublicarForm Is Nothing AndAlso theSDOPublicarForm.m_red <> sRed Then
            ' Closing the old form first means only one form exists at a time, bound to the
            ' network now selected.
            theSDOPublicarForm.Close()
            theSDOPublicarForm = Nothing
        End If
        If theSDOPublicarForm Is Nothing Then
            theSDOPublicarForm = New frmSDOPublicar()
            ' GWL_HWNDPARENT sets ArcMap as the owner window, so the form stays above ArcMap and
            ' is minimised with it; this runs only when a new form is created.
            SetWindowLong(theSDOPublicarForm.Handle.ToInt32(), GWL_HWNDPARENT, m_application.hWnd)
            theSDOPublicarForm.m_red = sRed
        End If
        ' g_App and m_application refer to the same application after this class's OnCreate, so
        ' the owner given to Show matches the one set above.
        theSDOPublicarForm.Show(New ModGenerals.Win32HWNDWrapper(New IntPtr(g_App.hWnd)))
    End Sub
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            Else
                Return MyBase.Enabled
            End If
        End Get
    End Property
End Class

''' <summary>
''' Uploads the local SDO.gdb elements marked [publicar]='SI' to the web as-built SDO, after the
''' same existence check and flag refresh as cmdCheckSDOAsBuild.
''' </summary>
<ComClass(cmdPublicaSDOAsBuilt.ClassId, cmdPublicaSDOAsBuilt.InterfaceId, cmdPublicaSDOAsBuilt.EventsId), _
 ProgId("VELROLIX.cmdPublicaSDOAsBuilt")> _
Public NotInheritable Class cmdPublicaSDOAsBuilt
    Inherits BaseCommand
    Private m_docEvents As IDocumentEvents_Event

#Region "COM GUIDs"
    Public Const ClassId As String = "cbb37db0-0848-4b83-80fd-11c6e0dba6bd"
    Public Const InterfaceId As String = "00a6f3a5-692b-4246-97db-50a82f736678"
    Public Const EventsId As String = "42d5f086-8d8a-4185-963d-eb0ad9039ccb"
#End Region

    Private m_application As IApplication

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ArcGISCategoryRegistration(registerType)
    End Sub
    <ComUnregisterFunction(), ComVisible(False)> _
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
#End Region

    Public Sub New()
        MyBase.New()
        m_category = ""
        m_caption = "Publica SDO"
        m_message = "Sube y al SDO_AsBuilt las Estaciones (Ventosas, desagues y Genericas), Hidrantes y Tomas de la la base de datos SDO.FGD local con el atributo [publicar]=SI" + vbCrLf +
        "Se abrirá una carpeta donde deberá ejecutar el archivo 'PublicarSDO.bat'." + vbCrLf +
        "Deberá tener ArcGisPro instalado y las respectivas credenciales de Portal."
        m_toolTip = ""
        m_name = ""
        Try
            Dim bmpFileName As String = Me.GetType().Name + ".bmp"
            m_bitmap = New Bitmap(Me.GetType(), bmpFileName)
        Catch ex As System.Exception
            Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
        Dim sClave As String = UCase("VELROLIX.cmdPublicaSDOAsBuilt")
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sClave)) Then
            m_caption = g_oRegional.dControlTextDic.Item(UCase(sClave))
        End If
    End Sub
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            Else
                Return MyBase.Enabled
            End If
        End Get
    End Property
    Public Sub OnNewDocument()
    End Sub
    ''' <summary>
    ''' Unlike cmdCreaBD and cmdGridPublica, this OnCreate sets neither g_App nor the document
    ''' events.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook IsNot Nothing Then
            m_application = CType(hook, IApplication)

            If (TypeOf hook Is IMxApplication) Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Order matters: the existence check comes first, the publish flags are refreshed next, and
    ''' the upload runs only after the user accepts.
    ''' </summary>
    Public Overrides Sub OnClick()
        ' Comprobar si existe SDO folder y SDO.gdb y feature datasets
        Dim sRecinto As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)

        Dim oSDO As New cSDO(g_oGlobals, sRecinto)
        If oSDO.SDOExists = False Then
            MessageBox.Show("No se ha creado la BD local del SDO. Deberá generar SDO.gdb en local.", "SIGOPRAM", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Refreshing the publish flags before the prompt means the upload works from current
        ' flags, and the refresh stays in place even if the user cancels.
        oSDO.Actualiza_AsBuit_Publicar_from_Estaciones3()

        Dim msg As String = "Atención! Se subirán los elementos Hidrantes, Tomas, Desagues, Ventosas, Seccionamientos y Genericas desde la base de datos local " + oSDO.sPathSDOGeoFolder + "\SDO.gdb con [publicar]='SI'." + vbCrLf +
            "Para tal, deberá ejecutar el archivo 'PublicarSDO.bat' en la carpeta que se abrirá." + vbCrLf +
            "Desea continuar?"

        Dim dResult As DialogResult = MessageBox.Show(msg, "SIGOPRAM", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
        ' Only OK starts the upload; "AB" is passed unchanged to PublicarSDO.
        If dResult = DialogResult.OK Then oSDO.PublicarSDO("AB")
    End Sub
End Class
