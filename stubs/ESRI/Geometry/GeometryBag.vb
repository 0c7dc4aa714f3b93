' Stand-in for the host object library's GeometryBag / GeometryBagClass coclass (an ordered list of geometries).
Namespace ESRI.ArcGIS.Geometry

    Public Class GeometryBag
        Inherits GeometryCore
        Implements IGeometryBag, IGeometryCollection, IEnumGeometry

        Friend Items As New List(Of IGeometry)
        Private m_Pos As Integer

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryBag
            End Get
        End Property

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Items.Count = 0
            End Get
        End Property

        Public Overrides Sub SetEmpty()
            Items.Clear()
        End Sub

        Friend Overrides Function AllPoints() As List(Of Point)
            Dim l As New List(Of Point)
            For Each g In Items
                l.AddRange(CType(g, GeometryCore).AllPoints())
            Next
            Return l
        End Function

        Friend Overrides Function CloneCore() As GeometryCore
            Dim b As New GeometryBag
            CopyCoreTo(b)
            For Each g In Items
                b.Items.Add(CType(CType(g, GeometryCore).CloneCore(), IGeometry))
            Next
            Return b
        End Function

        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            Dim idx = GeomOps.IndexArg(before, after)
            If idx < 0 OrElse idx > Items.Count Then Items.Add(inGeometry) Else Items.Insert(idx, inGeometry)
        End Sub

        Public ReadOnly Property Geometry(index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return Items(index)
            End Get
        End Property

        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return Items.Count
            End Get
        End Property

        Public Sub InsertGeometryCollection(index As Integer, newGeometries As IGeometryCollection) Implements IGeometryCollection.InsertGeometryCollection
            Dim add As New List(Of IGeometry)
            For i = 0 To newGeometries.GeometryCount - 1
                add.Add(newGeometries.Geometry(i))
            Next
            If index < 0 OrElse index > Items.Count Then index = Items.Count
            Items.InsertRange(index, add)
        End Sub

        Public Sub RemoveGeometries(index As Integer, count As Integer) Implements IGeometryCollection.RemoveGeometries
            Items.RemoveRange(index, count)
        End Sub

        Public Function [Next]() As IGeometry Implements IEnumGeometry.Next
            If m_Pos >= Items.Count Then Return Nothing
            m_Pos += 1
            Return Items(m_Pos - 1)
        End Function

        Public Sub Reset() Implements IEnumGeometry.Reset
            m_Pos = 0
        End Sub

    End Class

    Public Class GeometryBagClass
        Inherits GeometryBag
    End Class

End Namespace
