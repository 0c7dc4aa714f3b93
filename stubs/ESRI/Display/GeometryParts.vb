' Stand-in helper of the host library's display (ESRI.ArcGIS.Display): the vertices of a geometry, part by part,
' as the host window draws them (plain lines and points) and as snapping walks them.
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Display

    Public NotInheritable Class GeometryParts

        Private Sub New()
        End Sub

        ''' <summary>Each part's vertices as {x, y}; a point is one part of one vertex; a ring repeats its first vertex last.</summary>
        Public Shared Function [Of](ByVal shape As IGeometry) As List(Of List(Of Double()))
            Dim parts As New List(Of List(Of Double()))
            If shape Is Nothing OrElse shape.IsEmpty Then Return parts
            If TypeOf shape Is IPoint Then
                Dim p As IPoint = CType(shape, IPoint)
                parts.Add(New List(Of Double()) From {New Double() {p.X, p.Y}})
                Return parts
            End If
            Dim collection As IGeometryCollection = TryCast(shape, IGeometryCollection)
            If collection IsNot Nothing AndAlso Not TypeOf shape Is IMultipoint Then
                For i As Integer = 0 To collection.GeometryCount - 1
                    Dim part As IPointCollection = TryCast(collection.Geometry(i), IPointCollection)
                    If part IsNot Nothing Then parts.Add(Vertices(part))
                Next
                Return parts
            End If
            Dim points As IPointCollection = TryCast(shape, IPointCollection)
            If points IsNot Nothing Then
                If TypeOf shape Is IMultipoint Then
                    For Each v As Double() In Vertices(points)
                        parts.Add(New List(Of Double()) From {v})
                    Next
                Else
                    parts.Add(Vertices(points))
                End If
            End If
            Return parts
        End Function

        Private Shared Function Vertices(ByVal points As IPointCollection) As List(Of Double())
            Dim list As New List(Of Double())
            For i As Integer = 0 To points.PointCount - 1
                Dim p As IPoint = points.Point(i)
                list.Add(New Double() {p.X, p.Y})
            Next
            Return list
        End Function
    End Class

End Namespace
