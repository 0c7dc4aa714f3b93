' Stand-in for the desktop GIS host's main window: the add-in's toolbars as rows of buttons, its menus and the
' Customize list of every registered command, the layers of the map, the map window and the status bar.
Imports System.Collections.Generic
Imports System.Linq
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem

Friend Class HostWindow
    Inherits Form

    Private ReadOnly m_app As MxApplication
    Private m_addIn As AddIn
    Private ReadOnly m_menuBar As New MenuStrip()
    Private ReadOnly m_customize As New ToolStripMenuItem("&Customize")
    Private ReadOnly m_addInMenus As New ToolStripMenuItem("&Add-in")
    Private ReadOnly m_layerList As New CheckedListBox()
    Private ReadOnly m_status As New StatusStrip()
    Private ReadOnly m_message As New ToolStripStatusLabel()
    Private ReadOnly m_progress As New ToolStripProgressBar()
    Private ReadOnly m_coordinates As New ToolStripStatusLabel()
    Private ReadOnly m_poll As New Timer()
    Private ReadOnly m_created As New HashSet(Of Object)
    ''' <summary>Every button and menu entry of a command, with its command, for the Enabled/Checked poll.</summary>
    Private ReadOnly m_items As New List(Of KeyValuePair(Of ToolStripItem, BaseCommand))
    Private m_layersShown As New List(Of ILayer)
    Private ReadOnly m_split As SplitContainer

    Public ReadOnly MapPanel As MapPanel

    Public Sub New(ByVal app As MxApplication)
        m_app = app
        Text = "ArcMap - " & app.MxDocument.Title
        StartPosition = FormStartPosition.Manual
        Location = New Point(0, 0)
        Size = New Size(1200, 800)
        KeyPreview = False

        MapPanel = New MapPanel(app) With {.Dock = DockStyle.Fill}
        m_split = New SplitContainer() With {.Dock = DockStyle.Fill, .SplitterDistance = 200, .FixedPanel = FixedPanel.Panel1}
        Dim split As SplitContainer = m_split
        m_layerList.Dock = DockStyle.Fill
        m_layerList.CheckOnClick = True
        split.Panel1.Controls.Add(m_layerList)
        split.Panel2.Controls.Add(MapPanel)
        Controls.Add(split)

        m_message.Spring = True
        m_message.TextAlign = ContentAlignment.MiddleLeft
        m_progress.Visible = False
        m_status.Items.AddRange(New ToolStripItem() {m_message, m_progress, m_coordinates})
        Controls.Add(m_status)

        Dim file As New ToolStripMenuItem("&File")
        file.DropDownItems.Add("&Add Data...", Nothing, Sub() AddData())
        file.DropDownItems.Add("E&xit", Nothing, Sub() Close())
        Dim view As New ToolStripMenuItem("&View")
        view.DropDownItems.Add("&Full extent", Nothing, Sub() MapPanel.ZoomToFullExtent())
        view.DropDownItems.Add("Zoom &in", Nothing, Sub() MapPanel.ZoomAt(MapPanel.Width \ 2, MapPanel.Height \ 2, 0.5))
        view.DropDownItems.Add("Zoom &out", Nothing, Sub() MapPanel.ZoomAt(MapPanel.Width \ 2, MapPanel.Height \ 2, 2))
        view.DropDownItems.Add("&No tool (pointer)", Nothing, Sub() m_app.CurrentTool = Nothing)
        Dim selection As New ToolStripMenuItem("&Selection")
        Dim selectTool As New SelectTool()
        selectTool.OnCreate(app)
        Dim selectItem As New ToolStripMenuItem()
        Describe(selectItem, selectTool, "Select Features")
        selection.DropDownItems.Add(selectItem)
        selection.DropDownItems.Add("&Clear Selected Features", Nothing, Sub() m_app.MxDocument.Map.ClearSelection())
        m_menuBar.Items.AddRange(New ToolStripItem() {file, view, selection, m_addInMenus, m_customize})
        MainMenuStrip = m_menuBar
        Controls.Add(m_menuBar)

        AddHandler m_layerList.ItemCheck, AddressOf LayerChecked
        AddHandler app.StatusBarState.Changed, Sub() ShowStatus()
        AddHandler app.CurrentToolChanged, AddressOf CurrentToolChanged
        AddHandler MapPanel.MouseMapMoved, Sub(x, y) m_coordinates.Text = String.Format("{0:0.###}  {1:0.###}", x, y)
        AddHandler MapPanel.ToolFailed, Sub(ex) Failed("Tool", ex)
        AddHandler MapPanel.DrawFailed, Sub(ex) Failed("Draw", ex, False)
        AddHandler app.MxDocument.Map.ContentsChanged, Sub() FillLayerList()
        m_poll.Interval = 500
        AddHandler m_poll.Tick, Sub() PollCommands()
        FillLayerList()
    End Sub

    Private Sub Failed(ByVal what As String, ByVal ex As Exception, Optional ByVal box As Boolean = True)
        Do While TypeOf ex Is Reflection.TargetInvocationException AndAlso ex.InnerException IsNot Nothing
            ex = ex.InnerException
        Loop
        Console.Error.WriteLine("ArcMap: " & what & ": " & ex.ToString())
        m_message.Text = (what & ": " & ex.Message).Replace(vbCr, " ").Replace(vbLf, " ")
        If box Then MessageBox.Show(Me, ex.Message, "ArcMap - " & ex.GetType().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>File > Add Data: the items chosen in the catalog dialog become layers of the map.</summary>
    Private Sub AddData()
        ' Stub: Add Data opens the catalog dialog at the folder of Program.DocumentGeodatabase
        ' when one is set. Each chosen item goes to Program.AddData on its own, so one item that
        ' fails shows its own message box and the rest are still added.
        Dim dialog As New ESRI.ArcGIS.CatalogUI.GxDialog() With {.AllowMultiSelect = True, .Title = "Add Data"}
        If Program.DocumentGeodatabase IsNot Nothing Then dialog.StartingLocation = IO.Path.GetDirectoryName(Program.DocumentGeodatabase)
        Dim chosen As ESRI.ArcGIS.Catalog.IEnumGxObject = Nothing
        If Not dialog.DoModalOpen(Handle.ToInt32(), chosen) Then Exit Sub
        Dim item As ESRI.ArcGIS.Catalog.IGxObject = chosen.Next()
        Do While item IsNot Nothing
            Try
                Program.AddData(m_app.MxDocument.Map, item.FullName)
            Catch ex As Exception
                MessageBox.Show(Me, item.FullName & ": " & ex.Message, "Add Data")
            End Try
            item = chosen.Next()
        Loop
    End Sub

    ' ---- layers ----

    Private Sub FillLayerList()
        Dim map As Map = m_app.MxDocument.Map
        m_layersShown = New List(Of ILayer)
        m_layerList.Items.Clear()
        For i As Integer = 0 To map.LayerCount - 1
            AddLayerEntry(map.Layer(i), "")
        Next
        For Each t As ESRI.ArcGIS.Geodatabase.ITable In map.StandaloneTables
            Dim ds As ESRI.ArcGIS.Geodatabase.IDataset = TryCast(t, ESRI.ArcGIS.Geodatabase.IDataset)
            m_layersShown.Add(Nothing)
            m_layerList.Items.Add("[table] " & If(ds Is Nothing, "?", ds.Name))
        Next
    End Sub

    Private Sub AddLayerEntry(ByVal layer As ILayer, ByVal indent As String)
        m_layersShown.Add(layer)
        m_layerList.SetItemChecked(m_layerList.Items.Add(indent & layer.Name), layer.Visible)
        Dim composite As ICompositeLayer = TryCast(layer, ICompositeLayer)
        If composite Is Nothing Then Exit Sub
        For i As Integer = 0 To composite.Count - 1
            AddLayerEntry(composite.Layer(i), indent & "    ")
        Next
    End Sub

    Private Sub LayerChecked(ByVal sender As Object, ByVal e As ItemCheckEventArgs)
        ' Standalone tables are listed with a Nothing entry in m_layersShown, and this keeps their
        ' box unchecked. ArcMap's table of contents shows tables with no visibility checkbox at
        ' all, while here each has a box that cannot be checked.
        If e.Index < 0 OrElse e.Index >= m_layersShown.Count OrElse m_layersShown(e.Index) Is Nothing Then
            e.NewValue = CheckState.Unchecked
            Exit Sub
        End If
        m_layersShown(e.Index).Visible = (e.NewValue = CheckState.Checked)
        MapPanel.Invalidate()
    End Sub

    ' ---- status bar ----

    Private Sub ShowStatus()
        Dim sb As AppStatusBar = m_app.StatusBarState
        Dim p As StepProgressor = sb.Progressor
        m_message.Text = If(p.Visible AndAlso p.Message <> "", p.Message, sb.MessageText)
        m_progress.Visible = p.Visible
        If p.Visible Then
            m_progress.Minimum = Math.Min(p.MinRange, p.MaxRange)
            m_progress.Maximum = Math.Max(p.MinRange, p.MaxRange)
            m_progress.Value = Math.Max(m_progress.Minimum, Math.Min(m_progress.Maximum, p.Position))
        End If
        ' Long commands run on this thread, so the bar is painted now.
        m_status.Refresh()
    End Sub

    ' ---- the add-in ----

    ''' <summary>Builds the toolbars, menus and the Customize list of the add-in.</summary>
    Public Sub LoadAddIn(ByVal addIn As AddIn)
        m_addIn = addIn
        Dim toolbars As List(Of BaseToolbar) = addIn.Toolbars()
        Dim onToolbars As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each bar As BaseToolbar In toolbars
            For i As Integer = 0 To bar.ItemCount - 1
                onToolbars.Add(bar.Item(i).ProgId)
            Next
        Next
        ' Toolbars stack under the menu bar, the first one on top.
        For Each bar As BaseToolbar In Enumerable.Reverse(toolbars)
            Dim strip As New ToolStrip() With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden, .LayoutStyle = ToolStripLayoutStyle.Flow}
            strip.Items.Add(New ToolStripLabel(SafeText(Function() bar.Caption, bar.GetType().Name) & ":") With {.ForeColor = Color.DimGray})
            For i As Integer = 0 To bar.ItemCount - 1
                Dim item As CommandBarItem = bar.Item(i)
                If item.BeginsGroup Then strip.Items.Add(New ToolStripSeparator())
                strip.Items.Add(ButtonFor(item.ProgId))
            Next
            Controls.Add(strip)
            strip.BringToFront()
        Next
        ' Docking goes from the back of the z-order to the front: menu bar and status bar first, the map last.
        m_status.SendToBack()
        m_menuBar.SendToBack()
        m_split.BringToFront()

        For Each menu As BaseMenu In addIn.Menus(onToolbars)
            Dim entry As New ToolStripMenuItem(SafeText(Function() menu.Caption, menu.GetType().Name))
            FillMenu(entry.DropDownItems, menu)
            m_addInMenus.DropDownItems.Add(entry)
        Next
        m_addInMenus.Visible = m_addInMenus.DropDownItems.Count > 0

        ' ArcMap's Customize dialog lists the registered commands by category so they can be
        ' dragged onto toolbars. Here the same list is a menu grouped by each command's Category,
        ' with an empty or failing category under "(no category)", and picking an entry runs the
        ' command.
        Dim commands As New ToolStripMenuItem("&Commands")
        Dim byCategory As New SortedDictionary(Of String, List(Of ToolStripItem))(StringComparer.OrdinalIgnoreCase)
        For Each progId As String In addIn.RegisteredCommands()
            Dim cmd As BaseCommand = CommandFor(progId)
            Dim category As String = If(cmd Is Nothing, "", SafeText(Function() cmd.Category, ""))
            If category = "" Then category = "(no category)"
            If Not byCategory.ContainsKey(category) Then byCategory(category) = New List(Of ToolStripItem)
            byCategory(category).Add(MenuItemFor(progId))
        Next
        For Each kv In byCategory
            Dim sub1 As New ToolStripMenuItem(kv.Key)
            AddFitting(sub1.DropDownItems, kv.Value)
            commands.DropDownItems.Add(sub1)
        Next
        If commands.DropDownItems.Count = 0 Then commands.DropDownItems.Add(New ToolStripMenuItem("(none registered)") With {.Enabled = False})
        m_customize.DropDownItems.Add(commands)
        Dim problems As New ToolStripMenuItem("&Load problems (" & addIn.Problems.Count & ")")
        AddHandler problems.Click, Sub() MessageBox.Show(Me, String.Join(Environment.NewLine, addIn.Problems.Take(40)), "Add-in load problems")
        m_customize.DropDownItems.Add(problems)
        PollCommands()
        ' Enabled and Checked are read every 500 ms from here on, and again after each click and
        ' tool change, rather than whenever the application is idle. A command's new state can
        ' therefore show up to half a second late, and nothing is polled before LoadAddIn.
        m_poll.Start()
    End Sub

    ''' <summary>
    ''' Adds menu items as many as the screen holds; Mono's drop-down menus do not scroll, so the rest go to a
    ''' "More" submenu at the end (and so on), where each can still be picked.
    ''' </summary>
    Private Shared Sub AddFitting(ByVal items As ToolStripItemCollection, ByVal list As List(Of ToolStripItem))
        Dim rows As Integer = Math.Max(10, (Screen.PrimaryScreen.Bounds.Height - 100) \ 24)
        If list.Count <= rows Then
            items.AddRange(list.ToArray())
            Exit Sub
        End If
        items.AddRange(list.Take(rows - 1).ToArray())
        Dim more As New ToolStripMenuItem("More")
        AddFitting(more.DropDownItems, list.Skip(rows - 1).ToList())
        items.Add(more)
    End Sub

    Private Shared Function SafeText(ByVal getter As Func(Of String), ByVal fallback As String) As String
        Try
            Dim s As String = getter()
            Return If(String.IsNullOrEmpty(s), fallback, s)
        Catch
            Return fallback
        End Try
    End Function

    ''' <summary>The command of a ProgId, created once; OnCreate(application) is called on the first creation.</summary>
    Private Function CommandFor(ByVal progId As String) As BaseCommand
        Dim cmd As BaseCommand = TryCast(m_addIn.Create(progId), BaseCommand)
        If cmd IsNot Nothing AndAlso m_created.Add(cmd) Then
            Try
                cmd.OnCreate(m_app)
            Catch ex As Exception
                m_addIn.Report("OnCreate of " & progId & " failed: " & ex.Message)
            End Try
        End If
        Return cmd
    End Function

    Private Sub FillMenu(ByVal items As ToolStripItemCollection, ByVal menu As BaseCommandBar)
        For i As Integer = 0 To menu.ItemCount - 1
            If menu.Item(i).BeginsGroup Then items.Add(New ToolStripSeparator())
            items.Add(MenuItemFor(menu.Item(i).ProgId))
        Next
    End Sub

    ''' <summary>A toolbar button: a menu's drop-down, or a command's caption; a ProgId that cannot be made shows disabled.</summary>
    Private Function ButtonFor(ByVal progId As String) As ToolStripItem
        Dim o As Object = m_addIn.Create(progId)
        If TypeOf o Is BaseCommandBar Then
            Dim bar As BaseCommandBar = CType(o, BaseCommandBar)
            Dim drop As New ToolStripDropDownButton(SafeText(Function() bar.Caption, progId))
            FillMenu(drop.DropDownItems, bar)
            Return drop
        End If
        Dim cmd As BaseCommand = CommandFor(progId)
        Dim button As New ToolStripButton()
        Describe(button, cmd, progId)
        Return button
    End Function

    Private Function MenuItemFor(ByVal progId As String) As ToolStripItem
        Dim o As Object = m_addIn.Create(progId)
        If TypeOf o Is BaseCommandBar Then
            Dim bar As BaseCommandBar = CType(o, BaseCommandBar)
            Dim entry As New ToolStripMenuItem(SafeText(Function() bar.Caption, progId))
            FillMenu(entry.DropDownItems, bar)
            Return entry
        End If
        Dim cmd As BaseCommand = CommandFor(progId)
        Dim item As New ToolStripMenuItem()
        Describe(item, cmd, progId)
        Return item
    End Function

    Private Sub Describe(ByVal item As ToolStripItem, ByVal cmd As BaseCommand, ByVal progId As String)
        If cmd Is Nothing Then
            item.Text = progId
            item.ToolTipText = "Not available: " & progId
            item.Enabled = False
            Exit Sub
        End If
        item.Text = SafeText(Function() cmd.Caption, progId)
        item.ToolTipText = SafeText(Function() cmd.Tooltip, item.Text)
        Dim bmp As Bitmap = Nothing
        Try
            bmp = cmd.Bitmap
        Catch
        End Try
        ' A 32-bit copy: Mono does not paint 24-bit bitmaps in tool strips either.
        If bmp IsNot Nothing Then item.Image = New Bitmap(bmp)
        If TypeOf item Is ToolStripButton Then item.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
        AddHandler item.Click, Sub() Clicked(cmd, progId)
        m_items.Add(New KeyValuePair(Of ToolStripItem, BaseCommand)(item, cmd))
    End Sub

    ''' <summary>A click: a tool becomes the active tool (the one before may refuse to stop); then OnClick.</summary>
    Private Sub Clicked(ByVal cmd As BaseCommand, ByVal progId As String)
        Try
            Dim enabled As Boolean = cmd.Enabled
            If Not enabled Then Exit Sub
            Dim tool As BaseTool = TryCast(cmd, BaseTool)
            If tool IsNot Nothing Then
                If m_app.CurrentTool IsNot tool Then
                    m_app.CurrentTool = tool
                    If m_app.CurrentTool IsNot tool Then Exit Sub
                End If
            End If
            m_message.Text = SafeText(Function() cmd.Message, "")
            cmd.OnClick()
        Catch ex As Exception
            Failed(progId, ex)
        End Try
        PollCommands()
    End Sub

    ''' <summary>
    ''' The application's current tool changed (a button, or the add-in setting it to Nothing): the tool before is
    ''' asked to deactivate (it may refuse and stay), and the map window sends its events to the new one.
    ''' </summary>
    Private Sub CurrentToolChanged(ByVal previousTool As Object)
        Dim before As BaseTool = TryCast(previousTool, BaseTool)
        If before IsNot Nothing AndAlso before IsNot m_app.CurrentTool Then
            Dim stops As Boolean = True
            Try
                stops = before.Deactivate()
            Catch ex As Exception
                Failed("Deactivate", ex)
            End Try
            If Not stops Then
                m_app.CurrentTool = before
                Exit Sub
            End If
        End If
        Dim tool As BaseTool = TryCast(m_app.CurrentTool, BaseTool)
        MapPanel.ActiveTool = tool
        Dim cursor As Cursor = Nothing
        If tool IsNot Nothing Then
            Try
                cursor = tool.Cursor
            Catch
            End Try
        End If
        MapPanel.Cursor = If(cursor, Cursors.Default)
        PollCommands()
    End Sub

    ''' <summary>Reads Enabled and Checked of every command, as the host does when idle; the active tool shows pressed.</summary>
    Private Sub PollCommands()
        For Each kv In m_items
            Dim enabled As Boolean = False, checked As Boolean = False
            Try
                enabled = kv.Value.Enabled
                checked = kv.Value.Checked OrElse kv.Value Is m_app.CurrentTool
            Catch
            End Try
            If kv.Key.Enabled <> enabled Then kv.Key.Enabled = enabled
            Dim button As ToolStripButton = TryCast(kv.Key, ToolStripButton)
            If button IsNot Nothing AndAlso button.Checked <> checked Then button.Checked = checked
            Dim menuItem As ToolStripMenuItem = TryCast(kv.Key, ToolStripMenuItem)
            If menuItem IsNot Nothing AndAlso menuItem.Checked <> checked Then menuItem.Checked = checked
        Next
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        m_split.SplitterDistance = 220
        MapPanel.ZoomToFullExtent()
        MapPanel.Focus()
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        m_poll.Stop()
        Try
            m_app.MxDocument.RaiseCloseDocument()
        Catch ex As Exception
            Failed("CloseDocument", ex)
        End Try
        If m_addIn IsNot Nothing Then m_addIn.Shutdown()
        MyBase.OnFormClosed(e)
    End Sub
End Class
