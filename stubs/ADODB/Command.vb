' Stand-in for the ADO library (ADODB.Command): runs its text with its parameters on its connection.
Imports System.Runtime.InteropServices

Namespace ADODB

    Public Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String = ""
        Public Property CommandType As CommandTypeEnum = CommandTypeEnum.adCmdText
        Public ReadOnly Property Parameters As New Parameters

        Public Function CreateParameter(Optional ByVal Name As String = "", Optional ByVal Type As DataTypeEnum = DataTypeEnum.adEmpty,
                                        Optional ByVal Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput,
                                        Optional ByVal Size As Integer = 0, Optional ByVal Value As Object = Nothing) As Parameter
            Return New Parameter With {.Name = Name, .Type = Type, .Direction = Direction, .Size = Size, .Value = Value}
        End Function

        ''' <summary>
        ''' Runs CommandText; a query gives its rows, any other statement a closed recordset. A stored
        ''' procedure cannot run: the SQLite file has none.
        ''' </summary>
        Public Function Execute(Optional ByRef RecordsAffected As Object = Nothing) As Recordset
            If ActiveConnection Is Nothing Then Throw New COMException("The connection cannot be used to perform this operation. It is either closed or invalid in this context.", &H800A0E7D)
            If CommandType = CommandTypeEnum.adCmdStoredProc Then
                Throw New COMException("Cannot find the input table or query '" & CommandText & "': the database has no stored procedures.", &H80040E37)
            End If
            Dim n As Integer
            Execute = ActiveConnection.Run(CommandText, Parameters, n)
            RecordsAffected = n
        End Function
    End Class

End Namespace
