Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmChartPerfil.</summary>
    Public theChartPerfilForm As frmChartPerfil

End Module
