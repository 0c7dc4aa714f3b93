' An ArcMap command that takes the network selected in the simulations combo and, once the user
' confirms, loads it into a new global project and runs DimensionaXS5RI from that network's "RES"
' node. Which branch loads the project depends on the network's project type. Two of the branches
' run only if CheckTurnosNetwork approves the network. The command is enabled only in ArcMap and
' only after a connection string exists. COM registration files the class under the ArcMap command
' category.
Option Compare Text

Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataSourcesGDB

''' <summary>
''' Command that works in ArcMap/Map/PageLayout
''' </summary>
<ComClass(cmdVRP_Search.ClassId, cmdVRP_Search.InterfaceId, cmdVRP_Search.EventsId)> _
<ProgId("VELROLIX.cmdVRP_Search")> _
Public NotInheritable Class cmdVRP_Search
    Inherits BaseCommand

    ''' <summary>
    ''' ComClass exposes the class to COM under these GUIDs, and RegisterFunction writes the class
    ''' GUID key, so changing ClassId turns the command into a different COM class for ArcMap.
    ''' </summary>
    Public Const ClassId As String = "19193871-da55-4050-a6e2-e71ebd9fab4b"
    Public Const InterfaceId As String = "55ff649d-4861-4f29-ad10-deddb6821226"
    Public Const EventsId As String = "a33de865-7a44-4119-8faa-2ab0f26ea0e4"

    ''' <summary>
    ''' Stores the hook given to OnCreate, while OnClick works through the global g_App.
    ''' </summary>
    Private m_application As IApplication
    Public Sub New()
        'set command category, caption, message and toolip
        Me.m_category = "" 'localizable text
        Me.m_caption = "Estudiar Ubicación VRPs"
        Me.m_message = "Estudia posible ubicación de valvula reductoras de presión para evitar presiones superiores a Nodos.PMAX "  'localizable text
        Me.m_toolTip = "Estudiar Ubicación VRPs" 'localizable text
        Me.m_name = ""   'unique id, non-localizable (e.g. "MyCategory_MyCommand")

        ' The key is matched in uppercase, so dictionary entries must use the uppercase key;
        ' without a match the Spanish caption above stays.
        Dim sKey As String = UCase("VELROLIX.cmdVRP_Search")
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sKey)) Then Me.m_caption = g_oRegional.dControlTextDic(UCase(sKey))

        Try
            'get the bitmap
            Dim sPath As String = Me.GetType().Name & ".bmp"
            ' Loads the embedded resource named after the class, "cmdVRP_Search.bmp", next to the
            ' type; a failure is only traced, so the command still builds without an icon.
            Me.m_bitmap = New System.Drawing.Bitmap(Me.GetType, sPath)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' No connection string keeps the command disabled whatever OnCreate set; otherwise the
            ' base result reflects m_enabled.
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            Else
                Return MyBase.Enabled
            End If
        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' A null hook leaves m_enabled at the base default.
        If hook IsNot Nothing Then
            m_application = CType(hook, IApplication)

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        g_MxApp = CType(g_App, IMxApplication)
        ' The status bar is taken from the global application on each click.
        g_oGlobalsArcGis.oStatusBar = g_MxApp.statusBar
        Try
            Dim sRed As String

            'comprobar si hay proyecto abierto
            Dim bOK As Boolean = g_oGlobalsArcGis.GetProjectFClasses(False)

            ' Nothing when no network is selected, and then the click does nothing.
            sRed = ModF.getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)
            If Not sRed Is Nothing Then
                ' In demo mode CheckMododemo can reject the network, which ends the click before
                ' the confirmation dialog.
                If g_oLicense.bDemoMode Then If Not CheckMododemo(sRed) Then Exit Sub


                Dim iRes As MsgBoxResult = MsgBox("Buscar ubicación para VRPs en la red '" & sRed & "'?", MsgBoxStyle.YesNo, "SIGOPRAM")
                If iRes = MsgBoxResult.Yes Then
                    ' Any type other than the three handled builds no project but still reaches
                    ' DeactivateTool.
                    Dim tTipoProj As TipoProj = GetTipoProj(sRed, False)
                    If tTipoProj = TipoProj.Reg_Demanda Then
                        ' Demand type: builds with argument 1 and dimensions directly, without the
                        ' shift check.
                        g_oProjecte = New cProjecte(g_oGlobals.sConnString, sRed, g_oGlobals, 1, False, False, True, True, False, Nothing, False, False)
                        ' Under Option Compare Text the "RES" match ignores case; Find returns
                        ' Nothing when the network has no such node.
                        Dim oNode As cNodos = g_oProjecte.lNodes.Find(Function(w As cNodos) w.TIPUS = "RES" And w.RED = sRed)
                        DimensionaXS5RI(oNode, g_oProjecte, True)
                    ElseIf tTipoProj = TipoProj.Reg_Interior Then
                        ' Interior type builds with argument 2, then sets SysArcoFijo = "SI" on
                        ' every "L" arc before the check and dimensioning.
                        g_oProjecte = New cProjecte(g_oGlobals.sConnString, sRed, g_oGlobals, 2, False, False, True, True, False, Nothing, False, False)
                        g_oProjecte.lArcos.FindAll(Function(w As cArcos) w.TIPUS = "L").ForEach(Sub(x) x.SysArcoFijo = "SI")

                        Dim oNode As cNodos = g_oProjecte.lNodes.Find(Function(w As cNodos) w.TIPUS = "RES" And w.RED = sRed)

                        If Mod_Dimensionamiento.CheckTurnosNetwork(g_oProjecte, sRed, True, -1) Then
                            DimensionaXS5RI(oNode, g_oProjecte, True)
                        End If
                    ElseIf tTipoProj = TipoProj.Reg_Turnos Then
                        ' Shift type is the interior path with argument 1 and without the arc
                        ' marking.
                        g_oProjecte = New cProjecte(g_oGlobals.sConnString, sRed, g_oGlobals, 1, False, False, True, True, False, Nothing, False, False)
                        Dim oNode As cNodos = g_oProjecte.lNodes.Find(Function(w As cNodos) w.TIPUS = "RES" And w.RED = sRed)
                        If Mod_Dimensionamiento.CheckTurnosNetwork(g_oProjecte, sRed, True, -1) Then
                            DimensionaXS5RI(oNode, g_oProjecte, True)
                        End If
                    End If

                    ' Runs after every confirmed run, including an unmatched type; answering No or
                    ' leaving early skips it.
                    DeactivateTool(g_App, False)
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace)
        End Try
    End Sub

    <ComRegisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

#Region "ArcGIS Component Category Registrar generated code"

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces are literal, giving for example
        ' HKEY_CLASSES_ROOT\CLSID\{19193871-da55-4050-a6e2-e71ebd9fab4b}.
        Dim sKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(sKey)

    End Sub
    ''' <summary>
    ''' Mirrors registration with the same key, so the command leaves the MxCommands category.
    ''' </summary>
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim sKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(sKey)

    End Sub

#End Region
End Class
