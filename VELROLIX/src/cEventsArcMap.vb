' Holds handler delegates and handler methods for ArcMap active-view and document events. Most
' handlers only report their event in a modal message box, so each event waits until the box is
' dismissed. RemoveActiveViewEvents detaches the stored delegates from a map. RemoveHandler only
' detaches a delegate equal to one added earlier, and a field still Nothing removes nothing. With
' Option Strict Off, assignments between unrelated interfaces compile as runtime casts that throw
' InvalidCastException if the object lacks the target interface.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display

Public Class cEventsArcMap

    ''' <summary>
    ''' Each IActiveViewEvents event has one stored delegate, so RemoveActiveViewEvents can pass the
    ''' same instances to RemoveHandler.
    ''' </summary>
    Private m_ActiveViewEventsAfterDraw As IActiveViewEvents_AfterDrawEventHandler
    Private m_ActiveViewEventsAfterItemDraw As IActiveViewEvents_AfterItemDrawEventHandler
    Private m_ActiveViewEventsContentsChanged As IActiveViewEvents_ContentsChangedEventHandler
    Private m_ActiveViewEventsContentsCleared As IActiveViewEvents_ContentsClearedEventHandler
    Private m_ActiveViewEventsFocusMapChanged As IActiveViewEvents_FocusMapChangedEventHandler
    Private m_ActiveViewEventsItemAdded As IActiveViewEvents_ItemAddedEventHandler
    Private m_ActiveViewEventsItemDeleted As IActiveViewEvents_ItemDeletedEventHandler
    Private m_ActiveViewEventsItemReordered As IActiveViewEvents_ItemReorderedEventHandler
    Private m_ActiveViewEventsSelectionChanged As IActiveViewEvents_SelectionChangedEventHandler
    Private m_ActiveViewEventsSpatialReferenceChanged As IActiveViewEvents_SpatialReferenceChangedEventHandler
    Private m_ActiveViewEventsViewRefreshed As IActiveViewEvents_ViewRefreshedEventHandler
    Private m_Acive As IActiveViewEvents_Event
    ''' <summary>
    ''' Event source that OnNewDocument and OnOpenDocument read back as an IDocument.
    ''' </summary>
    Private m_docEvents As IDocumentEvents_Event
    Private m_proba As IDataWindowEvents_Event

    ''' <summary>
    ''' Casts the application to its data window events interface at runtime. This relies on Option
    ''' Strict Off.
    ''' </summary>
    Public Sub SetUpDataWindowEvents(ByVal myApp As IApplication)
        m_proba = myApp
    End Sub


    Private Sub OnActiveViewChange()
        MessageBox.Show("ha canviat la vista del document")
    End Sub

    ''' <summary>
    ''' Obtains the document by casting m_docEvents to IDocument. The cast fails at runtime if that
    ''' object does not implement IDocument.
    ''' </summary>
    Private Sub OnNewDocument()
        Dim pDoc As IDocument

        pDoc = m_docEvents

    End Sub

    Private Sub OnOpenDocument()
        Dim pDoc As IDocument

        pDoc = m_docEvents
        MsgBox("se está abriendo documento", vbOKOnly)

    End Sub

    Public Sub RemoveActiveViewEvents(ByVal map As IMap)
        Dim activeViewEvents_Event As IActiveViewEvents_Event
        ' A Nothing map returns early, before any cast or RemoveHandler call.
        If map Is Nothing Then Exit Sub

        ' TryCast yields Nothing instead of throwing when the map does not expose the active view
        ' event interface.
        activeViewEvents_Event = TryCast(map, IActiveViewEvents_Event)
        RemoveHandler activeViewEvents_Event.AfterDraw, m_ActiveViewEventsAfterDraw
        RemoveHandler activeViewEvents_Event.AfterItemDraw, m_ActiveViewEventsAfterItemDraw
        RemoveHandler activeViewEvents_Event.ContentsChanged, m_ActiveViewEventsContentsChanged
        RemoveHandler activeViewEvents_Event.ContentsCleared, m_ActiveViewEventsContentsCleared
        RemoveHandler activeViewEvents_Event.FocusMapChanged, m_ActiveViewEventsFocusMapChanged
        RemoveHandler activeViewEvents_Event.ItemAdded, m_ActiveViewEventsItemAdded
        RemoveHandler activeViewEvents_Event.ItemDeleted, m_ActiveViewEventsItemDeleted
        RemoveHandler activeViewEvents_Event.ItemReordered, m_ActiveViewEventsItemReordered
        RemoveHandler activeViewEvents_Event.SelectionChanged, m_ActiveViewEventsSelectionChanged
        RemoveHandler activeViewEvents_Event.SpatialReferenceChanged, m_ActiveViewEventsSpatialReferenceChanged
        RemoveHandler activeViewEvents_Event.ViewRefreshed, m_ActiveViewEventsViewRefreshed
    End Sub

    ''' <summary>
    ''' The parameter list matches the AfterDraw delegate, so this method can be bound to that
    ''' event. The body does nothing.
    ''' </summary>
    Private Sub OnActiveViewEventsAfterDraw(ByVal display As ESRI.ArcGIS.Display.IDisplay, ByVal phase As esriViewDrawPhase)
    End Sub
    Private Sub OnActiveViewEventsItemDraw(ByVal Index As Short, ByVal display As IDisplay, ByVal phase As esriDrawPhase)
        MessageBox.Show("ItemDraw")

    End Sub
    Private Sub OnActiveViewEventsContentsChanged()
        MessageBox.Show("s'ha canviat els continguts")

    End Sub

    Private Sub OnActiveViewEventsContentsCleared()
        MessageBox.Show("s'han netejat els continguts")

    End Sub

    Private Sub OnActiveViewEventsFocusMapChanged()
        MessageBox.Show("Ha canviat el focus map")

    End Sub

    ''' <summary>
    ''' The message appends the runtime .NET type name of the item. A COM object usually appears as
    ''' System.__ComObject rather than its ArcObjects interface.
    ''' </summary>
    Private Sub OnActiveViewEventsItemAdded(ByVal Item As Object)
        MessageBox.Show("S'ha afegit un element " + Item.GetType().ToString())

    End Sub

    Private Sub OnActiveViewEventsItemDeleted(ByVal Item As Object)
        MessageBox.Show("S'ha esborrat un element " + Item.GetType().ToString())

    End Sub

    ''' <summary>
    ''' The new position in toIndex is received but not shown.
    ''' </summary>
    Private Sub OnActiveViewEventsItemReordered(ByVal Item As Object, ByVal toIndex As Integer)
        MessageBox.Show("s'han reordenat els elements")

    End Sub

    ''' <summary>
    ''' Empty handler, so selection changes produce no message.
    ''' </summary>
    Private Sub OnActiveViewEventsSelectionChanged()

    End Sub

    Private Sub OnActiveViewEventsSpatialReferenceChanged()
        MessageBox.Show("Ha canviat la referencia espaial")

    End Sub

    ''' <summary>
    ''' The parameter list matches the ViewRefreshed delegate. The box appears on every refresh,
    ''' whatever the phase or envelope.
    ''' </summary>
    Private Sub OnActiveViewEventsViewRefreshed(ByVal view As IActiveView, ByVal phase As esriViewDrawPhase, ByVal data As Object, ByVal envelope As IEnvelope)
        MessageBox.Show("ViewRefreshed")

    End Sub

End Class
