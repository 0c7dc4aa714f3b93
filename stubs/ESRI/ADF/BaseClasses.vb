' Stand-in for the host library's add-in base classes (ESRI.ArcGIS.ADF.BaseClasses): BaseCommand, BaseTool,
' BaseToolbar and BaseMenu with the protected fields and overridable members that the add-in's classes use.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms

Namespace ESRI.ArcGIS.ADF.BaseClasses

    ''' <summary>A button of the host: caption, texts and bitmap in protected fields, OnCreate/OnClick overridden.</summary>
    Public MustInherit Class BaseCommand
        Protected m_bitmap As Bitmap
        Protected m_caption As String = ""
        Protected m_category As String = ""
        Protected m_message As String = ""
        Protected m_toolTip As String = ""
        Protected m_name As String = ""
        Protected m_enabled As Boolean = True
        Protected m_checked As Boolean

        Public Overridable ReadOnly Property Enabled As Boolean
            Get
                Return m_enabled
            End Get
        End Property

        Public Overridable ReadOnly Property Checked As Boolean
            Get
                Return m_checked
            End Get
        End Property

        Public Overridable ReadOnly Property Caption As String
            Get
                Return m_caption
            End Get
        End Property

        Public Overridable ReadOnly Property Category As String
            Get
                Return m_category
            End Get
        End Property

        Public Overridable ReadOnly Property Message As String
            Get
                Return m_message
            End Get
        End Property

        Public Overridable ReadOnly Property Tooltip As String
            Get
                Return m_toolTip
            End Get
        End Property

        Public Overridable ReadOnly Property Name As String
            Get
                Return m_name
            End Get
        End Property

        Public Overridable ReadOnly Property Bitmap As Bitmap
            Get
                Return m_bitmap
            End Get
        End Property

        ''' <summary>Called once by the host with the application object.</summary>
        Public Overridable Sub OnCreate(ByVal hook As Object)
        End Sub

        Public Overridable Sub OnClick()
        End Sub
    End Class

    ''' <summary>A command that, once clicked, receives the mouse and key events of the map.</summary>
    Public MustInherit Class BaseTool
        Inherits BaseCommand

        Protected m_cursor As Cursor

        Public Overridable ReadOnly Property Cursor As Cursor
            Get
                Return m_cursor
            End Get
        End Property

        Public Overridable Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        End Sub

        Public Overridable Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        End Sub

        Public Overridable Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        End Sub

        Public Overridable Sub OnDblClick()
        End Sub

        Public Overridable Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer)
        End Sub

        Public Overridable Sub OnKeyUp(ByVal keyCode As Integer, ByVal shift As Integer)
        End Sub

        ''' <summary>Asked by the host before another tool becomes active; False keeps this tool active.</summary>
        Public Overridable Function Deactivate() As Boolean
            Return True
        End Function
    End Class

    ''' <summary>One entry of a toolbar or menu: the ProgId of its command and whether a separator goes before it.</summary>
    Public Class CommandBarItem
        Public ReadOnly ProgId As String
        Public ReadOnly BeginsGroup As Boolean

        Public Sub New(ByVal progId As String, ByVal beginsGroup As Boolean)
            Me.ProgId = progId
            Me.BeginsGroup = beginsGroup
        End Sub
    End Class

    ''' <summary>What toolbars and menus share: the items added by ProgId, in order.</summary>
    Public MustInherit Class BaseCommandBar
        Private ReadOnly m_items As New List(Of CommandBarItem)
        Private m_nextBeginsGroup As Boolean

        Public Sub AddItem(ByVal progId As String)
            m_items.Add(New CommandBarItem(progId, m_nextBeginsGroup))
            m_nextBeginsGroup = False
        End Sub

        ''' <summary>The next item added starts a new group (a separator before it).</summary>
        Public Sub BeginGroup()
            m_nextBeginsGroup = True
        End Sub

        Public ReadOnly Property ItemCount As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        Public ReadOnly Property Item(ByVal index As Integer) As CommandBarItem
            Get
                Return m_items(index)
            End Get
        End Property

        Public Overridable ReadOnly Property Caption As String
            Get
                Return Me.GetType().Name
            End Get
        End Property

        Public Overridable ReadOnly Property Name As String
            Get
                Return Me.GetType().FullName
            End Get
        End Property
    End Class

    Public MustInherit Class BaseToolbar
        Inherits BaseCommandBar
    End Class

    Public MustInherit Class BaseMenu
        Inherits BaseCommandBar
    End Class

End Namespace
