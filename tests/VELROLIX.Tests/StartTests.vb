Imports System.IO
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports Mono.Data.Sqlite
Imports Xunit

Public Class StartTests

    ''' <summary>
    ''' A sample project folder Demo with a geo.mdb holding Meta (networks RED1 and RED2), Nodos
    ''' (3 nodes in RED1, 150 in RED2) and Arcos, and a 2 x 2 terrain grid MDT.asc. Returns the geo.mdb path.
    ''' </summary>
    Private Function NewSampleProject() As String
        ' Each call gets its own temp folder under a random GUID segment, so tests share no files
        ' while the project folder is still named Demo, matching the document name and the
        ' expected sSimulName; sSimulPath is then expected to be the folder above Demo.
        Dim sProj = Path.Combine(Path.GetTempPath(), "sigo_" & Guid.NewGuid().ToString("N"), "Demo")
        Directory.CreateDirectory(sProj)
        Dim sGeo = Path.Combine(sProj, "geo.mdb")
        ' The file named geo.mdb is written through SQLite here, and the test later opens that
        ' same file with the Access workspace factory.
        Using c As New SqliteConnection("Data Source=" & sGeo)
            c.Open()
            Using cmd = c.CreateCommand()
                ' Meta lists RED2 before RED1, so the selector's expected order of RED1 then RED2
                ' is not the order in which the rows were inserted.
                cmd.CommandText =
                    "CREATE TABLE Meta (OBJECTID INTEGER PRIMARY KEY, nomRed TEXT(50) COLLATE NOCASE, Tipo_red INTEGER);" &
                    "CREATE TABLE Nodos (OBJECTID INTEGER PRIMARY KEY, SHAPE POINT, IDNode TEXT(20) COLLATE NOCASE, RED TEXT(50) COLLATE NOCASE);" &
                    "CREATE TABLE Arcos (OBJECTID INTEGER PRIMARY KEY, SHAPE POLYLINE, IDArc TEXT(20) COLLATE NOCASE, RED TEXT(50) COLLATE NOCASE);" &
                    "INSERT INTO Meta (nomRed, Tipo_red) VALUES ('RED2', 0), ('RED1', 0);" &
                    "INSERT INTO Arcos (SHAPE, IDArc, RED) VALUES ('MULTILINESTRING ZM ((0 0 0 0, 10 0 0 10))', '1', 'RED1');"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "INSERT INTO Nodos (SHAPE, IDNode, RED) VALUES (@s, @id, @red)"
                ' Nodes 1 to 3 go to RED1 and 4 to 153 go to RED2, giving 3 and 150 nodes. Against
                ' the demo limit of 100, RED1 (3) passes CheckMododemo and RED2 (150) does not.
                For i As Integer = 1 To 153
                    ' The same command is reused on every pass, so its parameters are cleared
                    ' first to keep only one value per name.
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@s", "POINT ZM (" & i & " 0 0 0)")
                    cmd.Parameters.AddWithValue("@id", CStr(i))
                    cmd.Parameters.AddWithValue("@red", If(i <= 3, "RED1", "RED2"))
                    cmd.ExecuteNonQuery()
                Next
            End Using
        End Using
        ' This is a 2 x 2 grid with 10-unit cells whose lower-left corner is 0,0. The test expects
        ' 103, the first value of the second data row, at GetPixelValue(0, 0, 1).
        File.WriteAllText(Path.Combine(sProj, "MDT.asc"),
            "ncols 2" & vbLf & "nrows 2" & vbLf & "xllcorner 0" & vbLf & "yllcorner 0" & vbLf & "cellsize 10" & vbLf &
            "NODATA_value -9999" & vbLf & "101 102" & vbLf & "103 104" & vbLf)
        Return sGeo
    End Function

    <Fact>
    Public Sub Start_on_a_sample_project_fills_the_globals_that_the_commands_read()
        Dim sGeo = NewSampleProject()
        Dim oDoc As New MxDocument("Demo")
        Dim oApp As New MxApplication(oDoc)
        ' The map's only layer is this Nodos layer, and the assertions below expect the project
        ' paths and connection string to be read from it by Startup.
        Dim oWS As IFeatureWorkspace = New AccessWorkspaceFactoryClass().OpenFromFile(sGeo, 0)
        oDoc.FocusMap.AddLayer(New FeatureLayer With {.Name = "Nodos", .FeatureClass = oWS.OpenFeatureClass("Nodos")})

        Dim oExt As New cSigoExtension
        ' Shutdown runs in Finally, so the globals are released even when an assertion fails.
        oExt.Startup(oApp)
        Try
            ' Settings and project paths.
            Assert.Same(oApp, g_App)
            Assert.Equal("3", g_oGlobals.sVersion)
            Assert.Equal("2", g_oGlobals.sSubVersion)
            Assert.Equal("Demo", g_oGlobals.sSimulName)
            Assert.Equal(Path.GetDirectoryName(Path.GetDirectoryName(sGeo)), g_oGlobals.sSimulPath)
            Assert.Equal(sGeo, g_oGlobals.sGeoPath)
            Assert.Contains(sGeo, g_oGlobals.sConnString)
            Assert.Equal(g_oGlobals.sGeoPath, g_GeoPath)

            ' Texts: a shipped key with its argument; a missing key stays missing for the callers.
            Assert.Same(g_oRegional, g_oGlobals.oRegional)
            Assert.Contains("100", g_oRegional.GetRegionalText("spmsg37", "100", "", "", ""))
            Assert.False(g_oRegional.dControlTextDic.ContainsKey("VELROLIX.NO_EXISTE.CAPTION"))

            ' No licence here: demo mode with its network-size limit.
            Assert.False(g_oLicense.bLicenciaValida)
            Assert.True(g_oLicense.bDemoMode)
            Assert.Equal(100L, g_oLicense.nMaxNodes)
            Assert.Contains("MODO DEMO", oApp.StatusBarState.MessageText)

            ' Host objects and project classes.
            Assert.Same(oDoc, g_oGlobalsArcGis.oMxDoc)
            Assert.NotNull(g_oGlobalsArcGis.oStatusBar)
            Assert.True(g_oGlobalsArcGis.GetProjectFClasses(g_oLicense.bFlagControlLic))
            Assert.Equal(1, g_oGlobalsArcGis.oArcFClass.FeatureCount(Nothing))
            Assert.Equal(153, g_oGlobalsArcGis.oNodFClass.FeatureCount(Nothing))
            Assert.NotNull(g_oGlobalsArcGis.oTransaction)
            Assert.Equal("LOCAL", g_oGlobalsArcGis.sWorkSpaceType)
            Assert.Equal(103.0, CDbl(g_oGlobalsArcGis.oMDT.GetPixelValue(0, 0, 1)))

            ' Network selector: the project's networks, the first one selected.
            Assert.Equal(New String() {"RED1", "RED2"}, theRedesListCtrl.cbxSimuls.Items.Cast(Of String)().ToArray())
            Assert.Equal("RED1", theRedesListCtrl.cbxSimuls.Text)

            ' Demo limit where the commands check it.
            Assert.True(CheckMododemo("RED1"))
            Assert.False(CheckMododemo("RED2"))
        Finally
            oExt.Shutdown()
        End Try
        ' Once Shutdown has run, the host objects must be cleared, so no later test sees this
        ' test's map or workspace.
        Assert.Null(g_oGlobalsArcGis)
    End Sub

End Class
