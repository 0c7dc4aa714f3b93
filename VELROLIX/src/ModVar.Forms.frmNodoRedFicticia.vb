Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmNodoRedFicticia.</summary>
    Public theNodoRedFicticiaForm As frmNodoRedFicticia

End Module
