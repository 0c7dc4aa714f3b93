Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmTab_Ramals.</summary>
    Public theTab_RamalsForm As frmTab_Ramals

End Module
