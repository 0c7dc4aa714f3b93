' Stand-in for the ADO library (ADODB.Recordset, Fields, Field): the rows of a query, read forward.
Imports System.Runtime.InteropServices
Imports Mono.Data.Sqlite

Namespace ADODB

    Public Class Recordset
        Private ReadOnly m_lRows As New List(Of Object())
        Private ReadOnly m_oFields As New Fields
        Private m_iPos As Integer
        Private m_bOpen As Boolean

        ''' <summary>A closed recordset: what a statement that returns no rows gives.</summary>
        Public Sub New()
        End Sub

        ''' <summary>Reads every row of the reader. Values come as the file's declared column types give
        ''' them (INTEGER as Integer, SMALLINT as Short, DOUBLE as Double, TEXT as String, DATE as Date).</summary>
        Friend Sub New(ByVal reader As SqliteDataReader)
            m_bOpen = True
            For i As Integer = 0 To reader.FieldCount - 1
                m_oFields.Add(New Field(Me, i, reader.GetName(i), reader.GetDataTypeName(i)))
            Next
            While reader.Read()
                Dim row(reader.FieldCount - 1) As Object
                For i As Integer = 0 To reader.FieldCount - 1
                    Dim v As Object
                    Try
                        v = reader.GetValue(i)
                    Catch ex As FormatException
                        ' A DATE column holding text that is no date gives the text itself.
                        v = reader.GetString(i)
                    End Try
                    ' Jet's Long Integer is 32 bits.
                    If TypeOf v Is Long AndAlso CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue Then v = CInt(v)
                    row(i) = v
                Next
                m_lRows.Add(row)
            End While
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                CheckOpen()
                Return m_iPos >= m_lRows.Count
            End Get
        End Property

        Public Sub MoveNext()
            CheckOpen()
            If m_iPos >= m_lRows.Count Then Throw New COMException("Either BOF or EOF is True, or the current record has been deleted.", &H800A0BCD)
            m_iPos += 1
        End Sub

        Public ReadOnly Property Fields As Fields
            Get
                CheckOpen()
                Return m_oFields
            End Get
        End Property

        Public Sub Close()
            CheckOpen()
            m_bOpen = False
        End Sub

        Friend Function CurrentValue(ByVal iField As Integer) As Object
            CheckOpen()
            If m_iPos >= m_lRows.Count Then Throw New COMException("Either BOF or EOF is True, or the current record has been deleted.", &H800A0BCD)
            Return m_lRows(m_iPos)(iField)
        End Function

        ''' <summary>The first value of a field that is not Null, for a field with no declared type.</summary>
        Friend Function FirstValue(ByVal iField As Integer) As Object
            For Each row In m_lRows
                If Not IsDBNull(row(iField)) Then Return row(iField)
            Next
            Return Nothing
        End Function

        Private Sub CheckOpen()
            If Not m_bOpen Then Throw New COMException("Operation is not allowed when the object is closed.", &H800A0E78)
        End Sub
    End Class

    Public Class Fields
        Private ReadOnly m_lItems As New List(Of Field)

        Friend Sub Add(ByVal f As Field)
            m_lItems.Add(f)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_lItems.Count
            End Get
        End Property

        ''' <summary>By ordinal, or by name without regard to case.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                If TypeOf Index Is String Then
                    For Each f In m_lItems
                        If String.Equals(f.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return f
                    Next
                ElseIf CInt(Index) >= 0 AndAlso CInt(Index) < m_lItems.Count Then
                    Return m_lItems(CInt(Index))
                End If
                Throw New COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.", &H800A0CC1)
            End Get
        End Property
    End Class

    Public Class Field
        Private ReadOnly m_oRs As Recordset
        Private ReadOnly m_iOrdinal As Integer
        Private ReadOnly m_sDeclType As String

        Friend Sub New(ByVal rs As Recordset, ByVal iOrdinal As Integer, ByVal sName As String, ByVal sDeclType As String)
            m_oRs = rs
            m_iOrdinal = iOrdinal
            Name = sName
            m_sDeclType = If(sDeclType, "").ToUpperInvariant()
        End Sub

        Public ReadOnly Property Name As String

        ''' <summary>The value in the current row; Null comes as DBNull.</summary>
        Public ReadOnly Property Value As Object
            Get
                Return m_oRs.CurrentValue(m_iOrdinal)
            End Get
        End Property

        ''' <summary>From the declared column type; for an expression, from its first value that is not Null.</summary>
        Public ReadOnly Property Type As DataTypeEnum
            Get
                Dim s = m_sDeclType
                If s.Contains("SMALLINT") Then Return DataTypeEnum.adSmallInt
                If s.Contains("INT") Then Return DataTypeEnum.adInteger
                If s.Contains("DOUBLE") OrElse s.Contains("REAL") OrElse s.Contains("FLOA") OrElse s.Contains("NUMERIC") Then Return DataTypeEnum.adDouble
                If s.Contains("DATE") OrElse s.Contains("TIME") Then Return DataTypeEnum.adDate
                If s.Contains("BOOL") OrElse s = "BIT" Then Return DataTypeEnum.adBoolean
                If s.Contains("CHAR") OrElse s.Contains("TEXT") OrElse s.Contains("CLOB") Then Return DataTypeEnum.adVarWChar
                Dim v = m_oRs.FirstValue(m_iOrdinal)
                If TypeOf v Is Integer Then Return DataTypeEnum.adInteger
                If TypeOf v Is Long Then Return DataTypeEnum.adBigInt
                If TypeOf v Is Double Then Return DataTypeEnum.adDouble
                If TypeOf v Is String Then Return DataTypeEnum.adVarWChar
                Return DataTypeEnum.adVariant
            End Get
        End Property
    End Class

End Namespace
