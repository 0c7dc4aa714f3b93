' Models one segment of an arc, holding its vertex list, lengths, slope and straight-or-curved
' type, and derives a 3D length from its first two vertices.
Imports System.Collections.Generic
Public Class cArcosSegmentos
    Public Sub New()
        lArcoVertices = New List(Of cArcosVertices)
    End Sub
    Enum TipoSegmento
        recto = 0
        curvo = 1
    End Enum
    Public Property IDArc As String
    Public Property dLongitud2D As Double
    Public Property dLongitud3D As Double
    Public Property lArcoVertices As List(Of cArcosVertices)
    Public Property dPendiente As Double
    Public Property tipo As cArcosSegmentos.TipoSegmento
    ''' <summary>
    ''' Needs at least two vertices, or Item throws, and ignores any beyond the second. For example,
    ''' pkIn 0 to 3 with Z 0 to 4 gives 5.
    ''' </summary>
    Public Function getLongitud3D() As Double
       
        Dim pvF As cArcosVertices = Me.lArcoVertices.Item(0) 'Punto aguas amontes'
        Dim pvT As cArcosVertices = Me.lArcoVertices.Item(1)

        Dim d_Zs As Double = (pvT.Z - pvF.Z) ^ 2


        Dim dx As Double = (pvT.pkIn - pvF.pkIn) ^ 2

        Dim dlongitud3d As Double = Math.Sqrt(d_Zs + dx)

        Return dlongitud3d


    End Function

End Class
