Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmSetRadioCurvatura.</summary>
    Public theSetRadioCurvaturaForm As frmSetRadioCurvatura

End Module
