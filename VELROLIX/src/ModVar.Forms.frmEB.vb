Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmEB.</summary>
    Public theEBForm As frmEB

End Module
