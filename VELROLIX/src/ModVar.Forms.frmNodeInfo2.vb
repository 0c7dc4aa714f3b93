Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmNodeInfo2.</summary>
    Public theNodeInfoForm2 As frmNodeInfo2

End Module
