' Stand-in for the host library's map (ESRI.ArcGIS.Carto IMap, IActiveView, IGraphicsContainer and the active-view
' events): the layers and graphics of the document's one map, which is also the view the host window shows.
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    <Flags>
    Public Enum esriViewDrawPhase
        esriNoPhases = 0
        esriViewBackground = 1
        esriViewGeography = 2
        esriViewGeoSelection = 4
        esriViewGraphics = 8
        esriViewGraphicSelection = 16
        esriViewForeground = 32
        esriAllPhases = 63
    End Enum

    ''' <summary>
    ''' IMap here has only these members; the ArcObjects interface also has MapUnits, MapScale,
    ''' ClearLayers, MoveLayer, SelectByShape and SelectFeature, among many others.
    ''' </summary>
    Public Interface IMap
        Property Name As String
        ReadOnly Property LayerCount As Integer
        ReadOnly Property Layer(ByVal index As Integer) As ILayer
        Sub AddLayer(ByVal layer As ILayer)
        Sub DeleteLayer(ByVal layer As ILayer)
        Sub ClearSelection()
        ''' <summary>The map's coordinate system: that of the first layer added that has one, unless set.</summary>
        Property SpatialReference As ISpatialReference
    End Interface

    ''' <summary>
    ''' No FullExtent, ExtentStack, Output, Activate or Deactivate here, which the ArcObjects
    ''' IActiveView also has.
    ''' </summary>
    Public Interface IActiveView
        ReadOnly Property FocusMap As IMap
        ReadOnly Property ScreenDisplay As IScreenDisplay
        ReadOnly Property GraphicsContainer As IGraphicsContainer
        ''' <summary>The map rectangle the window shows.</summary>
        Property Extent As IEnvelope
        Sub Refresh()
        Sub PartialRefresh(ByVal phase As esriViewDrawPhase, ByVal data As Object, ByVal envelope As IEnvelope)
    End Interface

    ''' <summary>
    ''' No UpdateElement, BringToFront, SendToBack or LocateElements here, which the ArcObjects
    ''' IGraphicsContainer also has.
    ''' </summary>
    Public Interface IGraphicsContainer
        Sub AddElement(ByVal element As IElement, ByVal zorder As Integer)
        Sub DeleteElement(ByVal element As IElement)
        Sub DeleteAllElements()
        ''' <summary>Starts the walk of Next over the elements from the first one.</summary>
        Sub Reset()
        ''' <summary>The next element of the walk, Nothing after the last.</summary>
        Function [Next]() As IElement
    End Interface

    Public Delegate Sub IActiveViewEvents_AfterDrawEventHandler(ByVal Display As IDisplay, ByVal phase As esriViewDrawPhase)
    Public Delegate Sub IActiveViewEvents_AfterItemDrawEventHandler(ByVal Index As Short, ByVal Display As IDisplay, ByVal phase As esriDrawPhase)
    Public Delegate Sub IActiveViewEvents_ContentsChangedEventHandler()
    Public Delegate Sub IActiveViewEvents_ContentsClearedEventHandler()
    Public Delegate Sub IActiveViewEvents_FocusMapChangedEventHandler()
    Public Delegate Sub IActiveViewEvents_ItemAddedEventHandler(ByVal Item As Object)
    Public Delegate Sub IActiveViewEvents_ItemDeletedEventHandler(ByVal Item As Object)
    Public Delegate Sub IActiveViewEvents_ItemReorderedEventHandler(ByVal Item As Object, ByVal toIndex As Integer)
    Public Delegate Sub IActiveViewEvents_SelectionChangedEventHandler()
    Public Delegate Sub IActiveViewEvents_SpatialReferenceChangedEventHandler()
    Public Delegate Sub IActiveViewEvents_ViewRefreshedEventHandler(ByVal view As IActiveView, ByVal phase As esriViewDrawPhase, ByVal data As Object, ByVal envelope As IEnvelope)

    Public Interface IActiveViewEvents_Event
        Event AfterDraw As IActiveViewEvents_AfterDrawEventHandler
        Event AfterItemDraw As IActiveViewEvents_AfterItemDrawEventHandler
        Event ContentsChanged As IActiveViewEvents_ContentsChangedEventHandler
        Event ContentsCleared As IActiveViewEvents_ContentsClearedEventHandler
        Event FocusMapChanged As IActiveViewEvents_FocusMapChangedEventHandler
        Event ItemAdded As IActiveViewEvents_ItemAddedEventHandler
        Event ItemDeleted As IActiveViewEvents_ItemDeletedEventHandler
        Event ItemReordered As IActiveViewEvents_ItemReorderedEventHandler
        Event SelectionChanged As IActiveViewEvents_SelectionChangedEventHandler
        Event SpatialReferenceChanged As IActiveViewEvents_SpatialReferenceChangedEventHandler
        Event ViewRefreshed As IActiveViewEvents_ViewRefreshedEventHandler
    End Interface

    ''' <summary>The document's map: layers (first is drawn on top), graphics, and the display of the host window.</summary>
    Public Class Map
        Implements IMap, IActiveView, IGraphicsContainer, IActiveViewEvents_Event

        Private ReadOnly m_layers As New List(Of ILayer)
        Private ReadOnly m_tables As New List(Of ITable)
        Private ReadOnly m_elements As New List(Of IElement)
        Private ReadOnly m_display As New AppDisplay()
        Private m_walk As Integer

        Public Property Name As String = "Layers" Implements IMap.Name

        ''' <summary>
        ''' Setting this raises no SpatialReferenceChanged event here, though ArcObjects fires it
        ''' when the map's spatial reference changes.
        ''' </summary>
        Public Property SpatialReference As ISpatialReference Implements IMap.SpatialReference

        Public ReadOnly Property AppDisplay As AppDisplay
            Get
                Return m_display
            End Get
        End Property

        Public ReadOnly Property LayerCount As Integer Implements IMap.LayerCount
            Get
                Return m_layers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(ByVal index As Integer) As ILayer Implements IMap.Layer
            Get
                Return m_layers(index)
            End Get
        End Property

        ''' <summary>Adds the layer on top of the others.</summary>
        Public Sub AddLayer(ByVal layer As ILayer) Implements IMap.AddLayer
            If layer Is Nothing Then Throw New ArgumentNullException(NameOf(layer))
            m_layers.Insert(0, layer)
            Dim fl As IFeatureLayer = TryCast(layer, IFeatureLayer)
            ' Only a feature layer whose class is a geodataset sets it here; in ArcObjects the
            ' first layer added that has a spatial reference sets it, a raster layer included.
            If SpatialReference Is Nothing AndAlso fl IsNot Nothing AndAlso TypeOf fl.FeatureClass Is IGeoDataset Then
                SpatialReference = CType(fl.FeatureClass, IGeoDataset).SpatialReference
            End If
            RaiseEvent ItemAdded(layer)
            RaiseEvent ContentsChanged()
            m_display.Invalidate()
        End Sub

        Public Sub DeleteLayer(ByVal layer As ILayer) Implements IMap.DeleteLayer
            If m_layers.Remove(layer) Then
                RaiseEvent ItemDeleted(layer)
                RaiseEvent ContentsChanged()
                m_display.Invalidate()
            End If
        End Sub

        ''' <summary>The stand-alone tables of the map (tables of the geodatabase without shapes).</summary>
        Public ReadOnly Property StandaloneTables As IList(Of ITable)
            Get
                Return m_tables
            End Get
        End Property

        ''' <summary>Every feature layer of the map, those inside group layers included, top first.</summary>
        Public Function FeatureLayers() As List(Of IFeatureLayer)
            Dim all As New List(Of IFeatureLayer)
            For Each l As ILayer In m_layers
                CollectFeatureLayers(l, all)
            Next
            Return all
        End Function

        Private Shared Sub CollectFeatureLayers(ByVal l As ILayer, ByVal all As List(Of IFeatureLayer))
            If TypeOf l Is IFeatureLayer Then all.Add(CType(l, IFeatureLayer))
            Dim composite As ICompositeLayer = TryCast(l, ICompositeLayer)
            If composite IsNot Nothing Then
                For i As Integer = 0 To composite.Count - 1
                    CollectFeatureLayers(composite.Layer(i), all)
                Next
            End If
        End Sub

        Public Sub ClearSelection() Implements IMap.ClearSelection
            For Each fl As IFeatureLayer In FeatureLayers()
                Dim sel As IFeatureSelection = TryCast(fl, IFeatureSelection)
                If sel IsNot Nothing Then sel.Clear()
            Next
            RaiseSelectionChanged()
        End Sub

        Public Sub RaiseSelectionChanged()
            RaiseEvent SelectionChanged()
            m_display.Invalidate()
        End Sub

        Public ReadOnly Property FocusMap As IMap Implements IActiveView.FocusMap
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property ScreenDisplay As IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Return m_display
            End Get
        End Property

        Public ReadOnly Property GraphicsContainer As IGraphicsContainer Implements IActiveView.GraphicsContainer
            Get
                Return Me
            End Get
        End Property

        Public Property Extent As IEnvelope Implements IActiveView.Extent
            Get
                Return m_display.DisplayTransformation.VisibleBounds
            End Get
            Set(value As IEnvelope)
                m_display.DisplayTransformation.VisibleBounds = value
                ' The window is redrawn at once here; in ArcObjects a new extent shows only after
                ' Refresh or PartialRefresh.
                m_display.Invalidate()
            End Set
        End Property

        Public Sub Refresh() Implements IActiveView.Refresh
            RaiseEvent ViewRefreshed(Me, esriViewDrawPhase.esriAllPhases, Nothing, Nothing)
            m_display.Invalidate()
        End Sub

        Public Sub PartialRefresh(ByVal phase As esriViewDrawPhase, ByVal data As Object, ByVal envelope As IEnvelope) Implements IActiveView.PartialRefresh
            RaiseEvent ViewRefreshed(Me, phase, data, envelope)
            ' The whole window is invalidated whatever the phase and envelope, whereas ArcObjects
            ' redraws only the given phase within the envelope.
            m_display.Invalidate()
        End Sub

        ''' <summary>Called by the host after it has drawn the view.</summary>
        Public Sub RaiseAfterDraw(ByVal phase As esriViewDrawPhase)
            RaiseEvent AfterDraw(m_display, phase)
        End Sub

        ''' <summary>The graphics, bottom first.</summary>
        Public ReadOnly Property Elements As IList(Of IElement)
            Get
                Return m_elements.AsReadOnly()
            End Get
        End Property

        ''' <summary>zorder 0 puts the element on top.</summary>
        Public Sub AddElement(ByVal element As IElement, ByVal zorder As Integer) Implements IGraphicsContainer.AddElement
            If element Is Nothing Then Exit Sub
            m_elements.Add(element)
            RaiseEvent ItemAdded(element)
        End Sub

        Public Sub DeleteElement(ByVal element As IElement) Implements IGraphicsContainer.DeleteElement
            Dim i As Integer = m_elements.IndexOf(element)
            If i < 0 Then Exit Sub
            m_elements.RemoveAt(i)
            If i < m_walk Then m_walk -= 1
            RaiseEvent ItemDeleted(element)
        End Sub

        Public Sub DeleteAllElements() Implements IGraphicsContainer.DeleteAllElements
            m_elements.Clear()
            m_walk = 0
        End Sub

        Public Sub Reset() Implements IGraphicsContainer.Reset
            m_walk = 0
        End Sub

        Public Function [Next]() As IElement Implements IGraphicsContainer.Next
            If m_walk >= m_elements.Count Then Return Nothing
            m_walk += 1
            Return m_elements(m_walk - 1)
        End Function

        Public Event AfterDraw As IActiveViewEvents_AfterDrawEventHandler Implements IActiveViewEvents_Event.AfterDraw
        ''' <summary>
        ''' AfterItemDraw, ContentsCleared, FocusMapChanged, ItemReordered and
        ''' SpatialReferenceChanged are never raised by this class, unlike in ArcObjects.
        ''' </summary>
        Public Event AfterItemDraw As IActiveViewEvents_AfterItemDrawEventHandler Implements IActiveViewEvents_Event.AfterItemDraw
        Public Event ContentsChanged As IActiveViewEvents_ContentsChangedEventHandler Implements IActiveViewEvents_Event.ContentsChanged
        Public Event ContentsCleared As IActiveViewEvents_ContentsClearedEventHandler Implements IActiveViewEvents_Event.ContentsCleared
        Public Event FocusMapChanged As IActiveViewEvents_FocusMapChangedEventHandler Implements IActiveViewEvents_Event.FocusMapChanged
        Public Event ItemAdded As IActiveViewEvents_ItemAddedEventHandler Implements IActiveViewEvents_Event.ItemAdded
        Public Event ItemDeleted As IActiveViewEvents_ItemDeletedEventHandler Implements IActiveViewEvents_Event.ItemDeleted
        Public Event ItemReordered As IActiveViewEvents_ItemReorderedEventHandler Implements IActiveViewEvents_Event.ItemReordered
        Public Event SelectionChanged As IActiveViewEvents_SelectionChangedEventHandler Implements IActiveViewEvents_Event.SelectionChanged
        Public Event SpatialReferenceChanged As IActiveViewEvents_SpatialReferenceChangedEventHandler Implements IActiveViewEvents_Event.SpatialReferenceChanged
        Public Event ViewRefreshed As IActiveViewEvents_ViewRefreshedEventHandler Implements IActiveViewEvents_Event.ViewRefreshed
    End Class

End Namespace
