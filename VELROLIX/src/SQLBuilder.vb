Option Compare Text

Imports System.Data.OleDb

''' <summary>
''' Builds one statement at a time, in the dialect of _tipoBD, and keeps it with its parameters until
''' SQLManager runs it (getDataSet or executeSQL take the builder, so each statement is built right
''' before it is run).
''' Access: names the builder writes go in [brackets] and values are "?" markers, bound in order.
''' SQL Server: names stay bare and values are "@name" markers.
''' Field lists and filters come from the caller and are written as they are.
''' </summary>
Public Class SQLBuilder

    Public _tipoBD As TipoBaseDatos

    Private m_sSQL As String = ""
    Private m_lParameters As New ArrayList

    Public Sub New(ByVal tipoBD As TipoBaseDatos)
        _tipoBD = tipoBD
    End Sub

    ''' <summary>The last statement built.</summary>
    Public ReadOnly Property SQL As String
        Get
            Return m_sSQL
        End Get
    End Property

    ''' <summary>The parameters of the last statement, in the order of its markers.</summary>
    Public ReadOnly Property Parameters As ArrayList
        Get
            Return m_lParameters
        End Get
    End Property

    ''' <summary>
    ''' A parameter for a statement or a stored procedure. The OleDbType values are the ADO type
    ''' values. Nothing as value sends Null; isOutput makes it an output parameter.
    ''' </summary>
    Public Function createSQLParameter(ByVal sName As String, ByVal eType As OleDbType, ByVal oValue As Object, ByVal isOutput As Boolean) As ADODB.Parameter
        Dim oParam As New ADODB.Parameter
        oParam.Name = sName
        oParam.Type = CType(CInt(eType), ADODB.DataTypeEnum)
        oParam.Value = oValue
        If oParam.Type = ADODB.DataTypeEnum.adVarChar OrElse oParam.Type = ADODB.DataTypeEnum.adVarWChar Then oParam.Size = 255
        If isOutput Then
            oParam.Direction = ADODB.ParameterDirectionEnum.adParamOutput
        Else
            oParam.Direction = ADODB.ParameterDirectionEnum.adParamInput
        End If
        Return oParam
    End Function

    ''' <summary>
    ''' SELECT fields FROM table [WHERE filter]. An empty filter gives no WHERE; parameters are the
    ''' values of the markers the filter holds.
    ''' </summary>
    Public Sub buildSelectSQL(ByVal sFields As String, ByVal sTable As String, ByVal sWhere As String, ByVal lParameters As ArrayList)
        m_sSQL = "SELECT " & Trim(sFields) & " FROM " & TableName(sTable) & WhereClause(sWhere)
        m_lParameters = If(lParameters Is Nothing, New ArrayList, New ArrayList(lParameters))
    End Sub

    ''' <summary>DELETE FROM table [WHERE filter]. With no filter every row goes.</summary>
    Public Sub buildDeleteSQL(ByVal sTable As String, ByVal sWhere As String, ByVal lParameters As ArrayList)
        m_sSQL = "DELETE FROM " & TableName(sTable) & WhereClause(sWhere)
        m_lParameters = If(lParameters Is Nothing, New ArrayList, New ArrayList(lParameters))
    End Sub

    ''' <summary>
    ''' INSERT INTO table (fields) VALUES (markers): each value travels as a parameter named after its
    ''' field, typed from the value.
    ''' </summary>
    Public Sub buildInsertSQL(ByVal sTable As String, ByVal lFields As ArrayList, ByVal lValues As ArrayList)
        Dim lNames As New List(Of String)
        Dim lMarkers As New List(Of String)
        m_lParameters = New ArrayList
        For i As Integer = 0 To lFields.Count - 1
            Dim sField As String = Trim(CStr(lFields(i)))
            lNames.Add(Identifier(sField))
            If _tipoBD = TipoBaseDatos.SQLSERVER Then
                lMarkers.Add("@" & sField)
            Else
                lMarkers.Add("?")
            End If
            m_lParameters.Add(createSQLParameter("@" & sField, TypeOfValue(lValues(i)), lValues(i), False))
        Next
        m_sSQL = "INSERT INTO " & TableName(sTable) & " (" & String.Join(", ", lNames) & ") VALUES (" & String.Join(", ", lMarkers) & ")"
    End Sub

    Private Function TableName(ByVal sTable As String) As String
        Return Identifier(Trim(sTable))
    End Function

    ''' <summary>Access: a plain name goes in brackets. SQL Server, or anything else: as it is.</summary>
    Private Function Identifier(ByVal sName As String) As String
        If _tipoBD = TipoBaseDatos.ACCESS AndAlso System.Text.RegularExpressions.Regex.IsMatch(sName, "^\w+$") Then Return "[" & sName & "]"
        Return sName
    End Function

    Private Function WhereClause(ByVal sWhere As String) As String
        If String.IsNullOrEmpty(Trim(sWhere)) Then Return ""
        Return " WHERE " & Trim(sWhere)
    End Function

    Private Function TypeOfValue(ByVal oValue As Object) As OleDbType
        If TypeOf oValue Is Integer Then Return OleDbType.Integer
        If TypeOf oValue Is Long Then
            ' Access has no 64-bit integers, so a Long that fits goes as a Long Integer.
            If CLng(oValue) >= Integer.MinValue AndAlso CLng(oValue) <= Integer.MaxValue Then Return OleDbType.Integer
            Return OleDbType.BigInt
        End If
        If TypeOf oValue Is Short Then Return OleDbType.SmallInt
        If TypeOf oValue Is Double OrElse TypeOf oValue Is Single OrElse TypeOf oValue Is Decimal Then Return OleDbType.Double
        If TypeOf oValue Is Date Then Return OleDbType.Date
        If TypeOf oValue Is Boolean Then Return OleDbType.Boolean
        Return OleDbType.VarWChar
    End Function

End Class
