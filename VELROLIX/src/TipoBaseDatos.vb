''' <summary>
''' The database dialect a SQLBuilder writes. The values are the ones the table classes pass as
''' numbers: New SQLBuilder(1) is SQL Server and New SQLBuilder(2) is Access.
''' </summary>
Public Enum TipoBaseDatos
    SQLSERVER = 1
    ACCESS = 2
End Enum
