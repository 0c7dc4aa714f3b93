' Stand-in for the host library's geodatabase workspace factories (ESRI.ArcGIS.DataSourcesGDB).
' AccessWorkspaceFactory opens a personal geodatabase: the ".mdb" path is itself one SQLite file.
' FileGDBWorkspaceFactory opens a file geodatabase: the ".gdb" path is a folder holding one SQLite file named
' "gdb.sqlite" (GdbPath.FileGdbDatabaseName). Layout of the tables inside: see Geodatabase/Fields.vb.
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesGDB

    Public Class AccessWorkspaceFactory
        Implements IWorkspaceFactory2

        ''' <summary>
        ''' hWnd is ignored by this stub; in ArcObjects it is the parent window for any dialog the
        ''' factory shows while opening.
        ''' </summary>
        Public Function OpenFromFile(fileName As String, hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            Dim p As String = GdbPath.Resolve(fileName)
            If Not IO.File.Exists(p) Then
                Throw New Runtime.InteropServices.COMException("Personal geodatabase not found: " & fileName, &H80040228)
            End If
            Return GdbWorkspace.OpenPath(p)
        End Function

        Public Function IsWorkspace(fileName As String) As Boolean Implements IWorkspaceFactory.IsWorkspace
            Return IsSqliteFile(GdbPath.Resolve(fileName))
        End Function

        Friend Shared Function IsSqliteFile(p As String) As Boolean
            If String.IsNullOrEmpty(p) OrElse Not IO.File.Exists(p) Then Return False
            Dim head(15) As Byte
            Using fs As New IO.FileStream(p, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                If fs.Read(head, 0, 16) < 16 Then Return False
            End Using
            Return Text.Encoding.ASCII.GetString(head, 0, 15) = "SQLite format 3"
        End Function
    End Class

    Public Class AccessWorkspaceFactoryClass
        Inherits AccessWorkspaceFactory
    End Class

    Public Class FileGDBWorkspaceFactory
        Implements IWorkspaceFactory2

        Public Function OpenFromFile(fileName As String, hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            Dim p As String = GdbPath.Resolve(fileName)
            If Not IsWorkspace(p) Then
                Throw New Runtime.InteropServices.COMException("File geodatabase not found: " & fileName, &H80040228)
            End If
            Return GdbWorkspace.OpenPath(p)
        End Function

        Public Function IsWorkspace(fileName As String) As Boolean Implements IWorkspaceFactory.IsWorkspace
            Dim p As String = GdbPath.Resolve(fileName)
            If String.IsNullOrEmpty(p) OrElse Not IO.Directory.Exists(p) Then Return False
            Return AccessWorkspaceFactory.IsSqliteFile(GdbPath.Resolve(IO.Path.Combine(p, GdbPath.FileGdbDatabaseName)))
        End Function
    End Class

    Public Class FileGDBWorkspaceFactoryClass
        Inherits FileGDBWorkspaceFactory
    End Class

End Namespace
