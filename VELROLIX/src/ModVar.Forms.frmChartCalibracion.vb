Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmChartCalibracion.</summary>
    Public theChartCalibracionForm As frmChartCalibracion

End Module
