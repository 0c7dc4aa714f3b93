Option Compare Text

Partial Public Class cPerfilesL

    ''' <summary>
<<<<<<< HEAD
    ''' Gives the vertex its supporting arc (oArco, from IDArc) before a plot band reads its arc.
    ''' </summary>
    Public Sub fGetArcoVerticeSupport(ByVal oAV As cArcosVertices)
        If oAV.oArco Is Nothing Then oAV.oArco = oProjecte.GetArco(oAV.IDArc)
    End Sub

=======
    ''' The arc (pipe) that supports a profile vertex: the vertex keeps the one it carries, else
    ''' takes the project's arc of its IDArc. The bands read the material and flow from it.
    ''' </summary>
    Private Function fGetArcoVerticeSupport(ByVal oAV As cArcosVertices) As cArcos
        If oAV.oArco Is Nothing Then oAV.oArco = oProjecte.GetArco(oAV.IDArc)
        Return oAV.oArco
    End Function
>>>>>>> h/tools
End Class
