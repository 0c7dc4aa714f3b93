Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmRI_Malla.</summary>
    Public theRI_MallaForm As frmRI_Malla

End Module
