Imports System.Data.OleDb
Imports Xunit

Public Class SQLBuilderTests

    <Fact>
    Public Sub Numbers_pick_the_dialect_1_SqlServer_2_Access()
        ' An integer argument selects the dialect: 1 gives SQLSERVER and 2 gives ACCESS.
        Assert.Equal(TipoBaseDatos.SQLSERVER, New SQLBuilder(1)._tipoBD)
        Assert.Equal(TipoBaseDatos.ACCESS, New SQLBuilder(2)._tipoBD)
    End Sub

    <Fact>
    Public Sub Access_select_brackets_the_table_and_keeps_fields_and_filter()
        Dim b As New SQLBuilder(TipoBaseDatos.ACCESS)
        b.buildSelectSQL(" OBJECTID, RED ", " TAB_Ramals ", "Red='A'", New ArrayList)
        ' The expected text shows the padding trimmed, the Access table wrapped in brackets and
        ' the filter appended after WHERE unchanged.
        Assert.Equal("SELECT OBJECTID, RED FROM [TAB_Ramals] WHERE Red='A'", b.SQL)
    End Sub

    <Fact>
    Public Sub SqlServer_select_leaves_the_table_bare()
        Dim b As New SQLBuilder(TipoBaseDatos.SQLSERVER)
        b.buildSelectSQL("*", " Tab_Tematicos ", "", New ArrayList)
        ' An empty filter yields no WHERE clause, and SQL Server leaves the trimmed table name
        ' unbracketed.
        Assert.Equal("SELECT * FROM Tab_Tematicos", b.SQL)
    End Sub

    <Fact>
    Public Sub Delete_without_filter_has_no_where()
        Dim b As New SQLBuilder(TipoBaseDatos.ACCESS)
        b.buildDeleteSQL("TAB_VENTOSAS", Nothing, New ArrayList)
        ' A Nothing filter, like an empty one, leaves out WHERE.
        Assert.Equal("DELETE FROM [TAB_VENTOSAS]", b.SQL)
    End Sub

    <Fact>
    Public Sub Access_insert_uses_question_marks_in_field_order()
        Dim b As New SQLBuilder(TipoBaseDatos.ACCESS)
        b.buildInsertSQL("TAB_Ramals", New ArrayList From {"objectid", "Red"}, New ArrayList From {7, "R1"})
        ' For Access each field is bracketed and gets a positional ? marker, so values bind in
        ' list order.
        Assert.Equal("INSERT INTO [TAB_Ramals] ([objectid], [Red]) VALUES (?, ?)", b.SQL)
        Assert.Equal(7, b.Parameters(0).Value)
        Assert.Equal("R1", b.Parameters(1).Value)
    End Sub

    <Fact>
    Public Sub SqlServer_insert_uses_named_markers()
        Dim b As New SQLBuilder(TipoBaseDatos.SQLSERVER)
        b.buildInsertSQL("TAB_Ramals", New ArrayList From {"objectid", "Red"}, New ArrayList From {7, "R1"})
        ' SQL Server keeps field names bare and uses @ plus the field name as each value's marker.
        Assert.Equal("INSERT INTO TAB_Ramals (objectid, Red) VALUES (@objectid, @Red)", b.SQL)
        Assert.Equal("@Red", b.Parameters(1).Name)
    End Sub

    <Fact>
    Public Sub Insert_values_are_typed_from_the_value()
        Dim b As New SQLBuilder(TipoBaseDatos.ACCESS)
        b.buildInsertSQL("T", New ArrayList From {"a", "b", "c"}, New ArrayList From {42L, 1.5, "x"})
        ' The ADODB type follows the value's runtime type: the Long maps to adInteger, the Double
        ' to adDouble, the String to adVarWChar.
        Assert.Equal(ADODB.DataTypeEnum.adInteger, b.Parameters(0).Type)
        Assert.Equal(ADODB.DataTypeEnum.adDouble, b.Parameters(1).Type)
        Assert.Equal(ADODB.DataTypeEnum.adVarWChar, b.Parameters(2).Type)
    End Sub

    <Fact>
    Public Sub Output_parameter_keeps_its_type_and_direction()
        ' True as last argument makes an output parameter; OleDbType.Integer becomes ADODB
        ' adInteger.
        Dim p = New SQLBuilder(1).createSQLParameter("@OBJECTID", OleDbType.Integer, Nothing, True)
        Assert.Equal(ADODB.DataTypeEnum.adInteger, p.Type)
        Assert.Equal(ADODB.ParameterDirectionEnum.adParamOutput, p.Direction)
    End Sub

End Class
