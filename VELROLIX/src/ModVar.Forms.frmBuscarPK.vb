Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmBuscarPK.</summary>
    Public theBuscarPKForm As frmBuscarPK

End Module
