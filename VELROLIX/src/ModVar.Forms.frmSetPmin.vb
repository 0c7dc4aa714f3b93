Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmSetPmin.</summary>
    Public theSetPMinForm As frmSetPmin

End Module
