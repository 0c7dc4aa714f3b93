' Stand-in for the host library's catalog objects and open dialog (ESRI.ArcGIS.Catalog IGxObject, IEnumGxObject,
' IGxObjectFilter; ESRI.ArcGIS.CatalogUI GxDialog, GxFilterTables): a plain WinForms dialog where the user picks a
' table or feature class of a geodatabase (a SQLite file, or a .gdb folder holding one) or names one in a file.
Imports System.Collections.Generic
Imports System.IO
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

    ''' <summary>Shows tables and feature classes.</summary>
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
    End Class

    Public Class GxFilterTablesClass
        Inherits GxFilterTables
    End Class

    ''' <summary>
    ''' The open dialog: a container (a geodatabase file or folder, or another file) and the name of a table in it.
    ''' The names of a geodatabase's tables are listed to pick from; in other files the name is typed.
    ''' </summary>
    Public Class GxDialog
        Implements IGxDialog

        Public Property AllowMultiSelect As Boolean Implements IGxDialog.AllowMultiSelect
        Public Property ObjectFilter As IGxObjectFilter Implements IGxDialog.ObjectFilter
        Public Property Title As String = "Open" Implements IGxDialog.Title
        Public Property StartingLocation As Object Implements IGxDialog.StartingLocation

        Public Function DoModalOpen(ByVal parentWindow As Integer, ByRef Selection As IEnumGxObject) As Boolean Implements IGxDialog.DoModalOpen
            Selection = Nothing
            Using f As New Form(), pathBox As New TextBox(), fileButton As New Button(), folderButton As New Button(),
                  names As New ListBox(), nameBox As New TextBox(), ok As New Button(), cancel As New Button()
                f.Text = Title
                f.StartPosition = FormStartPosition.CenterScreen
                f.ClientSize = New Drawing.Size(460, 320)
                f.FormBorderStyle = FormBorderStyle.FixedDialog
                f.MinimizeBox = False
                f.MaximizeBox = False
                pathBox.SetBounds(10, 10, 300, 24)
                fileButton.SetBounds(316, 8, 64, 26)
                fileButton.Text = "File..."
                folderButton.SetBounds(386, 8, 64, 26)
                folderButton.Text = "Folder..."
                names.SetBounds(10, 42, 440, 200)
                names.SelectionMode = If(AllowMultiSelect, SelectionMode.MultiExtended, SelectionMode.One)
                nameBox.SetBounds(10, 250, 440, 24)
                ok.SetBounds(290, 284, 76, 28)
                ok.Text = "OK"
                ok.DialogResult = DialogResult.OK
                cancel.SetBounds(374, 284, 76, 28)
                cancel.Text = "Cancel"
                cancel.DialogResult = DialogResult.Cancel
                f.Controls.AddRange(New Control() {pathBox, fileButton, folderButton, names, nameBox, ok, cancel})
                f.AcceptButton = ok
                f.CancelButton = cancel

                If TypeOf StartingLocation Is String Then pathBox.Text = CStr(StartingLocation)
                Dim fill = Sub()
                               names.Items.Clear()
                               For Each n As String In GeodatabaseTables.Names(pathBox.Text.Trim())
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
                AddHandler names.SelectedIndexChanged, Sub() If names.SelectedItem IsNot Nothing Then nameBox.Text = CStr(names.SelectedItem)
                AddHandler names.DoubleClick, Sub() If names.SelectedItem IsNot Nothing Then f.DialogResult = DialogResult.OK
                fill()

                Dim owner As IWin32Window = If(parentWindow = 0, Nothing, Control.FromHandle(New IntPtr(parentWindow)))
                If f.ShowDialog(owner) <> DialogResult.OK Then Return False

                Dim container As String = pathBox.Text.Trim().TrimEnd(Path.DirectorySeparatorChar)
                If container = "" Then Return False
                Dim parent As New GxObject(container)
                Dim chosen As New EnumGxObject()
                If AllowMultiSelect AndAlso names.SelectedItems.Count > 1 Then
                    For Each n As Object In names.SelectedItems
                        chosen.Add(New GxObject(container & Path.DirectorySeparatorChar & CStr(n), parent))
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
