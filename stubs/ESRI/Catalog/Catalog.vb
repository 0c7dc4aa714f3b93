' Stand-in for the host library's catalog objects and open dialog (ESRI.ArcGIS.Catalog IGxObject, IEnumGxObject,
' IGxObjectFilter; ESRI.ArcGIS.CatalogUI GxDialog, GxFilterTables): a plain WinForms dialog where the user picks an
' entry of a folder, a table or feature class of a geodatabase (a SQLite file, or a .gdb folder holding one) or names
' one in a file.
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Catalog

Namespace ESRI.ArcGIS.Catalog

    Public Interface IGxObject
        ReadOnly Property Name As String
        ReadOnly Property BaseName As String
        ''' <summary>The container's path, the directory separator, then the name.</summary>
        ReadOnly Property FullName As String
        ReadOnly Property Parent As IGxObject
    End Interface

    Public Interface IEnumGxObject
        Sub Reset()
        Function [Next]() As IGxObject
    End Interface

    Public Interface IGxObjectFilter
        ReadOnly Property Name As String
        ReadOnly Property Description As String
        ''' <summary>Whether the dialog lists the item.</summary>
        Function CanDisplayObject(ByVal obj As IGxObject) As Boolean
    End Interface

    ''' <summary>A catalog item: a file or folder (no parent given) or a table inside one.</summary>
    Public Class GxObject
        Implements IGxObject

        Private ReadOnly m_fullName As String
        Private ReadOnly m_parent As IGxObject

        Public Sub New(ByVal fullName As String, Optional ByVal parent As IGxObject = Nothing)
            m_fullName = fullName
            m_parent = parent
        End Sub

        Public ReadOnly Property Name As String Implements IGxObject.Name
            Get
                Return Path.GetFileName(m_fullName.TrimEnd(Path.DirectorySeparatorChar))
            End Get
        End Property

        Public ReadOnly Property BaseName As String Implements IGxObject.BaseName
            Get
                ' A dataset of a geodatabase is named as it is; a file in a folder without its extension.
                If m_parent IsNot Nothing AndAlso (m_parent.FullName.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase) OrElse
                    m_parent.FullName.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase)) Then Return Name
                Return Path.GetFileNameWithoutExtension(m_fullName.TrimEnd(Path.DirectorySeparatorChar))
            End Get
        End Property

        Public ReadOnly Property FullName As String Implements IGxObject.FullName
            Get
                Return m_fullName
            End Get
        End Property

        Public ReadOnly Property Parent As IGxObject Implements IGxObject.Parent
            Get
                If m_parent IsNot Nothing Then Return m_parent
                Dim dir As String = Path.GetDirectoryName(m_fullName.TrimEnd(Path.DirectorySeparatorChar))
                If String.IsNullOrEmpty(dir) Then Return Nothing
                Return New GxObject(dir)
            End Get
        End Property
    End Class

    Public Class EnumGxObject
        Implements IEnumGxObject

        Private ReadOnly m_items As New List(Of IGxObject)
        Private m_next As Integer

        Public Sub Add(ByVal item As IGxObject)
            m_items.Add(item)
        End Sub

        Public Sub Reset() Implements IEnumGxObject.Reset
            m_next = 0
        End Sub

        Public Function [Next]() As IGxObject Implements IEnumGxObject.Next
            If m_next >= m_items.Count Then Return Nothing
            m_next += 1
            Return m_items(m_next - 1)
        End Function
    End Class

End Namespace

Namespace ESRI.ArcGIS.CatalogUI

    Public Interface IGxDialog
        Property AllowMultiSelect As Boolean
        Property ObjectFilter As IGxObjectFilter
        Property Title As String
        Property StartingLocation As Object
        ''' <summary>Shows the dialog; True and the chosen items in Selection when the user pressed OK.</summary>
        Function DoModalOpen(ByVal parentWindow As Integer, ByRef Selection As IEnumGxObject) As Boolean
    End Interface

    ''' <summary>Shows tables and feature classes: folders, geodatabases and workbooks, and the tables inside them.</summary>
    Public Class GxFilterTables
        Implements IGxObjectFilter

        Public ReadOnly Property Name As String Implements IGxObjectFilter.Name
            Get
                Return "Tables"
            End Get
        End Property

        Public ReadOnly Property Description As String Implements IGxObjectFilter.Description
            Get
                Return "Tables and feature classes"
            End Get
        End Property

        Public Function CanDisplayObject(ByVal obj As IGxObject) As Boolean Implements IGxObjectFilter.CanDisplayObject
            Return Directory.Exists(obj.FullName) OrElse GxDialog.IsContainer(obj.Name)
        End Function
    End Class

    Public Class GxFilterTablesClass
        Inherits GxFilterTables
    End Class

    ''' <summary>
    ''' The open dialog, its title on top: a container (a folder, a geodatabase file or folder, or another file) and
    ''' the name of an item in it. A folder's entries that the filter accepts and a geodatabase's tables are listed to
    ''' pick from (double-click opens a folder, geodatabase or workbook, ".." goes up); in other files the name is typed.
    ''' </summary>
    Public Class GxDialog
        Implements IGxDialog

        ''' <summary>The folder the last dialog ended in, where the next one starts when given no location.</summary>
        Private Shared s_lastLocation As String

        Public Property AllowMultiSelect As Boolean Implements IGxDialog.AllowMultiSelect
        Public Property ObjectFilter As IGxObjectFilter Implements IGxDialog.ObjectFilter
        Public Property Title As String = "Open" Implements IGxDialog.Title
        Public Property StartingLocation As Object Implements IGxDialog.StartingLocation

        ''' <summary>A file that holds tables: a personal geodatabase or a workbook.</summary>
        Friend Shared Function IsContainer(ByVal name As String) As Boolean
            Return {".mdb", ".xls", ".xlsx"}.Contains(Path.GetExtension(name).ToLowerInvariant())
        End Function

        ''' <summary>A personal geodatabase file or a file geodatabase folder (.gdb).</summary>
        Friend Shared Function IsGeodatabase(ByVal container As String) As Boolean
            Return (File.Exists(container) OrElse container.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase)) AndAlso GeodatabaseTables.SqliteFile(container) IsNot Nothing
        End Function

        ''' <summary>What a container holds to pick from: a geodatabase's tables, or a folder's entries that the filter
        ''' accepts (folders end with the directory separator); nothing for other paths.</summary>
        Private Function Entries(ByVal container As String) As List(Of String)
            If IsGeodatabase(container) Then Return GeodatabaseTables.Names(container)
            Dim result As New List(Of String)
            If Not Directory.Exists(container) Then Return result
            result.Add("..")
            For Each d As String In Directory.GetDirectories(container).OrderBy(Function(x) x, StringComparer.OrdinalIgnoreCase)
                If ObjectFilter Is Nothing OrElse ObjectFilter.CanDisplayObject(New GxObject(d)) Then result.Add(Path.GetFileName(d) & Path.DirectorySeparatorChar)
            Next
            For Each f As String In Directory.GetFiles(container).OrderBy(Function(x) x, StringComparer.OrdinalIgnoreCase)
                If ObjectFilter Is Nothing OrElse ObjectFilter.CanDisplayObject(New GxObject(f)) Then result.Add(Path.GetFileName(f))
            Next
            Return result
        End Function

        Public Function DoModalOpen(ByVal parentWindow As Integer, ByRef Selection As IEnumGxObject) As Boolean Implements IGxDialog.DoModalOpen
            Selection = Nothing
            Using f As New Form(), titleLabel As New Label(), pathBox As New TextBox(), fileButton As New Button(), folderButton As New Button(),
                  names As New ListBox(), nameBox As New TextBox(), ok As New Button(), cancel As New Button()
                f.Text = Title
                f.StartPosition = FormStartPosition.CenterScreen
                f.ClientSize = New Drawing.Size(460, 350)
                f.FormBorderStyle = FormBorderStyle.FixedDialog
                f.MinimizeBox = False
                f.MaximizeBox = False
                ' Without a window manager no title bar is drawn, so the title also stands inside the dialog.
                titleLabel.SetBounds(10, 8, 440, 20)
                titleLabel.Text = Title
                titleLabel.Font = New Drawing.Font(titleLabel.Font, Drawing.FontStyle.Bold)
                pathBox.SetBounds(10, 40, 300, 24)
                fileButton.SetBounds(316, 38, 64, 26)
                fileButton.Text = "File..."
                folderButton.SetBounds(386, 38, 64, 26)
                folderButton.Text = "Folder..."
                names.SetBounds(10, 72, 440, 200)
                names.SelectionMode = If(AllowMultiSelect, SelectionMode.MultiExtended, SelectionMode.One)
                nameBox.SetBounds(10, 280, 440, 24)
                ok.SetBounds(290, 314, 76, 28)
                ok.Text = "OK"
                ok.DialogResult = DialogResult.OK
                cancel.SetBounds(374, 314, 76, 28)
                cancel.Text = "Cancel"
                cancel.DialogResult = DialogResult.Cancel
                f.Controls.AddRange(New Control() {titleLabel, pathBox, fileButton, folderButton, names, nameBox, ok, cancel})
                f.AcceptButton = ok
                f.CancelButton = cancel

                pathBox.Text = If(TypeOf StartingLocation Is String, CStr(StartingLocation), If(s_lastLocation, Environment.CurrentDirectory))
                Dim fill = Sub()
                               names.Items.Clear()
                               For Each n As String In Entries(pathBox.Text.Trim())
                                   names.Items.Add(n)
                               Next
                           End Sub
                AddHandler pathBox.Leave, Sub() fill()
                AddHandler fileButton.Click, Sub()
                                                 Using d As New OpenFileDialog()
                                                     If d.ShowDialog(f) = DialogResult.OK Then pathBox.Text = d.FileName : fill()
                                                 End Using
                                             End Sub
                AddHandler folderButton.Click, Sub()
                                                   Using d As New FolderBrowserDialog()
                                                       If d.ShowDialog(f) = DialogResult.OK Then pathBox.Text = d.SelectedPath : fill()
                                                   End Using
                                               End Sub
                AddHandler names.SelectedIndexChanged, Sub() If names.SelectedItem IsNot Nothing Then nameBox.Text = CStr(names.SelectedItem).TrimEnd(Path.DirectorySeparatorChar)
                AddHandler names.DoubleClick,
                    Sub()
                        If names.SelectedItem Is Nothing Then Exit Sub
                        Dim item As String = CStr(names.SelectedItem)
                        ' A folder, geodatabase or workbook opens; any other entry is the choice.
                        If item = ".." OrElse item.EndsWith(Path.DirectorySeparatorChar) OrElse (Directory.Exists(pathBox.Text.Trim()) AndAlso IsContainer(item)) Then
                            pathBox.Text = Path.GetFullPath(Path.Combine(pathBox.Text.Trim(), item.TrimEnd(Path.DirectorySeparatorChar)))
                            nameBox.Text = ""
                            fill()
                        Else
                            f.DialogResult = DialogResult.OK
                        End If
                    End Sub
                fill()

                Dim owner As IWin32Window = If(parentWindow = 0, Nothing, Control.FromHandle(New IntPtr(parentWindow)))
                If f.ShowDialog(owner) <> DialogResult.OK Then Return False

                Dim container As String = pathBox.Text.Trim().TrimEnd(Path.DirectorySeparatorChar)
                If container = "" Then Return False
                s_lastLocation = If(Directory.Exists(container) AndAlso Not IsGeodatabase(container), container, Path.GetDirectoryName(container))
                Dim parent As New GxObject(container)
                Dim chosen As New EnumGxObject()
                If AllowMultiSelect AndAlso names.SelectedItems.Count > 1 Then
                    For Each n As Object In names.SelectedItems
                        chosen.Add(New GxObject(container & Path.DirectorySeparatorChar & CStr(n).TrimEnd(Path.DirectorySeparatorChar), parent))
                    Next
                ElseIf nameBox.Text.Trim() <> "" Then
                    chosen.Add(New GxObject(container & Path.DirectorySeparatorChar & nameBox.Text.Trim(), parent))
                Else
                    Return False
                End If
                Selection = chosen
                Return True
            End Using
        End Function
    End Class

    Public Class GxDialogClass
        Inherits GxDialog
    End Class

End Namespace
