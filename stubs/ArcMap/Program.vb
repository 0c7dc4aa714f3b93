' Stand-in for the desktop GIS host's start: opens a document on a geodatabase (each feature class a layer, each
' table a table of the map), starts the add-in's extension, builds the add-in's toolbars and shows the window.
'
'   mono ArcMap.exe [geodatabase] [/addin:VELROLIX] [/extension:ProgIdOrClassName]
'
' geodatabase: a personal geodatabase (.mdb, a SQLite file) or a file geodatabase (.gdb folder); none gives an
' empty map. /addin: the add-in assembly beside this exe (default VELROLIX). /extension: the add-in's extension
' class to start (a ProgId or class name); without it every public class implementing IExtension is started.
' The environment variables ARCMAP_ADDIN and ARCMAP_EXTENSION do the same as the two options.
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase

Module Program

    <STAThread>
    Public Function Main(ByVal args As String()) As Integer
        Dim geodatabase As String = Nothing
        Dim addInName As String = If(Environment.GetEnvironmentVariable("ARCMAP_ADDIN"), "VELROLIX")
        Dim extension As String = Environment.GetEnvironmentVariable("ARCMAP_EXTENSION")
        For Each a As String In args
            If a.StartsWith("/addin:", StringComparison.OrdinalIgnoreCase) OrElse a.StartsWith("--addin=", StringComparison.OrdinalIgnoreCase) Then
                addInName = a.Substring(a.IndexOfAny({":"c, "="c}) + 1)
            ElseIf a.StartsWith("/extension:", StringComparison.OrdinalIgnoreCase) OrElse a.StartsWith("--extension=", StringComparison.OrdinalIgnoreCase) Then
                extension = a.Substring(a.IndexOfAny({":"c, "="c}) + 1)
            ElseIf geodatabase Is Nothing Then
                geodatabase = Path.GetFullPath(a)
            End If
        Next

        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        ' An exception that an add-in's handler does not catch is shown, and the host goes on.
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
        AddHandler Application.ThreadException, AddressOf ShowError

        DocumentGeodatabase = geodatabase
        Dim document As New MxDocument(If(geodatabase Is Nothing, "Untitled", Path.GetFileName(geodatabase)))
        If geodatabase IsNot Nothing Then
            Try
                OpenGeodatabase(document.Map, geodatabase)
            Catch ex As Exception
                Console.Error.WriteLine("ArcMap: cannot open " & geodatabase & ": " & ex.Message)
                Return 2
            End Try
        End If

        Dim app As New MxApplication(document)
        Dim window As New HostWindow(app)
        app.MainWindow = window
        window.CreateControl()
        ' The handle exists from here on, so the add-in can read IApplication.hWnd while it starts.
        Dim unused As IntPtr = window.Handle

        Dim addIn As AddIn = Nothing
        Try
            addIn = New AddIn(addInName, app)
        Catch ex As Exception
            Console.Error.WriteLine("ArcMap: cannot load the add-in " & addInName & ": " & ex.Message)
        End Try
        If addIn IsNot Nothing Then
            ' The extension starts first, so that registration and every OnCreate find the add-in's globals filled.
            Dim started = addIn.StartExtensions(extension)
            addIn.RegisterAll()
            If String.IsNullOrEmpty(extension) Then started.AddRange(addIn.StartRegisteredExtensions())
            Console.Error.WriteLine("ArcMap: started extensions: " & If(started.Count = 0, "(none)", String.Join(", ", started.ConvertAll(Function(e) e.GetType().FullName))))
            window.LoadAddIn(addIn)
        End If
        Try
            document.RaiseOpenDocument()
        Catch ex As Exception
            Console.Error.WriteLine("ArcMap: OpenDocument handler: " & ex.ToString())
        End Try

        Application.Run(window)
        Return 0
    End Function

    ''' <summary>The geodatabase the document was opened on (Nothing for an empty map).</summary>
    Friend DocumentGeodatabase As String

    Private Sub ShowError(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        Console.Error.WriteLine("ArcMap: unhandled: " & e.Exception.ToString())
        MessageBox.Show(e.Exception.Message, "ArcMap - " & e.Exception.GetType().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Function OpenWorkspace(ByVal geodatabase As String) As IFeatureWorkspace
        Dim factory As IWorkspaceFactory
        If Directory.Exists(geodatabase) Then
            factory = New FileGDBWorkspaceFactoryClass()
        Else
            factory = New AccessWorkspaceFactoryClass()
        End If
        Return CType(factory.OpenFromFile(geodatabase, 0), IFeatureWorkspace)
    End Function

    ''' <summary>Adds a feature layer for each feature class and a table for each other table of the geodatabase.</summary>
    Friend Sub OpenGeodatabase(ByVal map As Map, ByVal geodatabase As String)
        Dim workspace As IFeatureWorkspace = OpenWorkspace(geodatabase)
        Dim featureClasses As List(Of String) = GeodatabaseTables.FeatureClassNames(geodatabase)
        ' AddLayer puts each new layer on top; going backwards leaves the first name on top.
        For i As Integer = featureClasses.Count - 1 To 0 Step -1
            Try
                Dim layer As New FeatureLayer() With {.Name = featureClasses(i)}
                layer.FeatureClass = workspace.OpenFeatureClass(featureClasses(i))
                map.AddLayer(layer)
            Catch ex As Exception
                Console.Error.WriteLine("ArcMap: layer " & featureClasses(i) & ": " & ex.Message)
            End Try
        Next
        For Each name As String In GeodatabaseTables.TableNames(geodatabase)
            Try
                map.StandaloneTables.Add(workspace.OpenTable(name))
            Catch ex As Exception
                Console.Error.WriteLine("ArcMap: table " & name & ": " & ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' File > Add Data of one item (its full name as the catalog dialog gives it): a feature class of a geodatabase
    ''' (.mdb/.gdb), a raster grid (.asc) or a layer file (.lyr), whose layers without data take the class of their
    ''' name in the document's geodatabase. The new layer goes on top.
    ''' </summary>
    Friend Sub AddData(ByVal map As Map, ByVal fullName As String)
        Dim container As String = Path.GetDirectoryName(fullName)
        Dim name As String = Path.GetFileName(fullName)
        Dim layer As ILayer
        If File.Exists(container) OrElse container.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) Then
            layer = New FeatureLayer() With {.Name = name, .FeatureClass = OpenWorkspace(container).OpenFeatureClass(name)}
        ElseIf name.EndsWith(".lyr", StringComparison.OrdinalIgnoreCase) Then
            Dim file As ILayerFile = New LayerFile()
            file.Open(fullName)
            layer = file.Layer
            Dim layers As New List(Of ILayer) From {layer}
            Dim group As ICompositeLayer = TryCast(layer, ICompositeLayer)
            For i As Integer = 0 To If(group Is Nothing, 0, group.Count) - 1
                layers.Add(group.Layer(i))
            Next
            For Each fl As IFeatureLayer In layers.OfType(Of IFeatureLayer)()
                If fl.FeatureClass Is Nothing AndAlso DocumentGeodatabase IsNot Nothing Then fl.FeatureClass = OpenWorkspace(DocumentGeodatabase).OpenFeatureClass(fl.Name)
            Next
        Else
            Dim workspace As IRasterWorkspace = CType(New RasterWorkspaceFactory().OpenFromFile(container, 0), IRasterWorkspace)
            Dim raster As IRasterLayer = New RasterLayer()
            raster.CreateFromRaster(workspace.OpenRasterDataset(name).CreateDefaultRaster())
            layer = raster
        End If
        map.AddLayer(layer)
    End Sub

End Module
