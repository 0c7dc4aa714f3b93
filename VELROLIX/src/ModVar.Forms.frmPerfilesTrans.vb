Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of frmPerfilesTrans.</summary>
    Public thePerfilesTransForm As frmPerfilesTrans

End Module
