' Stand-in for the host library's raster data (ESRI.ArcGIS.DataSourcesRaster, plus Pnt/PntClass and the raster
' dataset of ESRI.ArcGIS.Geodatabase): a raster dataset is an ASCII grid file (".asc": ncols, nrows,
' xllcorner|xllcenter, yllcorner|yllcenter, cellsize, NODATA_value, then the rows from north to south), one band.
' A raster workspace is a folder; OpenRasterDataset("name") finds "name" or "name.asc" in it without regard to case.
' IRasterEdit.Write puts a pixel block into the grid and writes the grid file back.
Imports System.Globalization
Imports System.IO
Imports Path = System.IO.Path
Imports System.Text
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    Public Class Pnt
        Implements IPnt

        Public Property X As Double Implements IPnt.X
        Public Property Y As Double Implements IPnt.Y

        Public Sub SetCoords(dX As Double, dY As Double) Implements IPnt.SetCoords
            X = dX
            Y = dY
        End Sub
    End Class

    Public Class PntClass
        Inherits Pnt
    End Class

End Namespace

Namespace ESRI.ArcGIS.DataSourcesRaster

    Public Enum rstPixelType
        PT_UCHAR = 3
        PT_SHORT = 6
        PT_LONG = 8
        PT_FLOAT = 9
        PT_DOUBLE = 10
    End Enum

    Public Interface IRaster2
        Inherits IRaster
        ReadOnly Property RasterDataset As IRasterDataset
        ReadOnly Property AttributeTable As ITable
        Function GetPixelValue(iBand As Integer, iColumn As Integer, iRow As Integer) As Object
        Function ToPixelColumn(MapX As Double) As Integer
        Function ToPixelRow(MapY As Double) As Integer
        Function ToMapX(column As Integer) As Double
        Function ToMapY(row As Integer) As Double
    End Interface

    Public Interface IRasterProps
        ReadOnly Property Width As Integer
        ReadOnly Property Height As Integer
        ReadOnly Property MeanCellSize As IPnt
        Property NoDataValue As Object
    End Interface

    Public Interface IRasterEdit
        Sub Write(tlc As IPnt, block As IPixelBlock)
    End Interface

    Public Interface IPixelBlock3
        Inherits IPixelBlock
        Property PixelData(band As Integer) As Object
    End Interface

    Public Interface IRasterWorkspace
        Function OpenRasterDataset(Name As String) As IRasterDataset
    End Interface

    Public Interface IRasterWorkspace2
        Inherits IRasterWorkspace
        Function CreateRasterDataset(Name As String, Format As String, Origin As IPoint, ColumnCount As Integer, RowCount As Integer,
                                     cellsizeX As Double, cellsizeY As Double, NumBands As Integer, PixelType As rstPixelType,
                                     SpatialReference As ISpatialReference, Permanent As Boolean) As IRasterDataset
    End Interface

    Public Class RasterWorkspaceFactory
        Implements IWorkspaceFactory2

        Public Function OpenFromFile(fileName As String, hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            Dim p As String = GdbPath.Resolve(fileName)
            If Not Directory.Exists(p) Then
                Throw New Runtime.InteropServices.COMException("Raster workspace (folder) not found: " & fileName, &H80040228)
            End If
            Return New RasterWorkspace(p)
        End Function

        Public Function IsWorkspace(fileName As String) As Boolean Implements IWorkspaceFactory.IsWorkspace
            Return Directory.Exists(GdbPath.Resolve(fileName))
        End Function
    End Class

    Public Class RasterWorkspaceFactoryClass
        Inherits RasterWorkspaceFactory
    End Class

    ''' <summary>A folder of ASCII grids.</summary>
    Friend Class RasterWorkspace
        Implements IWorkspace, IRasterWorkspace2

        Private ReadOnly m_folder As String

        Friend Sub New(folder As String)
            m_folder = folder
        End Sub

        Public ReadOnly Property Type As esriWorkspaceType Implements IWorkspace.Type
            Get
                Return esriWorkspaceType.esriFileSystemWorkspace
            End Get
        End Property

        Public ReadOnly Property PathName As String Implements IWorkspace.PathName
            Get
                Return m_folder
            End Get
        End Property

        Public Sub ExecuteSQL(sqlStmt As String) Implements IWorkspace.ExecuteSQL
            Throw New NotSupportedException("A raster workspace runs no SQL.")
        End Sub

        Public Function OpenRasterDataset(Name As String) As IRasterDataset Implements IRasterWorkspace.OpenRasterDataset
            Dim p As String = GdbPath.Resolve(Path.Combine(m_folder, Name))
            If Not File.Exists(p) Then p = GdbPath.Resolve(Path.Combine(m_folder, Name & ".asc"))
            If Not File.Exists(p) Then
                Throw New Runtime.InteropServices.COMException("Raster dataset not found: " & Path.Combine(m_folder, Name), &H80040228)
            End If
            Return New RasterDataset(AsciiGrid.Load(p), Me)
        End Function

        ''' <summary>
        ''' Only Name, Origin, ColumnCount, RowCount and cellsizeX shape the grid here. cellsizeY,
        ''' NumBands, PixelType and SpatialReference are ignored, and any Format other than MEM is
        ''' saved as an ASCII grid. ArcObjects instead builds the dataset in the named format with
        ''' the given bands, pixel type and both cell sizes.
        ''' </summary>
        Public Function CreateRasterDataset(Name As String, Format As String, Origin As IPoint, ColumnCount As Integer, RowCount As Integer,
                                            cellsizeX As Double, cellsizeY As Double, NumBands As Integer, PixelType As rstPixelType,
                                            SpatialReference As ISpatialReference, Permanent As Boolean) As IRasterDataset Implements IRasterWorkspace2.CreateRasterDataset
            Dim g As New AsciiGrid(ColumnCount, RowCount, Origin.X, Origin.Y, cellsizeX)
            If Permanent AndAlso Not String.Equals(Format, "MEM", StringComparison.OrdinalIgnoreCase) Then
                g.FilePath = Path.Combine(m_folder, If(Path.HasExtension(Name), Name, Name & ".asc"))
                g.Save()
            End If
            Return New RasterDataset(g, Me)
        End Function
    End Class

    ''' <summary>The cells of one ASCII grid. Data(column, row), row 0 at the north edge.</summary>
    Friend Class AsciiGrid
        Friend Ncols As Integer
        Friend Nrows As Integer
        Friend XllCorner As Double
        Friend YllCorner As Double
        Friend CellSize As Double
        Friend NoData As Double = -9999
        Friend Data(,) As Double
        Friend FilePath As String

        Friend Sub New(ncols As Integer, nrows As Integer, xll As Double, yll As Double, cell As Double)
            Me.Ncols = ncols
            Me.Nrows = nrows
            XllCorner = xll
            YllCorner = yll
            CellSize = cell
            ReDim Data(Math.Max(ncols, 1) - 1, Math.Max(nrows, 1) - 1)
            For c As Integer = 0 To ncols - 1
                For r As Integer = 0 To nrows - 1
                    Data(c, r) = NoData
                Next
            Next
        End Sub

        Friend ReadOnly Property YTop As Double
            Get
                Return YllCorner + Nrows * CellSize
            End Get
        End Property

        Friend Function IsNoData(v As Double) As Boolean
            Return Double.IsNaN(v) OrElse v = NoData
        End Function

        Friend Shared Function Load(p As String) As AsciiGrid
            Dim header As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
            Dim values As New List(Of Double)
            Dim inv As CultureInfo = CultureInfo.InvariantCulture
            For Each line As String In File.ReadLines(p)
                Dim parts() As String = line.Split(New Char() {" "c, ControlChars.Tab, ","c}, StringSplitOptions.RemoveEmptyEntries)
                If parts.Length = 0 Then Continue For
                If values.Count = 0 AndAlso parts.Length = 2 AndAlso Char.IsLetter(parts(0)(0)) Then
                    header(parts(0)) = Double.Parse(parts(1), NumberStyles.Float, inv)
                    Continue For
                End If
                For Each s As String In parts
                    values.Add(Double.Parse(s, NumberStyles.Float, inv))
                Next
            Next
            Dim nc As Integer = CInt(header("ncols")), nr As Integer = CInt(header("nrows"))
            Dim cell As Double = header("cellsize")
            Dim xll As Double = If(header.ContainsKey("xllcorner"), header("xllcorner"), header("xllcenter") - cell / 2)
            Dim yll As Double = If(header.ContainsKey("yllcorner"), header("yllcorner"), header("yllcenter") - cell / 2)
            Dim g As New AsciiGrid(nc, nr, xll, yll, cell)
            If header.ContainsKey("NODATA_value") Then g.NoData = header("NODATA_value")
            For r As Integer = 0 To nr - 1
                For c As Integer = 0 To nc - 1
                    Dim k As Integer = r * nc + c
                    g.Data(c, r) = If(k < values.Count, values(k), g.NoData)
                Next
            Next
            g.FilePath = p
            Return g
        End Function

        Friend Sub Save()
            If String.IsNullOrEmpty(FilePath) Then Return
            Dim inv As CultureInfo = CultureInfo.InvariantCulture
            Dim sb As New StringBuilder
            sb.AppendLine("ncols " & Ncols)
            sb.AppendLine("nrows " & Nrows)
            sb.AppendLine("xllcorner " & XllCorner.ToString("R", inv))
            sb.AppendLine("yllcorner " & YllCorner.ToString("R", inv))
            sb.AppendLine("cellsize " & CellSize.ToString("R", inv))
            sb.AppendLine("NODATA_value " & NoData.ToString("R", inv))
            For r As Integer = 0 To Nrows - 1
                For c As Integer = 0 To Ncols - 1
                    If c > 0 Then sb.Append(" "c)
                    sb.Append(Data(c, r).ToString("R", inv))
                Next
                sb.AppendLine()
            Next
            File.WriteAllText(FilePath, sb.ToString())
        End Sub
    End Class

    ''' <summary>A raster dataset: one grid, from a file or made in memory.</summary>
    Friend Class RasterDataset
        Implements IRasterDataset, IDataset

        Friend ReadOnly Grid As AsciiGrid
        Private ReadOnly m_ws As RasterWorkspace

        Friend Sub New(grid As AsciiGrid, ws As RasterWorkspace)
            Me.Grid = grid
            m_ws = ws
        End Sub

        Public Function CreateDefaultRaster() As IRaster Implements IRasterDataset.CreateDefaultRaster
            Return New Raster(Me)
        End Function

        Public ReadOnly Property CompleteName As String Implements IRasterDataset.CompleteName
            Get
                Return If(Grid.FilePath, "")
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return If(Grid.FilePath Is Nothing, "", Path.GetFileNameWithoutExtension(Grid.FilePath))
            End Get
        End Property

        Public ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Return Name
            End Get
        End Property

        Public ReadOnly Property FullName As IName Implements IDataset.FullName
            Get
                Return New RasterDatasetName(Me)
            End Get
        End Property

        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return m_ws
            End Get
        End Property

        Public ReadOnly Property Type As esriDatasetType Implements IDataset.Type
            Get
                Return esriDatasetType.esriDTRasterDataset
            End Get
        End Property
    End Class

    Friend Class RasterDatasetName
        Implements IName

        Private ReadOnly m_ds As RasterDataset

        Friend Sub New(ds As RasterDataset)
            m_ds = ds
        End Sub

        Public Function Open() As Object Implements IName.Open
            Return m_ds
        End Function
    End Class

    ''' <summary>The raster of a dataset (IRaster, IRaster2, IRasterProps, IRasterEdit), reading and writing its grid.</summary>
    Friend Class Raster
        Implements IRaster2, IRasterProps, IRasterEdit

        Friend ReadOnly Dataset As RasterDataset

        Friend Sub New(ds As RasterDataset)
            Dataset = ds
        End Sub

        Friend ReadOnly Property Grid As AsciiGrid
            Get
                Return Dataset.Grid
            End Get
        End Property

        ''' <summary>
        ''' The block always has one band of Doubles, whatever the raster. In ArcObjects a block
        ''' holds one array per band, typed by the raster's pixel type.
        ''' </summary>
        Public Function CreatePixelBlock(Size As IPnt) As IPixelBlock Implements IRaster.CreatePixelBlock
            Return New PixelBlock(CInt(Size.X), CInt(Size.Y))
        End Function

        Public ReadOnly Property RasterDataset As IRasterDataset Implements IRaster2.RasterDataset
            Get
                Return Dataset
            End Get
        End Property

        ''' <summary>The value attribute table of an integer grid: the one kept beside the grid file ("<grid>.vat", a SQLite
        ''' file with the table VAT), else OBJECTID, Value, Count (Nothing for other grids).</summary>
        Public ReadOnly Property AttributeTable As ITable Implements IRaster2.AttributeTable
            Get
                If Grid.FilePath IsNot Nothing AndAlso File.Exists(Grid.FilePath & ".vat") Then
                    Return GdbWorkspace.OpenPath(Grid.FilePath & ".vat").OpenClass("VAT", False)
                End If
                Dim counts As New SortedDictionary(Of Long, Long)
                For c As Integer = 0 To Grid.Ncols - 1
                    For r As Integer = 0 To Grid.Nrows - 1
                        Dim v As Double = Grid.Data(c, r)
                        If Grid.IsNoData(v) Then Continue For
                        If v <> Math.Floor(v) Then Return Nothing
                        Dim k As Long = CLng(v)
                        Dim n As Long = 0
                        counts.TryGetValue(k, n)
                        counts(k) = n + 1
                    Next
                Next
                Dim st As GdbStore = GdbStore.OpenMemory()
                st.Execute("CREATE TABLE VAT (OBJECTID INTEGER PRIMARY KEY, Value INTEGER, Count INTEGER)")
                For Each kv As KeyValuePair(Of Long, Long) In counts
                    st.Execute("INSERT INTO VAT (Value, Count) VALUES (@p0, @p1)", kv.Key, kv.Value)
                Next
                Return New GdbWorkspace(st, Dataset.CompleteName, esriWorkspaceType.esriFileSystemWorkspace).OpenClass("VAT", False)
            End Get
        End Property

        ''' <summary>
        ''' iBand is ignored because this stub's grids have one band; ArcObjects reads the band it
        ''' is given.
        ''' </summary>
        Public Function GetPixelValue(iBand As Integer, iColumn As Integer, iRow As Integer) As Object Implements IRaster2.GetPixelValue
            If iColumn < 0 OrElse iRow < 0 OrElse iColumn >= Grid.Ncols OrElse iRow >= Grid.Nrows Then Return Nothing
            Dim v As Double = Grid.Data(iColumn, iRow)
            If Grid.IsNoData(v) Then Return Nothing
            Return v
        End Function

        Public Function ToPixelColumn(MapX As Double) As Integer Implements IRaster2.ToPixelColumn
            Return CInt(Math.Floor((MapX - Grid.XllCorner) / Grid.CellSize))
        End Function

        Public Function ToPixelRow(MapY As Double) As Integer Implements IRaster2.ToPixelRow
            Return CInt(Math.Floor((Grid.YTop - MapY) / Grid.CellSize))
        End Function

        Public Function ToMapX(column As Integer) As Double Implements IRaster2.ToMapX
            Return Grid.XllCorner + (column + 0.5) * Grid.CellSize
        End Function

        Public Function ToMapY(row As Integer) As Double Implements IRaster2.ToMapY
            Return Grid.YTop - (row + 0.5) * Grid.CellSize
        End Function

        Public ReadOnly Property Width As Integer Implements IRasterProps.Width
            Get
                Return Grid.Ncols
            End Get
        End Property

        Public ReadOnly Property Height As Integer Implements IRasterProps.Height
            Get
                Return Grid.Nrows
            End Get
        End Property

        Public ReadOnly Property MeanCellSize As IPnt Implements IRasterProps.MeanCellSize
            Get
                Dim p As New Pnt
                p.SetCoords(Grid.CellSize, Grid.CellSize)
                Return p
            End Get
        End Property

        ''' <summary>The NoData value; setting it turns the cells holding the new value into NoData.</summary>
        Public Property NoDataValue As Object Implements IRasterProps.NoDataValue
            Get
                Return Grid.NoData
            End Get
            Set(value As Object)
                If TypeOf value Is Array Then value = CType(value, Array).GetValue(0)
                Grid.NoData = CDbl(value)
            End Set
        End Property

        Public Sub Write(tlc As IPnt, block As IPixelBlock) Implements IRasterEdit.Write
            Dim pb As PixelBlock = CType(block, PixelBlock)
            Dim c0 As Integer = CInt(tlc.X), r0 As Integer = CInt(tlc.Y)
            For c As Integer = 0 To pb.Width - 1
                For r As Integer = 0 To pb.Height - 1
                    Dim gc As Integer = c0 + c, gr As Integer = r0 + r
                    If gc < 0 OrElse gr < 0 OrElse gc >= Grid.Ncols OrElse gr >= Grid.Nrows Then Continue For
                    Grid.Data(gc, gr) = pb.Data(c, r)
                Next
            Next
            Grid.Save()
        End Sub
    End Class

    ''' <summary>A block of pixels, one band: PixelData(0) is a Double(width - 1, height - 1) array indexed (column, row).</summary>
    Friend Class PixelBlock
        Implements IPixelBlock3

        Friend Data(,) As Double
        Private ReadOnly m_w As Integer
        Private ReadOnly m_h As Integer

        Friend Sub New(w As Integer, h As Integer)
            m_w = w
            m_h = h
            ReDim Data(Math.Max(w, 1) - 1, Math.Max(h, 1) - 1)
        End Sub

        Public ReadOnly Property Width As Integer Implements IPixelBlock.Width
            Get
                Return m_w
            End Get
        End Property

        Public ReadOnly Property Height As Integer Implements IPixelBlock.Height
            Get
                Return m_h
            End Get
        End Property

        ''' <summary>
        ''' band is ignored and the array is always Double here. In ArcObjects each band has its own
        ''' array, typed by the raster's pixel type.
        ''' </summary>
        Public Property PixelData(band As Integer) As Object Implements IPixelBlock3.PixelData
            Get
                Return Data
            End Get
            Set(value As Object)
                Dim a As Array = CType(value, Array)
                For c As Integer = 0 To Math.Min(m_w, a.GetLength(0)) - 1
                    For r As Integer = 0 To Math.Min(m_h, a.GetLength(1)) - 1
                        Data(c, r) = Convert.ToDouble(a.GetValue(c, r), CultureInfo.InvariantCulture)
                    Next
                Next
            End Set
        End Property
    End Class

End Namespace
