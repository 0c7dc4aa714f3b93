' Adds an ArcMap command that exports the network's KML layer group to a KMZ file in the
' simulation folder and then opens that file. The COM register functions list the class in both
' the Controls and Mx command categories. Enabled stays False until the global connection string
' is set. OnCreate turns the command off when the hook has no active map view. OnClick either
' reuses an existing KML layer or loads KML.lyr and filters it to the chosen simulation, then
' saves a layer file, exports it to KMZ and launches the result.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor

''' <summary>
''' The three GUID constants below identify this COM class and its interfaces, and the ProgId is the
''' name under which it is registered.
''' </summary>
<ComClass(cmdExportKMZ.ClassId, cmdExportKMZ.InterfaceId, cmdExportKMZ.EventsId), _
 ProgId("VELROLIX.cmdExportKMZ")> _
Public NotInheritable Class cmdExportKMZ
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
        ' For a type GUID g this gives HKEY_CLASSES_ROOT\CLSID\{g}; the doubled braces in the
        ' format string produce literal braces.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' Registering in both categories makes the command available in ArcMap and in
        ' controls-based hosts; unregistration removes it from the same two.
        ControlsCommands.Register(regKey)
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ControlsCommands.Unregister(regKey)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

#Region "COM GUIDs"
    ''' <summary>
    ''' Changing these values makes this a different COM class, and existing registrations and
    ''' customizations would no longer find it.
    ''' </summary>
    Public Const ClassId As String = "24fe33e8-fafd-4253-b07c-7a4e266c50dd"
    Public Const InterfaceId As String = "60337362-772a-4f26-85cd-a3ca347f7958"
    Public Const EventsId As String = "13c5e1e3-76a8-4b74-bfcc-adfbdbd8bdb7"
#End Region

    ''' <summary>
    ''' Set to Nothing in OnCreate when the hook is not a map-view host, and that disables the
    ''' command.
    ''' </summary>
    Private m_hookHelper As IHookHelper = Nothing
    Private m_application As IApplication

    Public Sub New()
        MyBase.m_category = ""  'localizable text
        MyBase.m_caption = "Exportar Google Earth"  'localizable text
        MyBase.m_message = "Exportar Google Earth"   'localizable text 
        MyBase.m_toolTip = "Exportar Google Earth"   'localizable text 
        MyBase.m_name = ""   'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

        Try
            ' The icon is an embedded resource named after the class, here cmdExportKMZ.bmp. If it
            ' is missing, the error is only traced and the command is still created without an
            ' icon.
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
        If m_hookHelper Is Nothing Then
            m_hookHelper = New HookHelperClass
        End If

        If Not hook Is Nothing Then
            Try
                ' The implicit cast throws if the hook is not an IApplication, and the Catch then
                ' disables the command. The application is shared with other code through g_App.
                m_application = hook
                g_App = m_application

                'Disable if it is not ArcMap
                m_hookHelper.Hook = hook
                If m_hookHelper.ActiveView Is Nothing Then
                    m_hookHelper = Nothing
                End If
            Catch
                m_hookHelper = Nothing
            End Try

            ' When the hook is Nothing, this block is skipped and m_enabled keeps its previous
            ' value.
            If m_hookHelper Is Nothing Then
                m_enabled = False
            Else
                m_enabled = True
            End If
        End If

    End Sub

    Public Overrides Sub OnClick()
        Try
            Dim sKMLLyrFile As String
            Dim sKMZFile As String
            If g_oGlobalsArcGis.ExistsLayer("KML") = True Then
                Dim response As MsgBoxResult = MsgBox("Desea guardar la simbologia para futura exportaciones a KML?", vbYesNo, "SIGOPRAM Exportar Google Earth")
                If response = MsgBoxResult.Yes Then
                    ' Yes writes to KML.lyr, the file the other branch loads, so later exports
                    ' that start without the layer reuse this symbology. No writes to KML_User.lyr
                    ' and leaves KML.lyr unchanged.
                    sKMLLyrFile = g_oGlobals.sLyrsPath & "\" & "KML.lyr"
                Else
                    sKMLLyrFile = g_oGlobals.sLyrsPath & "\" & "KML_User.lyr"
                End If
            Else
                Dim iPos As Integer = 0
                Dim sGroupLayerName = "KML"
                Dim sLyrFilePath As String = g_oGlobals.sLyrsPath
                Dim sLayerName = "KML.lyr"
                sKMLLyrFile = g_oGlobals.sLyrsPath & "\" & "KML.lyr"
                ' Loads KML.lyr from the layer folder at position 0 under a group named KML.
                AddLayer(sLyrFilePath, sLayerName, iPos, sGroupLayerName, True, True, True, False)
                Dim sSimulName As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, False)
                ' If no simulation is selected, the command ends here without exporting, and the
                ' layer it just added stays in the map.
                If sSimulName Is Nothing Then Exit Sub
                g_oGlobalsArcGis.FiltraRed2("RED", sSimulName, False)
            End If
            'Save the layer and export to KMZ
            sKMZFile = g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\" & "SIGOPRAM.kmz"

            ' The layer file is saved first because ExportKMZ reads from it. For a simulation
            ' folder S and name N, the output is S\N\SIGOPRAM.kmz.
            SaveKMLLyrFile(sKMLLyrFile)
            ExportKMZ(sKMLLyrFile, sKMZFile)
            ' Opens the KMZ with its associated program. If nothing is associated, the exception
            ' is shown by the Catch below.
            System.Diagnostics.Process.Start(sKMZFile)
        Catch ex As Exception
            MsgBox(ex.Message + ex.StackTrace)
        End Try

    End Sub


End Class
