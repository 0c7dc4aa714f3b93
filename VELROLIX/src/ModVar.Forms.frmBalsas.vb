Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmBalsas.</summary>
    Public theBalsasForm As frmBalsas

End Module
