' An ArcMap command that creates points in the Estaciones layer for the project selected in
' theRedesListCtrl.cbxSimuls. Equipment can then be given the TAG_OBRA values through
' UpdateEquiposTAG. OnClick runs a chain of dialogs that choose the grouping mode (distance
' clusters or shared TAG_OBRA), whether existing stations are deleted, and in distance mode the
' search distance and whether the tag is copied. The work itself is done by the shared
' g_oGlobalsArcGis object. Enabled reads g_oGlobals.sConnString, so the command stays unavailable
' while no connection string is set.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry

<ComClass(cmdEstacionesCrear.ClassId, cmdEstacionesCrear.InterfaceId, cmdEstacionesCrear.EventsId), _
ProgId("VELROLIX.cmdEstacionesCrear")> _
Public NotInheritable Class cmdEstacionesCrear
    Inherits BaseCommand
    Public Const ClassId As String = "5f1cd3d3-e754-41e2-9783-a16389156e86"
    Public Const InterfaceId As String = "45947964-d838-4a14-9935-fa47fc850b66"
    Public Const EventsId As String = "991e52ff-ce62-4584-820d-290e44e22072"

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


    ''' <summary>
    ''' The message holds two option descriptions joined by vbCrLf. The icon is the embedded
    ''' resource named after the class, cmdEstacionesCrear.bmp; if loading fails the error is only
    ''' traced and the command has no bitmap.
    ''' </summary>
    Public Sub New()
        MyBase.m_category = "" 'localizable text 
        MyBase.m_caption = "Crear Estaciones"  'localizable text 
        MyBase.m_message = "Opción 1: Identifica grupos de 'Ventosas', 'Desagües' y 'Seccionamientos' con menos de 20 m de distáncia entre ellos. Para cada conjunto crea un punto en la capa 'Estaciones'" & vbCrLf & _
        "Opción 2: Crea estacion por cada conjunto de elementos 'Ventosas', 'Desagües' y 'Seccionamientos' con TAG_OBRA comun.    "  'localizable text 
        MyBase.m_toolTip = ""  'localizable text 
        MyBase.m_name = "" 'unique id, non-localizable (e.g. "MyCategory_MyCommand")
        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    ''' <summary>
    ''' Same hook handling as the other commands: Nothing returns early, and only an IMxApplication
    ''' hook enables the command.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then
            Exit Sub
        End If

        m_application = CType(hook, IApplication)

        'Disable if it is not ArcMap
        If TypeOf hook Is IMxApplication Then
            MyBase.m_enabled = True
        Else
            MyBase.m_enabled = False
        End If

    End Sub

    Public Overrides Sub OnClick()
        Dim oListaLits As New List(Of cEstaciones) 'para el proyecto actual
        ' When no project text comes back, the click ends before any dialog is shown.
        Dim sProjecte As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)
        If sProjecte Is Nothing Then Return
        ' Yes selects clustering by distance and No selects grouping by TAG_OBRA; this dialog
        ' offers no cancel.
        Dim result As MsgBoxResult = MsgBox("Se creará un punto en la capa [Estaciones] por cada conjunto de Ventosas, Desagues Seccionementos o Elementos Generico que comparta TAG_OBRA. Desea crear las Estaciones por distáncia entre equipos (SÍ) o por el atributo [TAG_OBRA] (NO)", MsgBoxStyle.YesNo, "SIGOPRAM")
        ' Asked in both modes; the answer is only passed on as deleteAllElements to
        ' CrearCapaEstaciones.
        Dim Kresult As MsgBoxResult = MsgBox("Desea borrar los elementos actuales de la capa Estacione?", MsgBoxStyle.YesNo, "SIGOPRAM")
        Dim deleteAllElements As Boolean = False
        If Kresult = vbYes Then deleteAllElements = True
        If result = vbYes Then
            ' The box opens with 20. If the user cancels, the empty string fails IsNumeric and the
            ' click ends with "Valor invalido". Typing 35 gives distancia = 35.
            Dim Sdistancia As String = InputBox("Introduzca la distáncia de busqueda de clusters.", "SIGOPRAM", 20)
            Dim distancia As Double
            If IsNumeric(Sdistancia) Then
                distancia = CDbl(Sdistancia)
            Else
                MsgBox("Valor invalido", vbExclamation, "SIGOPRAM")
                Return
            End If
            ' The same result variable is reused. Cancel returns before any station is created,
            ' while Yes or No decides only whether UpdateEquiposTAG runs after creation.
            result = MsgBox("Se ha generado un nuevo TAG_OBRA en las estaciones. Quiere trasladarlo a los equipos respectivos de las capas Ventosas, Desagues, Seccionamentos y Elementos_Genericos. ATENCIÓN! este traslado se hará cuando se actualicen ramales.", MsgBoxStyle.YesNoCancel, "SIGOPRAM")
            If result = vbCancel Then Return
            Dim Tagvalue As Boolean
            If result = vbYes Then Tagvalue = True
            If result = vbNo Then Tagvalue = False
            g_oGlobalsArcGis.CrearCapaEstaciones(sProjecte, cGlobalsArcMap.tipoAgregaEstacion.Distancia, distancia, deleteAllElements)
            ' A No answer stops here, after the stations exist but before the tag update.
            If Not Tagvalue Then Return
        Else
            ' TAG mode always deletes or keeps per the earlier answer and passes the fixed value
            ' 0.1 as the distance argument; the tag update below always follows.
            g_oGlobalsArcGis.CrearCapaEstaciones(sProjecte, cGlobalsArcMap.tipoAgregaEstacion.TAG, 0.1, deleteAllElements)
        End If
        ' Runs after either mode, unless No was answered in distance mode, with TAG_OBRA as the field name.
        g_oGlobalsArcGis.UpdateEquiposTAG(sProjecte, "TAG_OBRA")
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

End Class
