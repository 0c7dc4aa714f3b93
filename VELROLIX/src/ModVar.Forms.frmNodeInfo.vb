Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmNodeInfo.</summary>
    Public theNodeInfoForm As frmNodeInfo

End Module
