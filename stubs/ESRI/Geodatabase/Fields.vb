' Stand-in for the host library's field objects (Field/FieldClass, Fields/FieldsClass: IField, IField2, IFieldEdit,
' IFields, IFieldsEdit) and for how a geodatabase table's columns become fields.
'
' Storage of a table or feature class: one SQLite table. Column types map from the SQLite declared type
' (the text of the CREATE TABLE column definition, case-insensitive) as follows; schema writers follow this list.
'   OBJECTID INTEGER PRIMARY KEY                  -> esriFieldTypeOID (the row id; the column must be named OBJECTID)
'   column named SHAPE (any declared type)        -> esriFieldTypeGeometry, WKT text with Z and M
'        (declare it POINT, MULTIPOINT, POLYLINE or POLYGON to give the feature class its shape type; GEOMETRY or
'        TEXT leaves the type to the first stored shape). A table is a feature class when it has a SHAPE column.
'   SMALLINT, SHORT, TINYINT, BIT, BOOLEAN, YESNO  -> esriFieldTypeSmallInteger (Short)
'   INTEGER, INT, LONG, BIGINT, COUNTER           -> esriFieldTypeInteger (Integer)
'   SINGLE, FLOAT, REAL                           -> esriFieldTypeSingle (Single)
'   DOUBLE, NUMERIC, DECIMAL, NUMBER, CURRENCY    -> esriFieldTypeDouble (Double)
'   TEXT(n), VARCHAR(n), CHAR(n), NVARCHAR(n), STRING(n) -> esriFieldTypeString, length n (a longer value is refused);
'                                                  without (n) the length reads 255 and is not enforced
'   MEMO, LONGTEXT, CLOB                          -> esriFieldTypeString, length 2147483647
'   DATE, DATETIME, TIMESTAMP                     -> esriFieldTypeDate, stored as text 'yyyy-MM-dd HH:mm:ss'
'   BLOB                                          -> esriFieldTypeBlob (Byte())
'   anything else                                 -> esriFieldTypeString
' Text comparisons are case-insensitive in the host's databases: declare text columns COLLATE NOCASE to get the same.
' IClass.AddField writes the first name of each line above (TEXT(n) COLLATE NOCASE for strings).
Imports System.Text.RegularExpressions

Namespace ESRI.ArcGIS.Geodatabase

    Public Class Field
        Implements IField2, IFieldEdit2

        Private m_name As String = ""
        Private m_alias As String
        Private m_type As esriFieldType = esriFieldType.esriFieldTypeString
        Private m_length As Integer
        Private m_nullable As Boolean = True
        Friend DeclaredType As String = ""
        ' True when the declared type gave a length, as TEXT(50): longer values are refused, as the host does.
        Friend EnforcesLength As Boolean

        Public ReadOnly Property Name As String Implements IField.Name
            Get
                Return m_name
            End Get
        End Property

        Public ReadOnly Property AliasName As String Implements IField.AliasName
            Get
                Return If(m_alias, m_name)
            End Get
        End Property

        Public ReadOnly Property Type As esriFieldType Implements IField.Type
            Get
                Return m_type
            End Get
        End Property

        Public ReadOnly Property Length As Integer Implements IField.Length
            Get
                If m_length = 0 AndAlso m_type = esriFieldType.esriFieldTypeString Then Return 255
                Return m_length
            End Get
        End Property

        Public ReadOnly Property IsNullable As Boolean Implements IField.IsNullable
            Get
                Return m_nullable
            End Get
        End Property

        Public WriteOnly Property Name_2 As String Implements IFieldEdit.Name_2
            Set(value As String)
                m_name = value
            End Set
        End Property

        Public WriteOnly Property AliasName_2 As String Implements IFieldEdit.AliasName_2
            Set(value As String)
                m_alias = value
            End Set
        End Property

        Public WriteOnly Property Type_2 As esriFieldType Implements IFieldEdit.Type_2
            Set(value As esriFieldType)
                m_type = value
            End Set
        End Property

        Public WriteOnly Property Length_2 As Integer Implements IFieldEdit.Length_2
            Set(value As Integer)
                m_length = value
            End Set
        End Property

        Public WriteOnly Property IsNullable_2 As Boolean Implements IFieldEdit.IsNullable_2
            Set(value As Boolean)
                m_nullable = value
            End Set
        End Property

        ' Precision and scale have no meaning for SQLite columns; the host accepts them, so does this.
        Public WriteOnly Property Precision_2 As Integer Implements IFieldEdit.Precision_2
            Set(value As Integer)
            End Set
        End Property

        Public WriteOnly Property Scale_2 As Integer Implements IFieldEdit.Scale_2
            Set(value As Integer)
            End Set
        End Property

        ' A field read off a SQLite column.
        Friend Shared Function FromColumn(name As String, declType As String, notNull As Boolean) As Field
            Dim f As New Field
            f.m_name = name
            f.DeclaredType = If(declType, "")
            f.m_nullable = Not notNull
            Dim t As String = f.DeclaredType.Trim().ToUpperInvariant()
            Dim m As Match = Regex.Match(t, "^([A-Z_ ]*?)\s*(\(\s*(\d+)\s*(,\s*\d+\s*)?\))?$")
            Dim baseType As String = If(m.Success, m.Groups(1).Value.Trim(), t)
            Dim size As Integer = If(m.Success AndAlso m.Groups(3).Success, CInt(m.Groups(3).Value), 0)
            If String.Equals(name, "OBJECTID", StringComparison.OrdinalIgnoreCase) Then
                f.m_type = esriFieldType.esriFieldTypeOID
                f.m_nullable = False
            ElseIf String.Equals(name, "SHAPE", StringComparison.OrdinalIgnoreCase) Then
                f.m_type = esriFieldType.esriFieldTypeGeometry
            Else
                Select Case baseType
                    Case "SMALLINT", "SHORT", "TINYINT", "BIT", "BOOLEAN", "BOOL", "YESNO"
                        f.m_type = esriFieldType.esriFieldTypeSmallInteger
                    Case "INTEGER", "INT", "LONG", "BIGINT", "COUNTER", "AUTOINCREMENT"
                        f.m_type = esriFieldType.esriFieldTypeInteger
                    Case "SINGLE", "FLOAT", "REAL"
                        f.m_type = esriFieldType.esriFieldTypeSingle
                    Case "DOUBLE", "DOUBLE PRECISION", "NUMERIC", "DECIMAL", "NUMBER", "CURRENCY", "MONEY"
                        f.m_type = esriFieldType.esriFieldTypeDouble
                    Case "MEMO", "LONGTEXT", "CLOB", "NTEXT"
                        f.m_type = esriFieldType.esriFieldTypeString
                        size = Integer.MaxValue
                    Case "DATE", "DATETIME", "TIMESTAMP", "TIME"
                        f.m_type = esriFieldType.esriFieldTypeDate
                    Case "BLOB", "BINARY", "VARBINARY", "LONGBINARY", "IMAGE"
                        f.m_type = esriFieldType.esriFieldTypeBlob
                    Case Else
                        f.m_type = esriFieldType.esriFieldTypeString
                End Select
            End If
            If f.m_type = esriFieldType.esriFieldTypeString Then
                f.m_length = If(size > 0, size, 255)
                f.EnforcesLength = size > 0 AndAlso size < Integer.MaxValue
            End If
            Return f
        End Function

        ' The SQLite column definition that AddField writes for this field.
        Friend Function ColumnDefinition() As String
            Dim q As String = JetSql.QuoteIdent(m_name)
            Select Case m_type
                Case esriFieldType.esriFieldTypeOID
                    Return q & " INTEGER PRIMARY KEY"
                Case esriFieldType.esriFieldTypeGeometry
                    Return q & " GEOMETRY"
                Case esriFieldType.esriFieldTypeSmallInteger
                    Return q & " SMALLINT"
                Case esriFieldType.esriFieldTypeInteger
                    Return q & " INTEGER"
                Case esriFieldType.esriFieldTypeSingle
                    Return q & " SINGLE"
                Case esriFieldType.esriFieldTypeDouble
                    Return q & " DOUBLE"
                Case esriFieldType.esriFieldTypeDate
                    Return q & " DATE"
                Case esriFieldType.esriFieldTypeBlob
                    Return q & " BLOB"
                Case Else
                    Return q & " TEXT(" & If(m_length > 0, m_length, 255) & ") COLLATE NOCASE"
            End Select
        End Function
    End Class

    Public Class FieldClass
        Inherits Field
    End Class

    Public Class Fields
        Implements IFieldsEdit

        Friend ReadOnly List As New List(Of IField)

        Public ReadOnly Property FieldCount As Integer Implements IFields.FieldCount
            Get
                Return List.Count
            End Get
        End Property

        Public ReadOnly Property Field(Index As Integer) As IField Implements IFields.Field
            Get
                Return List(Index)
            End Get
        End Property

        Public Function FindField(Name As String) As Integer Implements IFields.FindField
            If Name Is Nothing Then Return -1
            Dim n As String = Name.Trim()
            For i As Integer = 0 To List.Count - 1
                If String.Equals(List(i).Name, n, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            ' A name qualified with its table ("Nodos.RED") is found by its last part.
            Dim dot As Integer = n.LastIndexOf("."c)
            If dot >= 0 Then Return FindField(n.Substring(dot + 1))
            Return -1
        End Function

        Public Sub AddField(Field As IField) Implements IFieldsEdit.AddField
            List.Add(Field)
        End Sub
    End Class

    Public Class FieldsClass
        Inherits Fields
    End Class

End Namespace
