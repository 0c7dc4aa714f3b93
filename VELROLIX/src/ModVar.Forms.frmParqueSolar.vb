Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmParqueSolar.</summary>
    Public theParqueSolarForm As frmParqueSolar

End Module
