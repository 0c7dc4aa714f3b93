Option Compare Text

Partial Module ModVar

    ''' <summary>
    ''' The network meta form (with its password box txtPW) of another version: no such form here, so it
    ''' stays Nothing and frmPassword skips it.
    ''' </summary>
    Public theMetaSIGOPRAMform As Object

End Module
