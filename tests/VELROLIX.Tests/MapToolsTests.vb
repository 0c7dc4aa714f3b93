Imports System.Globalization
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Geometry
Imports VELROLIX
Imports Xunit

''' <summary>
''' The map tools of the branches toolbar (J22-J32), activated and clicked on the map panel as the host does, on a
''' sample network R1: N1 (RES, 0 0) -A1- N2 (100 0) -A2- N3 (200 0), and N2 -A3- N4 (HID, 100 100). The main
''' branch 1 (flag N3) holds A1, A2; A3 has no branch yet.
''' </summary>
Partial Public Class MapToolsTests

    Private Const RED As String = "INSERT INTO Meta (nomRed) VALUES ('R1');

ALTER TABLE Nodos ADD COLUMN L INTEGER; ALTER TABLE Nodos ADD COLUMN R INTEGER;
ALTER TABLE Arcos ADD COLUMN L INTEGER; ALTER TABLE Arcos ADD COLUMN R INTEGER;
ALTER TABLE Arcos ADD COLUMN pki DOUBLE; ALTER TABLE Arcos ADD COLUMN pkf DOUBLE;
INSERT INTO Nodos (SHAPE, IDNode, TIPUS, RED, TIPUS_RED, X, Y, Z, PMin, IDRamal, idRamalGen, FlagNode) VALUES
 ('POINT ZM (0 0 100 NaN)', 'N1', 'RES', 'R1', 'R1', 0, 0, 100, 30, 1, -1, 0),
 ('POINT ZM (100 0 99 NaN)', 'N2', 'NUS', 'R1', '', 100, 0, 99, 30, 1, -1, 0),
 ('POINT ZM (200 0 98 NaN)', 'N3', 'NUS', 'R1', '', 200, 0, 98, 30, 1, 1, 1),
 ('POINT ZM (100 100 97 NaN)', 'N4', 'HID', 'R1', '', 100, 100, 97, 30, -1, -1, 0);
INSERT INTO Arcos (SHAPE, IDArc, NINI, NFin, TIPUS, RED, IDRamal, TUB_MATERIAL, DN, pki, pkf) VALUES
 ('LINESTRING Z (0 0 100, 100 0 99)', 'A1', 'N1', 'N2', 'R', 'R1', 1, 'PE200', 200, 0, 100),
 ('LINESTRING Z (100 0 99, 200 0 98)', 'A2', 'N2', 'N3', 'R', 'R1', 1, 'PE200', 200, 100, 200),
 ('LINESTRING Z (100 0 99, 100 100 97)', 'A3', 'N2', 'N4', 'R', 'R1', -1, 'PE110', 110, 0, 100);
INSERT INTO TAB_Ramals (Red, IDRamal, Ramal, pkini) VALUES ('R1', 1, 'Principal', 0);"

    ''' <summary>The sample project, started, with the host window and the map window showing the network.</summary>
    Private Function Muestra(Optional sql As String = "") As TestHost
        Dim h As New TestHost(RED & sql)
        h.App.MainWindow = New Form
        h.App.MainWindow.Show()
        Dim e As IEnvelope = New Envelope
        e.PutCoords(-50, -50, 250, 150)
        h.App.Display.DisplayTransformation.VisibleBounds = e
        Return h
    End Function

    ''' <summary>The tool made current and given OnClick, as the host does when its button is pressed.</summary>
    Private Function Activa(h As TestHost, sProgId As String) As BaseTool
        Dim t As BaseTool = CType(h.Command(sProgId), BaseTool)
        h.App.CurrentTool = t
        t.OnClick()
        Return t
    End Function

    ''' <summary>The mouse moved to map point x y, pressed and released there, in the pixels the host passes.</summary>
    Private Sub Clic(h As TestHost, t As BaseTool, x As Double, y As Double, Optional iShift As Integer = 0)
        Dim p As IPoint = New Point
        p.PutCoords(x, y)
        Dim px, py As Integer
        h.App.Display.DisplayTransformation.FromMapPoint(p, px, py)
        t.OnMouseMove(0, iShift, px, py)
        t.OnMouseDown(1, iShift, px, py)
        t.OnMouseUp(1, iShift, px, py)
    End Sub

    ''' <summary>A number as a box shows it (either decimal separator).</summary>
    Private Shared Function Numero(s As String) As Double
        Return Double.Parse(s.Replace(",", "."), CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub J22_Tool_Ramal_flags_a_node_and_its_arcs_get_the_branch()
        Dim h = Muestra()
        Using d As New Dialogs("2")
            Dim t = Activa(h, "VELROLIX.Tool_Ramal")
            Clic(h, t, 100, 100)
            Clic(h, t, 50, 60)
        End Using
        Assert.Equal(2L, h.Scalar("SELECT idRamalGen FROM Nodos WHERE IDNode='N4'"))
        Assert.Equal(2L, h.Scalar("SELECT IDRamal FROM Arcos WHERE IDArc='A3'"))
        Assert.Equal(1L, h.Scalar("SELECT IDRamal FROM Arcos WHERE IDArc='A2'"))
        Assert.Equal(1L, h.Scalar("SELECT IDRamal FROM Arcos WHERE IDArc='A1'"))
    End Sub

    <Fact>
    Public Sub J23_ToolBuscaPK_gives_the_PK_of_a_clicked_arc_and_locates_a_typed_one()
        Dim h = Muestra()
        Using d As New Dialogs()
            Dim t = Activa(h, "VELROLIX.ToolBuscaPK")
            Try
                Assert.NotNull(theBuscarPKForm)
                Clic(h, t, 150, 2)
                Assert.Equal("Principal", CType(theBuscarPKForm.cbxRamals.SelectedItem, cTab_Ramals).NomRamal)
                Assert.InRange(Numero(theBuscarPKForm.txtPK.Text), 149.5, 150.5)
                theBuscarPKForm.txtPK.Text = "50"
                theBuscarPKForm.cmdBuscar.PerformClick()
                Dim e As IEnvelope = h.App.Display.DisplayTransformation.VisibleBounds
                Assert.Equal(50, (e.XMin + e.XMax) / 2, 3)
                Assert.Equal(0, (e.YMin + e.YMax) / 2, 3)
                Clic(h, t, 50, 50)
                Assert.InRange(Numero(theBuscarPKForm.txtPK.Text), 49.5, 50.5)
            Finally
                theBuscarPKForm?.Close()
            End Try
        End Using
    End Sub

End Class
Partial Public Class MapToolsTests
    Friend Shared Function Dump(h As TestHost) As String
        Dim s As String = ""
        For Each t In {"Arcos", "Nodos"}
            Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & h.GeoPath), cmd = c.CreateCommand()
                c.Open()
                cmd.CommandText = "SELECT * FROM " & t
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        For i = 0 To r.FieldCount - 1
                            If Not IsDBNull(r(i)) Then s &= r.GetName(i) & "=" & CStr(r(i)) & " "
                        Next
                        s &= vbLf
                    End While
                End Using
            End Using
        Next
        Return s
    End Function
End Class
