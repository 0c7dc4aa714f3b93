Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmCreaPK.</summary>
    Public theFrmCreapKForm As frmCreaPK

End Module
