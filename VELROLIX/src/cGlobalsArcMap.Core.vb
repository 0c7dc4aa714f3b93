Option Compare Text

Imports System.IO
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Host objects (application, document, status bar) and the open project's workspace and
''' feature classes (g_oGlobalsArcGis). The extension makes it at start; GetProjectFClasses
''' (re)opens the project's classes before each command works on them.
''' </summary>
Partial Public Class cGlobalsArcMap

    ' ---- Aplicación ----
    Public oGlobals As cGlobals
    Public oMxApp As IMxApplication
    Public oMxDoc As IMxDocument
    Public oStatusBar As IStatusBar
    ''' <summary>Host window, owner of the add-in's dialogs.</summary>
    Public ArcMapOwner As System.Windows.Forms.IWin32Window

    ' ---- Geodatabase del proyecto ----
    Public oWorkspace As IWorkspace
    Public oTransaction As ITransactions
    ''' <summary>"LOCAL" for a personal or file geodatabase, "SDE" for a server one.</summary>
    Public sWorkSpaceType As String = "LOCAL"

    Public oArcFClass As IFeatureClass
    Public oNodFClass As IFeatureClass
    Public oParFClass As IFeatureClass
    Public opZFClass As IFeatureClass
    Public oHidFClass As IFeatureClass
    Public oTomFclass As IFeatureClass
    Public oIncFClass As IFeatureClass
    Public oEjesMFClass As IFeatureClass
    Public oPerfilLin As IFeatureClass
    Public oPerfilPT As IFeatureClass
    Public oPerfilTrans As IFeatureClass
    Public oEstacionesFClass As IFeatureClass
    Public oRecintosFClass As IFeatureClass
    Public oVentosasFClass As IFeatureClass
    Public oDesaguesFClass As IFeatureClass
    Public oMacizosVFClass As IFeatureClass
    Public oSecFClass As IFeatureClass
    Public oIRUFClass As IFeatureClass

    ' ---- Modelo digital del terreno ----
    Public oMDT As IRaster2
    Public oSRVector As ISpatialReference
    Public oSRRaster As ISpatialReference

    Public Sub New(ByVal oApp As IApplication, ByVal oGlobalsProj As cGlobals)
        oGlobals = oGlobalsProj
        oMxApp = oApp
        oMxDoc = oApp.Document
        oStatusBar = oApp.StatusBar
        ArcMapOwner = System.Windows.Forms.Control.FromHandle(New IntPtr(oApp.hWnd))
    End Sub

    ''' <summary>
    ''' Opens the project's geodatabase (oGlobals.sGeoPath) and its feature classes, and the
    ''' terrain model when the project has one. With bControlLic the licence object must
    ''' have passed its check or be in demo mode. False when there is no project or its
    ''' Arcos/Nodos classes cannot be opened.
    ''' </summary>
    Public Function GetProjectFClasses(ByVal bControlLic As Boolean) As Boolean
        If bControlLic Then
            If g_oLicense Is Nothing Then Return False
            If Not g_oLicense.bLicenciaValida And Not g_oLicense.bDemoMode Then Return False
        End If
        If oGlobals.sGeoPath Is Nothing Then
            StatusMessage("No hay proyecto abierto.")
            Return False
        End If

        Try
            If oWorkspace Is Nothing OrElse oWorkspace.PathName <> oGlobals.sGeoPath Then
                oWorkspace = OpenGeoWorkspace(oGlobals.sGeoPath)
                oTransaction = oWorkspace
                sWorkSpaceType = IIf(oWorkspace.Type = esriWorkspaceType.esriRemoteDatabaseWorkspace, "SDE", "LOCAL")
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "GetProjectFClasses")
            StatusMessage("No se puede abrir " & oGlobals.sGeoPath)
            oWorkspace = Nothing
            Return False
        End Try

        oArcFClass = OpenProjectFClass("Arcos")
        oNodFClass = OpenProjectFClass("Nodos")
        oParFClass = OpenProjectFClass("Parcelas")
        opZFClass = OpenProjectFClass("Puntos_Z")
        oHidFClass = OpenProjectFClass("Hidrantes")
        oTomFclass = OpenProjectFClass("Tomas_lin")
        oIncFClass = OpenProjectFClass("Incultivables")
        oEjesMFClass = OpenProjectFClass("Ejes_ZM")
        oPerfilLin = OpenProjectFClass("Perfiles_Lin")
        oPerfilPT = OpenProjectFClass("Perfiles_Pt")
        oPerfilTrans = OpenProjectFClass("PerfilesTrans")
        oEstacionesFClass = OpenProjectFClass("Estaciones")
        oRecintosFClass = OpenProjectFClass("Recintos")
        oVentosasFClass = OpenProjectFClass("Ventosas")
        oDesaguesFClass = OpenProjectFClass("Desagues")
        oMacizosVFClass = OpenProjectFClass("MacizosV")
        oSecFClass = OpenProjectFClass("Seccionamientos")
        oIRUFClass = OpenProjectFClass("IRU")
        If oArcFClass Is Nothing Or oNodFClass Is Nothing Then Return False

        OpenMDT()

        ' Copias para el código antiguo.
        g_workspace = oWorkspace
        g_ArcFClass = oArcFClass
        g_NodFClass = oNodFClass
        g_ParFClass = oParFClass
        g_strWSType = sWorkSpaceType
        Return True
    End Function

    ''' <summary>Shows sMsg in the host's status bar, when there is one.</summary>
    Private Sub StatusMessage(ByVal sMsg As String)
        If Not oStatusBar Is Nothing Then oStatusBar.Message(0) = sMsg
    End Sub

    ''' <summary>Opens a personal (.mdb) or file (.gdb) geodatabase.</summary>
    Public Shared Function OpenGeoWorkspace(ByVal sPath As String) As IWorkspace
        Dim oWSF As IWorkspaceFactory
        If sPath.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) Then
            oWSF = New FileGDBWorkspaceFactoryClass
        Else
            oWSF = New AccessWorkspaceFactoryClass
        End If
        Return oWSF.OpenFromFile(sPath, 0)
    End Function

    ''' <summary>A feature class of the project's workspace, or Nothing when it has none of that name.</summary>
    Private Function OpenProjectFClass(ByVal sName As String) As IFeatureClass
        Try
            Return CType(oWorkspace, IFeatureWorkspace).OpenFeatureClass(sName)
        Catch ex As Exception
            Trace.WriteLine(sName & ": " & ex.Message, "GetProjectFClasses")
            Return Nothing
        End Try
    End Function

    ''' <summary>Opens oGlobals.sMDTPath as oMDT when the file exists; otherwise oMDT stays Nothing.</summary>
    Private Sub OpenMDT()
        If oGlobals.sMDTPath Is Nothing OrElse Not File.Exists(oGlobals.sMDTPath) Then Exit Sub
        If Not oMDT Is Nothing AndAlso oMDT.RasterDataset.CompleteName = oGlobals.sMDTPath Then Exit Sub
        Try
            Dim oRWSF As IWorkspaceFactory = New RasterWorkspaceFactoryClass
            Dim oRWS As IRasterWorkspace = oRWSF.OpenFromFile(IO.Path.GetDirectoryName(oGlobals.sMDTPath), 0)
            Dim oRDS As IRasterDataset = oRWS.OpenRasterDataset(IO.Path.GetFileName(oGlobals.sMDTPath))
            oMDT = oRDS.CreateDefaultRaster
        Catch ex As Exception
            Trace.WriteLine(oGlobals.sMDTPath & ": " & ex.Message, "OpenMDT")
            oMDT = Nothing
        End Try
    End Sub

End Class
