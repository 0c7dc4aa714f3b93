' Stand-in for the host library's marker and fill symbols (ESRI.ArcGIS.Display): colour, size and outline, which
' the host window uses to draw the graphics of the map.

Namespace ESRI.ArcGIS.Display

    Public Interface IMarkerSymbol
        Property Color As IColor
        Property Size As Double
    End Interface

    Public Interface ISimpleMarkerSymbol
        Inherits IMarkerSymbol
    End Interface

    Public Class SimpleMarkerSymbolClass
        Implements ISimpleMarkerSymbol, ISymbol

        Public Property Color As IColor = New RgbColorClass() Implements IMarkerSymbol.Color
        Public Property Size As Double = 8 Implements IMarkerSymbol.Size
    End Class

    Public Interface IFillSymbol
        Property Color As IColor
        Property Outline As ILineSymbol
    End Interface

    Public Interface ISimpleFillSymbol
        Inherits IFillSymbol
    End Interface

    Public Class SimpleFillSymbolClass
        Implements ISimpleFillSymbol, ISymbol

        Public Property Color As IColor = New RgbColorClass() Implements IFillSymbol.Color
        Public Property Outline As ILineSymbol = New SimpleLineSymbolClass() Implements IFillSymbol.Outline
    End Class

End Namespace
