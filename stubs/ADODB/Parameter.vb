' Stand-in for the ADO library (ADODB.Parameter and ADODB.Parameters): a command's parameters, bound in order.
Imports System.Runtime.InteropServices

Namespace ADODB

    Public Class Parameter
        Public Property Name As String = ""
        Public Property Type As DataTypeEnum = DataTypeEnum.adEmpty
        Public Property Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput
        Public Property Size As Integer
        Public Property Value As Object

        ''' <summary>The value as the database gets it: Nothing becomes Null, and the value is converted to the
        ''' parameter's type as the library does (an adInteger parameter given "-1" sends -1).</summary>
        Friend Function DbValue() As Object
            If Value Is Nothing OrElse IsDBNull(Value) Then Return DBNull.Value
            Select Case Type
                Case DataTypeEnum.adSmallInt : Return CShort(Value)
                Case DataTypeEnum.adInteger : Return CInt(Value)
                Case DataTypeEnum.adBigInt : Return CLng(Value)
                Case DataTypeEnum.adDouble : Return CDbl(Value)
                Case DataTypeEnum.adDate : Return CDate(Value)
                Case DataTypeEnum.adBoolean : Return CBool(Value)
                Case DataTypeEnum.adVarChar, DataTypeEnum.adVarWChar : Return CStr(Value)
                Case Else : Return Value
            End Select
        End Function
    End Class

    Public Class Parameters
        Private ReadOnly m_lItems As New List(Of Parameter)

        Public Sub Append(ByVal Object_ As Object)
            m_lItems.Add(DirectCast(Object_, Parameter))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_lItems.Count
            End Get
        End Property

        ''' <summary>By ordinal, or by name without regard to case.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Parameter
            Get
                If TypeOf Index Is String Then
                    For Each p In m_lItems
                        If String.Equals(p.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return p
                    Next
                ElseIf CInt(Index) >= 0 AndAlso CInt(Index) < m_lItems.Count Then
                    Return m_lItems(CInt(Index))
                End If
                Throw New COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.", &H800A0CC1)
            End Get
        End Property
    End Class

End Namespace
