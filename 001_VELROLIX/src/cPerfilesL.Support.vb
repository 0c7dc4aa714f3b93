Option Compare Text

Partial Public Class cPerfilesL

    ''' <summary>
    ''' The arc (pipe) that supports a profile vertex: the vertex keeps the one it carries, else
    ''' takes the project's arc of its IDArc. The bands read the material and flow from it.
    ''' </summary>
    Private Function fGetArcoVerticeSupport(ByVal oAV As cArcosVertices) As cArcos
        If oAV.oArco Is Nothing Then oAV.oArco = oProjecte.GetArco(oAV.IDArc)
        Return oAV.oArco
    End Function
End Class
