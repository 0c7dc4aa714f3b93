Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmTuberiasInfo.</summary>
    Public theTuberiasInfoForm As frmTuberiasInfo

End Module
