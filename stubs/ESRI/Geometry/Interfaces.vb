' Stand-in for the host object library's Geometry interfaces and enumerations (the members the add-in calls),
' with the host's interface inheritance so that casts and TypeOf behave the same.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geometry

    Public Enum esriGeometryType
        esriGeometryNull = 0
        esriGeometryPoint = 1
        esriGeometryMultipoint = 2
        esriGeometryPolyline = 3
        esriGeometryPolygon = 4
        esriGeometryEnvelope = 5
        esriGeometryPath = 6
        esriGeometryAny = 7
        esriGeometryRing = 11
        esriGeometryLine = 13
        esriGeometryCircularArc = 14
        esriGeometryBag = 17
    End Enum

    Public Enum esriGeometryDimension
        esriGeometryNoDimension = 0
        esriGeometry0Dimension = 1
        esriGeometry1Dimension = 2
        esriGeometry2Dimension = 4
    End Enum

    Public Enum esriSegmentExtension
        esriNoExtension = 0
        esriExtendTangentAtFrom = 1
        esriExtendEmbeddedAtFrom = 2
        esriExtendTangentAtTo = 4
        esriExtendTangents = 5
        esriExtendEmbeddedAtTo = 8
        esriExtendEmbedded = 10
    End Enum

    Public Enum esriArcOrientation
        esriArcClockwise = 0
        esriArcCounterClockwise = 1
        esriArcMinor = 2
        esriArcMajor = 3
    End Enum

    ''' <summary>
    ''' Declares only Name and FactoryCode, while the host's spatial reference also carries domain,
    ''' resolution and tolerance members, which code built against this stub cannot call.
    ''' </summary>
    Public Interface ISpatialReference
        Property Name As String
        ReadOnly Property FactoryCode As Integer
    End Interface

    Public Interface IGeographicCoordinateSystem
        Inherits ISpatialReference
    End Interface

    Public Interface IProjectedCoordinateSystem
        Inherits ISpatialReference
    End Interface

    Public Interface IUnknownCoordinateSystem
        Inherits ISpatialReference
    End Interface

    Public Interface ISpatialReferenceFactory
        Function CreateProjectedCoordinateSystem(pcsType As Integer) As IProjectedCoordinateSystem
        Function CreateGeographicCoordinateSystem(gcsType As Integer) As IGeographicCoordinateSystem
    End Interface

    Public Interface ISpatialReferenceFactory2
        Inherits ISpatialReferenceFactory
        Function CreateSpatialReference(srID As Integer) As ISpatialReference
    End Interface

    Public Interface ISpatialReferenceFactory3
        Inherits ISpatialReferenceFactory2
    End Interface

    Public Interface IGeometry
        ReadOnly Property GeometryType As esriGeometryType
        Property SpatialReference As ISpatialReference
        ReadOnly Property IsEmpty As Boolean
        ReadOnly Property Envelope As IEnvelope
        Sub Project(newReferenceSystem As ISpatialReference)
        Sub SetEmpty()
    End Interface

    Public Interface IZAware
        Property ZAware As Boolean
    End Interface

    Public Interface IMAware
        Property MAware As Boolean
    End Interface

    ''' <summary>
    ''' Declares only the coordinate properties and PutCoords, while the host's IPoint has further
    ''' members such as QueryCoords, which are not reachable through this stub.
    ''' </summary>
    Public Interface IPoint
        Inherits IGeometry
        Property X As Double
        Property Y As Double
        Property Z As Double
        Property M As Double
        Sub PutCoords(X As Double, Y As Double)
    End Interface

    Public Interface IEnvelope
        Inherits IGeometry
        Property XMin As Double
        Property YMin As Double
        Property XMax As Double
        Property YMax As Double
        ReadOnly Property Width As Double
        ReadOnly Property Height As Double
        Sub Expand(dx As Double, dy As Double, asRatio As Boolean)
        Sub PutCoords(XMin As Double, YMin As Double, XMax As Double, YMax As Double)
    End Interface

    Public Interface ICurve
        Inherits IGeometry
        ReadOnly Property Length As Double
        Property FromPoint As IPoint
        Property ToPoint As IPoint
        Sub ReverseOrientation()
    End Interface

    Public Interface ISegment
        Inherits ICurve
    End Interface

    Public Interface ILine
        Inherits ISegment
        Sub PutCoords(from As IPoint, [to] As IPoint)
    End Interface

    Public Interface ICircularArc
        Inherits ISegment
        ReadOnly Property CenterPoint As IPoint
        ReadOnly Property Radius As Double
        Sub PutCoords(CenterPoint As IPoint, FromPoint As IPoint, ToPoint As IPoint, arcOrientation As esriArcOrientation)
    End Interface

    Public Interface IPath
        Inherits ICurve
    End Interface

    Public Interface IRing
        Inherits IPath
        Sub Close()
    End Interface

    Public Interface IPolycurve
        Inherits ICurve
        Sub Generalize(maxAllowableOffset As Double)
    End Interface

    Public Interface IPolycurve2
        Inherits IPolycurve
        Function SplitAtPoints(splitPoints As IEnumVertex, projectOnto As Boolean, createParts As Boolean, cutoffDistance As Double) As IEnumSplitPoint
    End Interface

    Public Interface IPolyline
        Inherits IPolycurve
        Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, ByRef outPoint As IPoint,
                                  ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean)
    End Interface

    Public Interface IPolyline2
        Inherits IPolyline
    End Interface

    Public Interface IPolygon
        Inherits IPolycurve
        Sub Close()
    End Interface

    Public Interface IPolygon2
        Inherits IPolygon
    End Interface

    Public Interface IPolygon3
        Inherits IPolygon2
    End Interface

    Public Interface IPolygon4
        Inherits IPolygon3
        ReadOnly Property ExteriorRingBag As IGeometryBag
    End Interface

    Public Interface IMultipoint
        Inherits IGeometry
    End Interface

    Public Interface IGeometryBag
        Inherits IGeometry
    End Interface

    Public Interface IEnumGeometry
        Function [Next]() As IGeometry
        Sub Reset()
    End Interface

    Public Interface IEnumVertex
        Sub [Next](ByRef outVertex As IPoint, ByRef partIndex As Integer, ByRef vertexIndex As Integer)
        Sub Reset()
    End Interface

    Public Interface IEnumSplitPoint
        Inherits IEnumVertex
        ReadOnly Property SplitHappened As Boolean
    End Interface

    Public Interface IPointCollection
        Sub AddPoint(inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
        Sub AddPointCollection(newPoints As IPointCollection)
        ReadOnly Property EnumVertices As IEnumVertex
        ReadOnly Property Point(i As Integer) As IPoint
        ReadOnly Property PointCount As Integer
        Sub QueryPoint(i As Integer, outPoint As IPoint)
        Sub RemovePoints(index As Integer, count As Integer)
        Sub UpdatePoint(i As Integer, p As IPoint)
    End Interface

    ''' <summary>
    ''' IPointCollection2, 3 and 4 add no members here, unlike the host, where IPointCollection4
    ''' adds the WKS-based point methods. Through this stub they only expose what IPointCollection
    ''' declares.
    ''' </summary>
    Public Interface IPointCollection2
        Inherits IPointCollection
    End Interface

    Public Interface IPointCollection3
        Inherits IPointCollection2
    End Interface

    Public Interface IPointCollection4
        Inherits IPointCollection3
    End Interface

    Public Interface IGeometryCollection
        Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
        ReadOnly Property Geometry(index As Integer) As IGeometry
        ReadOnly Property GeometryCount As Integer
        Sub InsertGeometryCollection(index As Integer, newGeometries As IGeometryCollection)
        Sub RemoveGeometries(index As Integer, count As Integer)
    End Interface

    Public Interface ISegmentCollection
        Sub AddSegment(inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
        ReadOnly Property Segment(i As Integer) As ISegment
        ReadOnly Property SegmentCount As Integer
    End Interface

    Public Interface ITopologicalOperator
        Function Buffer(distance As Double) As IGeometry
        Function Intersect(other As IGeometry, resultDimension As esriGeometryDimension) As IGeometry
        Function Union(other As IGeometry) As IGeometry
        Function Difference(other As IGeometry) As IGeometry
        Sub Simplify()
        ReadOnly Property IsKnownSimple As Boolean
    End Interface

    ''' <summary>
    ''' ITopologicalOperator2 to 5 add nothing here. The host's later versions declare further
    ''' members, so only the base operator's members can be called through these interfaces in this
    ''' stub.
    ''' </summary>
    Public Interface ITopologicalOperator2
        Inherits ITopologicalOperator
    End Interface

    Public Interface ITopologicalOperator3
        Inherits ITopologicalOperator2
    End Interface

    Public Interface ITopologicalOperator4
        Inherits ITopologicalOperator3
    End Interface

    Public Interface ITopologicalOperator5
        Inherits ITopologicalOperator4
    End Interface

    Public Interface IRelationalOperator
        Function Disjoint(other As IGeometry) As Boolean
        Function Contains(other As IGeometry) As Boolean
    End Interface

    Public Interface IRelationalOperator2
        Inherits IRelationalOperator
        Function IsNear(other As IGeometry, distance As Double) As Boolean
    End Interface

    Public Interface IProximityOperator
        Function ReturnNearestPoint(p As IPoint, extension As esriSegmentExtension) As IPoint
        Function ReturnDistance(other As IGeometry) As Double
    End Interface

    Public Interface ITransform2D
        Sub Move(dx As Double, dy As Double)
        Sub Rotate(Origin As IPoint, rotationAngle As Double)
    End Interface

    Public Interface IArea
        ReadOnly Property Area As Double
        ReadOnly Property Centroid As IPoint
    End Interface

    Public Interface IConstructCircularArc
        Sub ConstructFilletRadius(s1 As ISegment, s2 As ISegment, inRadius As Double, hintPoint As IPoint)
        Sub QueryFilletRadiusRange(s1 As ISegment, s2 As ISegment, hintPoint As IPoint, ByRef minRadius As Double, ByRef maxRadius As Double)
        Sub ConstructCircle(CenterPoint As IPoint, Radius As Double, isCCW As Boolean)
    End Interface

    Public Interface IConstructLine
        Sub ConstructExtended(inLine As ILine, extensionType As esriSegmentExtension)
    End Interface

    ''' <summary>
    ''' Declares only Densify, while the host's geometry bridge offers many more bulk methods, which
    ''' this stub does not provide.
    ''' </summary>
    Public Interface IGeometryBridge
        Sub Densify(inSegment As ISegment, maxDeviation As Double, ByRef outSegments As Integer, ByRef segments As ILine())
    End Interface

    Public Interface IGeometryBridge2
        Inherits IGeometryBridge
        Sub SetWKSPoints(pointCollection As IPointCollection4, ByRef points As WKSPoint())
    End Interface

End Namespace
