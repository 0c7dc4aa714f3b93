Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmVRP.</summary>
    Public theVRPForm As frmVRP

End Module
