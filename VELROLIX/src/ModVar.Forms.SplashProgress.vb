Option Compare Text

Partial Module ModVar

    ''' <summary>The one shown instance of SplashProgress.</summary>
    Public theProgressForm As SplashProgress

End Module
