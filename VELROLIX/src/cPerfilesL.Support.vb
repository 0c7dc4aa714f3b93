Option Compare Text

Partial Public Class cPerfilesL

    ''' <summary>
    ''' Gives the vertex its supporting arc (oArco, from IDArc) before a plot band reads its arc.
    ''' </summary>
    Public Sub fGetArcoVerticeSupport(ByVal oAV As cArcosVertices)
        If oAV.oArco Is Nothing Then oAV.oArco = oProjecte.GetArco(oAV.IDArc)
    End Sub

End Class
