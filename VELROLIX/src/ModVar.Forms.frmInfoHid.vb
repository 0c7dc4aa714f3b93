Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmInfoHid.</summary>
    Public theInfoHidForm As frmInfoHid

End Module
