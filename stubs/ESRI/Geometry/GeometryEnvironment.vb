' Stand-in for the host object library's GeometryEnvironment / GeometryEnvironmentClass coclass (geometry bridge).
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geometry

    Public Class GeometryEnvironment
        Implements IGeometryBridge2

        ''' <summary>Chords of the segment whose deviation from it is at most maxDeviation, written into segments
        ''' (as many as the array holds); outSegments is the number written.</summary>
        Public Sub Densify(inSegment As ISegment, maxDeviation As Double, ByRef outSegments As Integer, ByRef segments As ILine()) Implements IGeometryBridge.Densify
            Dim s = CType(inSegment, SegmentCore)
            Dim pts = s.Densified(maxDeviation)
            Dim n = pts.Count - 1
            If segments IsNot Nothing AndAlso n > segments.Length Then
                ' Not enough room: spread the available chords evenly over the segment.
                n = segments.Length
                pts = New List(Of Point)
                For i = 0 To n
                    pts.Add(s.PointAt(i / n))
                Next
            End If
            If segments Is Nothing Then ReDim segments(n - 1)
            For i = 0 To n - 1
                Dim l As New Line
                l.m_From = pts(i) : l.m_To = pts(i + 1)
                l.m_SR = s.m_SR
                segments(i) = l
            Next
            outSegments = n
        End Sub

        ''' <summary>Replaces the collection's vertices with the given x/y pairs.</summary>
        Public Sub SetWKSPoints(pointCollection As IPointCollection4, ByRef points As WKSPoint()) Implements IGeometryBridge2.SetWKSPoints
            If pointCollection.PointCount > 0 Then pointCollection.RemovePoints(0, pointCollection.PointCount)
            For Each w In points
                pointCollection.AddPoint(GeomOps.NewPoint(w.X, w.Y))
            Next
        End Sub

    End Class

    Public Class GeometryEnvironmentClass
        Inherits GeometryEnvironment
    End Class

End Namespace
