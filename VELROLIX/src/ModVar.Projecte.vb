Option Compare Text

''' <summary>Project globals (the network model, cProjecte).</summary>
Partial Module ModVar

    ''' <summary>Projects already built, by network, so commands can reuse them.</summary>
    Public gm_dicProjectes As New Dictionary(Of String, cProjecte)
    Public g_oProjecte As cProjecte

End Module
