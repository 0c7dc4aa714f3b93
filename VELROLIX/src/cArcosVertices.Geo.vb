Option Compare Text

Imports ESRI.ArcGIS.Geometry

' The members of cArcosVertices that take host geometry.
Partial Public Class cArcosVertices

    ''' <summary>True when the curve is this vertex's vertical curve.</summary>
    Public Function IsAcuerdoCurve(ByVal oAcuerdo As cAcuerdos) As Boolean
        Return oAcuerdo.ID = IDAcuerdo
    End Function

    ''' <summary>
    ''' True when oPoint is this densified curve vertex (its plan point XPerfilPlot/YPerfilPlot,
    ''' within a millimetre).
    ''' </summary>
    Public Function isbufferAcuerdo(ByVal oPoint As IPoint) As Boolean
        Return Math.Sqrt((oPoint.X - XPerfilPlot) ^ 2 + (oPoint.Y - YPerfilPlot) ^ 2) <= 0.001
    End Function

End Class
