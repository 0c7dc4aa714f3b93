' Stand-in for the host library's graphic elements (ESRI.ArcGIS.Carto IElement and the circle, line, marker,
' polygon and text elements): a geometry, a name and a symbol, kept in the map's graphics container.
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    Public Interface IElement
        ''' <summary>
        ''' IElement here has only Geometry; the ArcObjects interface also has Draw, HitTest,
        ''' QueryBounds, QueryOutline, Locked and SelectionTracker, among others.
        ''' </summary>
        Property Geometry As IGeometry
    End Interface

    Public Interface IElementProperties
        Property Name As String
    End Interface

    Public Interface ILineElement
        Property Symbol As ILineSymbol
    End Interface

    Public Interface IMarkerElement
        Property Symbol As IMarkerSymbol
    End Interface

    Public Interface IFillShapeElement
        Property Symbol As IFillSymbol
    End Interface

    Public Interface ITextElement
        ''' <summary>
        ''' Only Text here; the ArcObjects ITextElement also carries a text Symbol and ScaleText.
        ''' </summary>
        Property Text As String
    End Interface

    ''' <summary>What every element has: its geometry and its name.</summary>
    Public MustInherit Class GraphicElementBase
        Implements IElement, IElementProperties

        Public Property Geometry As IGeometry Implements IElement.Geometry
        Public Property Name As String = "" Implements IElementProperties.Name
    End Class

    Public Class LineElement
        Inherits GraphicElementBase
        Implements ILineElement

        Public Property Symbol As ILineSymbol = New SimpleLineSymbolClass() Implements ILineElement.Symbol
    End Class

    Public Class LineElementClass
        Inherits LineElement
    End Class

    Public Class MarkerElement
        Inherits GraphicElementBase
        Implements IMarkerElement

        Public Property Symbol As IMarkerSymbol = New SimpleMarkerSymbolClass() Implements IMarkerElement.Symbol
    End Class

    Public Class MarkerElementClass
        Inherits MarkerElement
    End Class

    Public Class PolygonElement
        Inherits GraphicElementBase
        Implements IFillShapeElement

        Public Property Symbol As IFillSymbol = New SimpleFillSymbolClass() Implements IFillShapeElement.Symbol
    End Class

    Public Class PolygonElementClass
        Inherits PolygonElement
    End Class

    Public Class CircleElement
        Inherits PolygonElement
    End Class

    Public Class CircleElementClass
        Inherits CircleElement
    End Class

    Public Class TextElement
        Inherits GraphicElementBase
        Implements ITextElement

        Public Property Text As String = "" Implements ITextElement.Text
    End Class

    Public Class TextElementClass
        Inherits TextElement
    End Class

End Namespace
