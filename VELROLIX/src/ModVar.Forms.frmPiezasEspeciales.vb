Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmPiezasEspeciales.</summary>
    Public thePiezasEspecialesForm As frmPiezasEspeciales

End Module
