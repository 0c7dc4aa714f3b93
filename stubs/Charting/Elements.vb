' Stand-in for the charting library of the forms (System.Windows.Forms.DataVisualization.Charting): the chart elements
' (areas, axes, series, points, legends) with the members the forms set and read; Chart.vb paints them.
Imports System.Collections.ObjectModel
Imports System.Drawing

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Point = 0
        FastPoint = 1
        Line = 3
        Spline = 4
        Area = 13
        Column = 10
    End Enum

    Public Enum ChartValueType
        Auto = 0
        [Double] = 1
        Int64 = 5
        [String] = 9
    End Enum

    Public Enum AxisType
        Primary = 0
        Secondary = 1
    End Enum

    Public Enum AxisEnabled
        Auto = 0
        [True] = 1
        [False] = 2
    End Enum

    <Flags>
    Public Enum AreaAlignmentOrientations
        None = 0
        Vertical = 1
        Horizontal = 2
    End Enum

    Public Enum ChartColorPalette
        None = 0
        Bright = 1
        Pastel = 8
    End Enum

    Public Enum Docking
        Top = 0
        Right = 1
        Bottom = 2
        Left = 3
    End Enum

    Public Enum LegendStyle
        Column = 0
        Row = 1
        Table = 2
    End Enum

    Public Enum LegendItemOrder
        Auto = 0
        ReversedSeriesOrder = 1
        SameAsSeriesOrder = 2
    End Enum

    Public Enum MarkerStyle
        None = 0
        Square = 1
        Circle = 2
    End Enum

    Public Enum DateTimeIntervalType
        Auto = 0
        Number = 1
    End Enum

    Public Enum IntervalAutoMode
        FixedCount = 0
        VariableCount = 1
    End Enum

    <Flags>
    Public Enum LabelAutoFitStyles
        None = 0
        DecreaseFont = 2
        LabelsAngleStep30 = 16
        LabelsAngleStep45 = 8
        WordWrap = 64
    End Enum

    Public Enum LabelOutsidePlotAreaStyle
        Yes = 0
        No = 1
        [Partial] = 2
    End Enum

    ''' <summary>An element of the chart that has a name, kept in a collection of the chart.</summary>
    Public MustInherit Class ChartNamedElement
        Friend Owner As Chart
        Public Property Name As String = ""

        Friend Sub Changed()
            If Owner IsNot Nothing Then Owner.Invalidate()
        End Sub
    End Class

    ''' <summary>Chart areas, series or legends, reachable by index or by name.</summary>
    Public Class ChartNamedElementCollection(Of T As ChartNamedElement)
        Inherits Collection(Of T)

        Private ReadOnly _owner As Chart

        Friend Sub New(owner As Chart)
            _owner = owner
        End Sub

        Default Public Overloads Property Item(name As String) As T
            Get
                Dim i As Integer = IndexOf(name)
                If i < 0 Then Throw New ArgumentException("No element named '" & name & "'.")
                Return Me(i)
            End Get
            Set(value As T)
                Dim i As Integer = IndexOf(name)
                If i < 0 Then Add(value) Else Me(i) = value
            End Set
        End Property

        Public Overloads Function IndexOf(name As String) As Integer
            For i As Integer = 0 To Count - 1
                If String.Equals(Me(i).Name, name, StringComparison.Ordinal) Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Unlike the library, whose collection throws an ArgumentException when an element with
        ''' the same name is already present, this stub accepts duplicate names, and IndexOf then
        ''' only ever finds the first of them.
        ''' </summary>
        Protected Overrides Sub InsertItem(index As Integer, item As T)
            item.Owner = _owner
            MyBase.InsertItem(index, item)
            _owner.Invalidate()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            item.Owner = _owner
            MyBase.SetItem(index, item)
            _owner.Invalidate()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _owner.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _owner.Invalidate()
        End Sub
    End Class

    Public Class ChartAreaCollection
        Inherits ChartNamedElementCollection(Of ChartArea)
        Friend Sub New(owner As Chart)
            MyBase.New(owner)
        End Sub
    End Class

    Public Class SeriesCollection
        Inherits ChartNamedElementCollection(Of Series)
        Friend Sub New(owner As Chart)
            MyBase.New(owner)
        End Sub
    End Class

    Public Class LegendCollection
        Inherits ChartNamedElementCollection(Of Legend)
        Friend Sub New(owner As Chart)
            MyBase.New(owner)
        End Sub
    End Class

    ''' <summary>Where an area sits in the chart, in percent of the chart's size (used when Auto is False).</summary>
    Public Class ElementPosition
        Public Property Auto As Boolean = True
        Public Property X As Single
        Public Property Y As Single
        Public Property Width As Single
        Public Property Height As Single
    End Class

    ''' <summary>The selection cursor of an area's axis (kept, not drawn).</summary>
    Public Class Cursor
        Public Property AutoScroll As Boolean = True
        Public Property Interval As Double = 1
        Public Property IsUserEnabled As Boolean
        Public Property IsUserSelectionEnabled As Boolean
    End Class

    Public Class ChartArea
        Inherits ChartNamedElement

        Private _visible As Boolean = True

        Public Sub New()
            AxisX = New Axis()
            AxisY = New Axis()
            AxisX2 = New Axis()
            AxisY2 = New Axis()
            AxisX2.MajorGrid.Enabled = False
            AxisY2.MajorGrid.Enabled = False
        End Sub

        Public Property AxisX As Axis
        Public Property AxisY As Axis
        Public Property AxisX2 As Axis
        Public Property AxisY2 As Axis
        Public Property AlignmentOrientation As AreaAlignmentOrientations = AreaAlignmentOrientations.Vertical
        Public Property BackColor As Color = Color.Empty
        Public Property BorderColor As Color = Color.Black
        Public Property ShadowOffset As Integer
        Public Property CursorX As New Cursor()
        Public Property Position As New ElementPosition()

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Changed()
            End Set
        End Property
    End Class

    Public Class LabelStyle
        Public Property Font As Font
        Public Property Format As String = ""
        Public Property IsEndLabelVisible As Boolean = True
        Public Property TruncatedLabels As Boolean
    End Class

    Public Class Grid
        Public Property Enabled As Boolean = True
        Public Property Interval As Double
        Public Property IntervalType As DateTimeIntervalType = DateTimeIntervalType.Auto
        Public Property LineColor As Color = Color.Black
    End Class

    Public Class TickMark
        Inherits Grid
        Public Property Size As Single = 1
    End Class

    Public Class AxisScaleView
        Public Property SmallScrollMinSize As Double = 1
    End Class

    ''' <summary>An axis of an area: range (Minimum/Maximum, NaN = from the data), interval, grid, labels, title.</summary>
    Public Class Axis
        Public Sub New()
            MinorGrid.Enabled = False
            MinorTickMark.Enabled = False
        End Sub

        Public Property Enabled As AxisEnabled = AxisEnabled.Auto
        Public Property Minimum As Double = Double.NaN
        Public Property Maximum As Double = Double.NaN
        Public Property Interval As Double
        Public Property IntervalAutoMode As IntervalAutoMode = IntervalAutoMode.FixedCount
        Public Property IsLabelAutoFit As Boolean = True
        Public Property LabelAutoFitMaxFontSize As Integer = 10
        Public Property LabelAutoFitStyle As LabelAutoFitStyles
        Public Property LabelStyle As New LabelStyle()
        Public Property MajorGrid As New Grid()
        Public Property MinorGrid As New Grid()
        Public Property MajorTickMark As New TickMark()
        Public Property MinorTickMark As New TickMark()
        Public Property ScaleView As New AxisScaleView()
        Public Property Title As String = ""
        Public Property TitleFont As Font
    End Class

    Public Class SmartLabelStyle
        Public Property AllowOutsidePlotArea As LabelOutsidePlotAreaStyle = LabelOutsidePlotAreaStyle.Partial
    End Class

    Public Class Legend
        Inherits ChartNamedElement
        Public Property Alignment As StringAlignment = StringAlignment.Near
        Public Property AutoFitMinFontSize As Integer = 7
        Public Property DockedToChartArea As String = "NotSet"
        Public Property Docking As Docking = Docking.Right
        Public Property Font As Font
        Public Property IsDockedInsideChartArea As Boolean = True
        Public Property IsEquallySpacedItems As Boolean
        Public Property IsTextAutoFit As Boolean = True
        Public Property LegendItemOrder As LegendItemOrder = LegendItemOrder.Auto
        Public Property LegendStyle As LegendStyle = LegendStyle.Table
        Public Property ShadowOffset As Integer
        Public Property TitleAlignment As StringAlignment = StringAlignment.Center
        Public Property TitleFont As Font
    End Class

    ''' <summary>One point of a series: X value (or its text label), Y values, own colour and label.</summary>
    Public Class DataPoint
        Friend Owner As Series
        Private _label As String = ""
        Private _color As Color = Color.Empty

        Public Property XValue As Double
        Public Property YValues As Double() = {0.0}
        Public Property AxisLabel As String = ""
        Public Property ToolTip As String = ""

        Public Property Label As String
            Get
                Return _label
            End Get
            Set(value As String)
                _label = If(value, "")
                If Owner IsNot Nothing Then Owner.Changed()
            End Set
        End Property

        Public Property Color As Color
            Get
                Return _color
            End Get
            Set(value As Color)
                _color = value
                If Owner IsNot Nothing Then Owner.Changed()
            End Set
        End Property
    End Class

    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)

        Private ReadOnly _series As Series

        Friend Sub New(series As Series)
            _series = series
        End Sub

        ''' <summary>Adds a point; a text X becomes the point's axis label and the point is placed by its index.</summary>
        Public Function AddXY(xValue As Object, yValue As Object) As Integer
            Dim p As New DataPoint()
            If TypeOf xValue Is String Then
                p.AxisLabel = CStr(xValue)
            ElseIf TypeOf xValue Is DateTime Then
                p.XValue = CDate(xValue).ToOADate()
            ElseIf xValue IsNot Nothing AndAlso Not IsDBNull(xValue) Then
                p.XValue = Convert.ToDouble(xValue)
            End If
            If yValue IsNot Nothing AndAlso Not IsDBNull(yValue) Then
                p.YValues = {Convert.ToDouble(yValue)}
            End If
            Add(p)
            Return Count - 1
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As DataPoint)
            item.Owner = _series
            MyBase.InsertItem(index, item)
            _series.Changed()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As DataPoint)
            item.Owner = _series
            MyBase.SetItem(index, item)
            _series.Changed()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _series.Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _series.Changed()
        End Sub
    End Class

    Public Class Series
        Inherits ChartNamedElement

        Public Sub New()
            Points = New DataPointCollection(Me)
        End Sub

        Public ReadOnly Property Points As DataPointCollection
        ''' <summary>
        ''' Setting these auto-properties does not repaint the chart in this stub, unlike the
        ''' library, where changing a series property invalidates the chart. Only changes to the
        ''' Points collection, a point's Label or Color, and ChartArea.Visible trigger a repaint
        ''' here.
        ''' </summary>
        Public Property ChartArea As String = ""
        Public Property ChartType As SeriesChartType = SeriesChartType.Column
        Public Property Color As Color = Color.Empty
        Public Property BorderWidth As Integer = 1
        Public Property Font As Font
        Public Property Label As String = ""
        Public Property LabelToolTip As String = ""
        Public Property ToolTip As String = ""
        Public Property Legend As String = ""
        Public Property LegendText As String = ""
        Public Property IsVisibleInLegend As Boolean = True
        Public Property MarkerStyle As MarkerStyle = MarkerStyle.None
        Public Property MarkerSize As Integer = 5
        Public Property MarkerColor As Color = Color.Empty
        Public Property MarkerBorderColor As Color = Color.Empty
        Public Property MarkerBorderWidth As Integer = 1
        Public Property MarkerImageTransparentColor As Color = Color.Empty
        Public Property BackImageTransparentColor As Color = Color.Empty
        Public Property ShadowColor As Color = Color.FromArgb(128, 0, 0, 0)
        Public Property ShadowOffset As Integer
        Public Property SmartLabelStyle As New SmartLabelStyle()
        Public Property XValueType As ChartValueType = ChartValueType.Auto
        Public Property YValueType As ChartValueType = ChartValueType.Auto
        Public Property YAxisType As AxisType = AxisType.Primary
    End Class

    ''' <summary>What HitTest found: the series and the index of the point under the mouse (-1 when none).</summary>
    Public Class HitTestResult
        Public Property Series As Series
        Public Property PointIndex As Integer = -1
    End Class

End Namespace
