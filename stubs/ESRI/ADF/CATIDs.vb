' Stand-in for the host library's component categories (ESRI.ArcGIS.ADF.CATIDs): each class's COM registration
' function puts its CLSID key in a category; here the categories are lists that the host stand-in reads.
Imports System.Collections.Generic

Namespace ESRI.ArcGIS.ADF.CATIDs

    ''' <summary>The keys ("HKEY_CLASSES_ROOT\CLSID\{guid}") registered in one category, in registration order.</summary>
    Public NotInheritable Class ComponentCategory
        Private ReadOnly m_keys As New List(Of String)

        Public Sub Register(ByVal regKey As String)
            SyncLock m_keys
                If Not m_keys.Contains(regKey, StringComparer.OrdinalIgnoreCase) Then m_keys.Add(regKey)
            End SyncLock
        End Sub

        Public Sub Unregister(ByVal regKey As String)
            SyncLock m_keys
                m_keys.RemoveAll(Function(k) String.Equals(k, regKey, StringComparison.OrdinalIgnoreCase))
            End SyncLock
        End Sub

        ''' <summary>The class ids of the registered keys.</summary>
        Public Function ClassIds() As Guid()
            Dim ids As New List(Of Guid)
            SyncLock m_keys
                For Each k As String In m_keys
                    Dim i As Integer = k.LastIndexOf("{"c)
                    Dim g As Guid
                    If i >= 0 AndAlso Guid.TryParse(k.Substring(i).Trim("{"c, "}"c), g) Then ids.Add(g)
                Next
            End SyncLock
            Return ids.ToArray()
        End Function
    End Class

    ''' <summary>Commands and tools of the map application (the host's Customize list).</summary>
    Public NotInheritable Class MxCommands
        Public Shared ReadOnly Category As New ComponentCategory

        Public Shared Sub Register(ByVal regKey As String)
            Category.Register(regKey)
        End Sub

        Public Shared Sub Unregister(ByVal regKey As String)
            Category.Unregister(regKey)
        End Sub
    End Class

    ''' <summary>Toolbars and menus of the map application.</summary>
    Public NotInheritable Class MxCommandBars
        Public Shared ReadOnly Category As New ComponentCategory

        Public Shared Sub Register(ByVal regKey As String)
            Category.Register(regKey)
        End Sub

        Public Shared Sub Unregister(ByVal regKey As String)
            Category.Unregister(regKey)
        End Sub
    End Class

    ''' <summary>Extensions of the map application.</summary>
    Public NotInheritable Class MxExtension
        Public Shared ReadOnly Category As New ComponentCategory

        Public Shared Sub Register(ByVal regKey As String)
            Category.Register(regKey)
        End Sub

        Public Shared Sub Unregister(ByVal regKey As String)
            Category.Unregister(regKey)
        End Sub
    End Class

    ''' <summary>Commands of the map controls.</summary>
    Public NotInheritable Class ControlsCommands
        Public Shared ReadOnly Category As New ComponentCategory

        Public Shared Sub Register(ByVal regKey As String)
            Category.Register(regKey)
        End Sub

        Public Shared Sub Unregister(ByVal regKey As String)
            Category.Unregister(regKey)
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.ADF.Converters
End Namespace
