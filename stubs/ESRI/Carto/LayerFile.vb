' Stand-in for the host library's layer file (ESRI.ArcGIS.Carto ILayerFile, LayerFile): a .lyr read in a plain text
' form. Each line that is not empty or a comment (#) is one layer, "name|data source"; the data source is
' "<geodatabase>\<class>" (the geodatabase relative to the layer file's folder or absolute) or a class name alone.
' One line gives that layer; several give a group layer named after the file holding them in order. A layer whose
' data cannot be opened is kept without data (a broken layer, as the host shows it).
Imports System.IO
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Carto

    Public Interface ILayerFile
        Sub Open(ByVal Path As String)
        ReadOnly Property Layer As ILayer
    End Interface

    Public Class LayerFile
        Implements ILayerFile

        Private m_layer As ILayer

        Public Sub Open(ByVal sPath As String) Implements ILayerFile.Open
            Dim lLayers As New List(Of ILayer)
            For Each sLine As String In File.ReadAllLines(sPath)
                sLine = sLine.Trim()
                If sLine = "" OrElse sLine.StartsWith("#") Then Continue For
                Dim aParts() As String = sLine.Split("|"c)
                Dim oLayer As New FeatureLayer With {.Name = aParts(0).Trim()}
                Dim sSource As String = If(aParts.Length > 1, aParts(1).Trim().Replace("\"c, Path.DirectorySeparatorChar), "")
                Dim iSep As Integer = sSource.LastIndexOf(Path.DirectorySeparatorChar)
                If iSep > 0 Then
                    Dim sWorkspace As String = sSource.Substring(0, iSep)
                    If Not Path.IsPathRooted(sWorkspace) Then sWorkspace = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(sPath)), sWorkspace)
                    Try
                        Dim oFactory As IWorkspaceFactory = If(sWorkspace.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase),
                            CType(New FileGDBWorkspaceFactory, IWorkspaceFactory), New AccessWorkspaceFactory)
                        oLayer.FeatureClass = CType(oFactory.OpenFromFile(sWorkspace, 0), IFeatureWorkspace).OpenFeatureClass(sSource.Substring(iSep + 1))
                    Catch ex As Exception
                        oLayer.FeatureClass = Nothing
                    End Try
                End If
                lLayers.Add(oLayer)
            Next
            If lLayers.Count = 1 Then
                m_layer = lLayers(0)
            Else
                Dim oGroup As New GroupLayer With {.Name = Path.GetFileNameWithoutExtension(sPath)}
                lLayers.ForEach(Sub(l) oGroup.Add(l))
                m_layer = oGroup
            End If
        End Sub

        ''' <summary>The layer read by Open (Nothing before).</summary>
        Public ReadOnly Property Layer As ILayer Implements ILayerFile.Layer
            Get
                Return m_layer
            End Get
        End Property
    End Class

End Namespace
