' Stand-in for the ADO library (ADODB): the enums that the add-in and its SQLManager use.
Namespace ADODB

    ''' <summary>Data types of parameters and fields. The values are those of the library (and of OleDbType).</summary>
    Public Enum DataTypeEnum
        adEmpty = 0
        adSmallInt = 2
        adInteger = 3
        adDouble = 5
        adDate = 7
        adBoolean = 11
        adVariant = 12
        adBigInt = 20
        adVarChar = 200
        adVarWChar = 202
    End Enum

    Public Enum ParameterDirectionEnum
        adParamInput = 1
        adParamOutput = 2
    End Enum

    Public Enum CommandTypeEnum
        adCmdText = 1
        adCmdStoredProc = 4
    End Enum

End Namespace
