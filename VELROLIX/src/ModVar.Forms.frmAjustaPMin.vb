Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmAjustaPMin.</summary>
    Public theAjustaPminForm As frmAjustaPMin

End Module
