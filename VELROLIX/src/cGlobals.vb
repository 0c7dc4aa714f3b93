Option Compare Text

Imports System.IO

''' <summary>
''' Paths, connection string and session data of the open project. One object (g_oGlobals) is
''' made by the extension at start; cGlobalsArcMap, cProjecte and the licence keep a reference.
''' </summary>
Public Class cGlobals

    ' ---- Versión (de My.Settings) ----
    Public sVersion As String
    Public sSubVersion As String

    ' ---- Carpetas ----
    ''' <summary>Data folder of the add-in: DefSimul (project template), Regional, Lyrs, SDO, py.</summary>
    Public sDatosPath As String
    ''' <summary>Layer files (.lyr) shipped with the add-in.</summary>
    Public sLyrsPath As String
    ''' <summary>Folder that holds the projects (simulations).</summary>
    Public sSimulPath As String
    ''' <summary>Folder name of the open project under sSimulPath.</summary>
    Public sSimulName As String
    ''' <summary>The project's geodatabase: sSimulPath\sSimulName\geo.mdb.</summary>
    Public sGeoPath As String
    ''' <summary>Connection string of the project's tables (the same Geo.mdb).</summary>
    Public sConnString As String
    ''' <summary>The project's digital construction follow-up geodatabase (SDO.gdb).</summary>
    Public sSDOPath As String
    ''' <summary>The project's terrain model (raster file).</summary>
    Public sMDTPath As String
    ''' <summary>EPANET program that opens the exported .inp files.</summary>
    Public sEpanetPath As String
    ''' <summary>EPANET input file written by the last export.</summary>
    Public sENNetFile As String
    ''' <summary>Folder of the pumping stations' .inp files.</summary>
    Public sinpEBFileFolder As String

    ' ---- Licencia y equipo (los lee cLicense) ----
    Public sLicUser As String = ""
    Public sSerial As String = ""
    Public sPW As String = ""
    Public sPCName As String = ""
    Public sDomain As String = ""

    ' ---- Sesión ----
    Public oRegional As cRegional
    ''' <summary>Last branch id handed out when a flag node is set.</summary>
    Public dUltimoRamal As Integer
    ''' <summary>Progress window of long runs (simulations); Nothing when none is shown.</summary>
    Public theProgressForm As Object

    ''' <summary>
    ''' Reads the settings. sSimulPath and sSimulName name the project; an empty sDatosPath means
    ''' the Datos folder beside the add-in.
    ''' </summary>
    Public Sub New(ByVal sDatos As String, ByVal sSimulFolder As String, ByVal sSimul As String, ByVal sEpanet As String)
        sVersion = My.Settings.sVersion
        sSubVersion = My.Settings.sSubVersio
        If sDatos = "" Then
            ' CodeBase is the add-in's own folder, also when the host loads a shadow copy of it.
            sDatos = Path.Combine(Path.GetDirectoryName(New Uri(GetType(cGlobals).Assembly.CodeBase).LocalPath), "Datos")
        End If
        sDatosPath = sDatos
        sLyrsPath = Path.Combine(sDatosPath, "Lyrs")
        sEpanetPath = sEpanet
        SetProject(sSimulFolder, sSimul)
    End Sub

    ''' <summary>
    ''' Points every project path at sSimulFolder\sSimul. With no project (empty name) the
    ''' project paths and sConnString stay Nothing, which the commands read as "no project".
    ''' </summary>
    Public Sub SetProject(ByVal sSimulFolder As String, ByVal sSimul As String)
        sSimulPath = sSimulFolder
        sSimulName = sSimul
        If sSimulFolder = "" Or sSimul = "" Then
            sGeoPath = Nothing
            sConnString = Nothing
            sSDOPath = Nothing
            sMDTPath = Nothing
            sinpEBFileFolder = Nothing
            Exit Sub
        End If
        Dim sProj As String = Path.Combine(sSimulFolder, sSimul)
        sGeoPath = Path.Combine(sProj, "geo.mdb")
        sConnString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sGeoPath
        sSDOPath = Path.Combine(sProj, "SDO.gdb")
        sMDTPath = Path.Combine(sProj, "MDT.asc")
        sinpEBFileFolder = Path.Combine(sProj, "EB")
        sENNetFile = Path.Combine(Path.Combine(sProj, "EPANET"), "ENet.inp")
    End Sub

End Class
