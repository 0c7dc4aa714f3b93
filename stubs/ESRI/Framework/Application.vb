' Stand-in for the host library's application and document (ESRI.ArcGIS.Framework IApplication/IDocument and
' ESRI.ArcGIS.ArcMapUI IMxApplication/IMxDocument, their events): plain objects holding the host window, the
' status bar, the document with its focus map and the extensions, for the host stand-in (stubs/ArcMap) to drive.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Framework

    Public Interface IDocument
        ReadOnly Property Title As String
    End Interface

    ''' <summary>
    ''' The application. Display is here as well as on IMxApplication (which inherits this interface here), because
    ''' the add-in reads it from either.
    ''' </summary>
    Public Interface IApplication
        ReadOnly Property Document As IDocument
        ReadOnly Property hWnd As Integer
        Property Visible As Boolean
        ReadOnly Property StatusBar As IStatusBar
        ReadOnly Property Caption As String
        ReadOnly Property Display As IAppDisplay
        ''' <summary>The active tool (a tool object of an add-in) or Nothing; set Nothing to deactivate the tool.</summary>
        Property CurrentTool As Object
        Function FindExtensionByName(ByVal extensionName As String) As IExtension
    End Interface

End Namespace

Namespace ESRI.ArcGIS.ArcMapUI

    Public Interface IMxApplication
        Inherits ESRI.ArcGIS.Framework.IApplication
    End Interface

    Public Interface IMxDocument
        ReadOnly Property FocusMap As IMap
        ReadOnly Property ActiveView As IActiveView
        ReadOnly Property ActivatedView As IActiveView
        ''' <summary>The map position of the mouse on the map window.</summary>
        ReadOnly Property CurrentLocation As IPoint
    End Interface

    Public Delegate Sub IDocumentEvents_ActiveViewChangedEventHandler()
    Public Delegate Sub IDocumentEvents_MapsChangedEventHandler()
    Public Delegate Sub IDocumentEvents_NewDocumentEventHandler()
    Public Delegate Sub IDocumentEvents_OpenDocumentEventHandler()
    Public Delegate Sub IDocumentEvents_CloseDocumentEventHandler()

    Public Interface IDocumentEvents_Event
        Event ActiveViewChanged As IDocumentEvents_ActiveViewChangedEventHandler
        Event MapsChanged As IDocumentEvents_MapsChangedEventHandler
        Event NewDocument As IDocumentEvents_NewDocumentEventHandler
        Event OpenDocument As IDocumentEvents_OpenDocumentEventHandler
        Event CloseDocument As IDocumentEvents_CloseDocumentEventHandler
    End Interface

    ''' <summary>Events of the table (data) windows; the host stand-in has none to raise.</summary>
    Public Interface IDataWindowEvents_Event
    End Interface

    ''' <summary>The host's "select from layer" command; the add-in only imports its name.</summary>
    Public NotInheritable Class SelectFromLayerCommand
    End Class

    ''' <summary>The map document: one focus map, which is also the active (data) view.</summary>
    Public Class MxDocument
        Implements ESRI.ArcGIS.Framework.IDocument, IMxDocument, IDocumentEvents_Event

        Private ReadOnly m_map As Map
        Private m_title As String
        Private m_currentLocation As IPoint

        Public Sub New(ByVal title As String)
            m_title = title
            m_map = New Map()
        End Sub

        Public ReadOnly Property Title As String Implements ESRI.ArcGIS.Framework.IDocument.Title
            Get
                Return m_title
            End Get
        End Property

        Public ReadOnly Property FocusMap As IMap Implements IMxDocument.FocusMap
            Get
                Return m_map
            End Get
        End Property

        Public ReadOnly Property Map As Map
            Get
                Return m_map
            End Get
        End Property

        Public ReadOnly Property ActiveView As IActiveView Implements IMxDocument.ActiveView
            Get
                Return m_map
            End Get
        End Property

        Public ReadOnly Property ActivatedView As IActiveView Implements IMxDocument.ActivatedView
            Get
                Return m_map
            End Get
        End Property

        Public ReadOnly Property CurrentLocation As IPoint Implements IMxDocument.CurrentLocation
            Get
                Dim p As IPoint = New PointClass()
                If m_currentLocation Is Nothing Then p = m_map.AppDisplay.DisplayTransformation.ToMapPoint(0, 0) Else p.PutCoords(m_currentLocation.X, m_currentLocation.Y)
                ' In the map's coordinate system.
                p.SpatialReference = m_map.SpatialReference
                Return p
            End Get
        End Property

        ''' <summary>Set by the host when the mouse moves on the map window.</summary>
        Public Sub SetCurrentLocation(ByVal point As IPoint)
            m_currentLocation = point
        End Sub

        Public Event ActiveViewChanged As IDocumentEvents_ActiveViewChangedEventHandler Implements IDocumentEvents_Event.ActiveViewChanged
        Public Event MapsChanged As IDocumentEvents_MapsChangedEventHandler Implements IDocumentEvents_Event.MapsChanged
        Public Event NewDocument As IDocumentEvents_NewDocumentEventHandler Implements IDocumentEvents_Event.NewDocument
        Public Event OpenDocument As IDocumentEvents_OpenDocumentEventHandler Implements IDocumentEvents_Event.OpenDocument
        Public Event CloseDocument As IDocumentEvents_CloseDocumentEventHandler Implements IDocumentEvents_Event.CloseDocument

        Public Sub RaiseOpenDocument()
            RaiseEvent OpenDocument()
        End Sub

        Public Sub RaiseCloseDocument()
            RaiseEvent CloseDocument()
        End Sub
    End Class

    ''' <summary>The map application: its window (set by the host), status bar, document and extensions.</summary>
    Public Class MxApplication
        Implements IMxApplication, IDataWindowEvents_Event

        Private ReadOnly m_document As MxDocument
        Private ReadOnly m_statusBar As New AppStatusBar()
        Private ReadOnly m_extensions As New List(Of IExtension)
        Private ReadOnly m_snapping As SnappingEnvironment

        Public Sub New(ByVal document As MxDocument)
            m_document = document
            m_snapping = New ESRI.ArcGIS.Controls.SnappingEnvironment(document.Map)
            m_extensions.Add(m_snapping)
        End Sub

        ''' <summary>The host window; hWnd and Visible are its handle and visibility.</summary>
        Public Property MainWindow As Form

        Public ReadOnly Property MxDocument As MxDocument
            Get
                Return m_document
            End Get
        End Property

        Public ReadOnly Property Document As ESRI.ArcGIS.Framework.IDocument Implements ESRI.ArcGIS.Framework.IApplication.Document
            Get
                Return m_document
            End Get
        End Property

        Public ReadOnly Property hWnd As Integer Implements ESRI.ArcGIS.Framework.IApplication.hWnd
            Get
                If MainWindow Is Nothing Then Return 0
                Return MainWindow.Handle.ToInt32()
            End Get
        End Property

        Public Property Visible As Boolean Implements ESRI.ArcGIS.Framework.IApplication.Visible
            Get
                Return MainWindow IsNot Nothing AndAlso MainWindow.Visible
            End Get
            Set(value As Boolean)
                If MainWindow IsNot Nothing Then MainWindow.Visible = value
            End Set
        End Property

        Public ReadOnly Property StatusBar As IStatusBar Implements ESRI.ArcGIS.Framework.IApplication.StatusBar
            Get
                Return m_statusBar
            End Get
        End Property

        Public ReadOnly Property StatusBarState As AppStatusBar
            Get
                Return m_statusBar
            End Get
        End Property

        Public ReadOnly Property Caption As String Implements ESRI.ArcGIS.Framework.IApplication.Caption
            Get
                If MainWindow Is Nothing Then Return m_document.Title
                Return MainWindow.Text
            End Get
        End Property

        Public ReadOnly Property Display As IAppDisplay Implements ESRI.ArcGIS.Framework.IApplication.Display
            Get
                Return m_document.Map.AppDisplay
            End Get
        End Property

        Private m_currentTool As Object

        ''' <summary>Raised when CurrentTool changes, with the tool that was active before.</summary>
        Public Event CurrentToolChanged(ByVal previousTool As Object)

        Public Property CurrentTool As Object Implements ESRI.ArcGIS.Framework.IApplication.CurrentTool
            Get
                Return m_currentTool
            End Get
            Set(value As Object)
                If value Is m_currentTool Then Exit Property
                Dim previous As Object = m_currentTool
                m_currentTool = value
                RaiseEvent CurrentToolChanged(previous)
            End Set
        End Property

        ''' <summary>Adds an extension that the host created and started.</summary>
        Public Sub AddExtension(ByVal extension As IExtension)
            m_extensions.Add(extension)
        End Sub

        Public ReadOnly Property Extensions As IList(Of IExtension)
            Get
                Return m_extensions.AsReadOnly()
            End Get
        End Property

        ''' <summary>The extension of that name ("ESRI Snapping" is the snapping environment), or Nothing.</summary>
        Public Function FindExtensionByName(ByVal extensionName As String) As IExtension Implements ESRI.ArcGIS.Framework.IApplication.FindExtensionByName
            For Each e As IExtension In m_extensions
                If String.Equals(e.Name, extensionName, StringComparison.OrdinalIgnoreCase) Then Return e
            Next
            Return Nothing
        End Function
    End Class

End Namespace
