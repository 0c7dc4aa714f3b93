' Stand-in for the host library's geodatabase interfaces and enums (ESRI.ArcGIS.Geodatabase): workspaces,
' tables and feature classes, fields, rows and features, cursors, filters, selection sets and raster datasets.
' Only the members the add-in calls (and those its missing helpers need) are declared, with the host's
' interface inheritance so that casts and TypeOf work as they do in the host.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>
    ''' Only the nine field types from SmallInteger to Blob are declared, at the host's numbers. The
    ''' host's enum goes on with raster, GUID, global ID and XML types, which a field in this stub
    ''' can never report.
    ''' </summary>
    Public Enum esriFieldType
        esriFieldTypeSmallInteger = 0
        esriFieldTypeInteger = 1
        esriFieldTypeSingle = 2
        esriFieldTypeDouble = 3
        esriFieldTypeString = 4
        esriFieldTypeDate = 5
        esriFieldTypeOID = 6
        esriFieldTypeGeometry = 7
        esriFieldTypeBlob = 8
    End Enum

    ''' <summary>
    ''' Only Undefined and Intersects are declared here, at the host's values. The host's other
    ''' spatial relations, such as touches, within and contains, cannot be named against this stub.
    ''' </summary>
    Public Enum esriSpatialRelEnum
        esriSpatialRelUndefined = 0
        esriSpatialRelIntersects = 1
    End Enum

    Public Enum esriWorkspaceType
        esriFileSystemWorkspace = 0
        esriLocalDatabaseWorkspace = 1
        esriRemoteDatabaseWorkspace = 2
    End Enum

    ''' <summary>
    ''' Only three of the host's dataset types are declared, at the host's numbers. Others, such as
    ''' feature datasets and relationship classes, are missing here.
    ''' </summary>
    Public Enum esriDatasetType
        esriDTFeatureClass = 5
        esriDTTable = 10
        esriDTRasterDataset = 12
    End Enum

    ' ---- workspaces ----

    Public Interface IWorkspace
        ReadOnly Property Type As esriWorkspaceType
        ReadOnly Property PathName As String
        Sub ExecuteSQL(sqlStmt As String)
    End Interface

    Public Interface IFeatureWorkspace
        Function OpenFeatureClass(Name As String) As IFeatureClass
        Function OpenTable(Name As String) As ITable
    End Interface

    Public Interface ITransactions
        Sub StartTransaction()
        Sub CommitTransaction()
        Sub AbortTransaction()
        ReadOnly Property InTransaction As Boolean
    End Interface

    Public Interface IWorkspaceFactory
        Function OpenFromFile(fileName As String, hWnd As Integer) As IWorkspace
        Function IsWorkspace(fileName As String) As Boolean
    End Interface

    Public Interface IWorkspaceFactory2
        Inherits IWorkspaceFactory
    End Interface

    Public Interface IDataset
        ReadOnly Property Name As String
        ReadOnly Property BrowseName As String
        ReadOnly Property FullName As IName
        ReadOnly Property Workspace As IWorkspace
        ReadOnly Property Type As esriDatasetType
    End Interface

    ' ---- fields ----

    Public Interface IField
        ReadOnly Property Name As String
        ReadOnly Property AliasName As String
        ReadOnly Property Type As esriFieldType
        ReadOnly Property Length As Integer
        ReadOnly Property IsNullable As Boolean
    End Interface

    ''' <summary>
    ''' This adds nothing to IField here, unlike the host's IField2, which declares members of its
    ''' own.
    ''' </summary>
    Public Interface IField2
        Inherits IField
    End Interface

    Public Interface IFieldEdit
        Inherits IField
        WriteOnly Property Name_2 As String
        WriteOnly Property AliasName_2 As String
        WriteOnly Property Type_2 As esriFieldType
        WriteOnly Property Length_2 As Integer
        WriteOnly Property IsNullable_2 As Boolean
        WriteOnly Property Precision_2 As Integer
        WriteOnly Property Scale_2 As Integer
    End Interface

    Public Interface IFieldEdit2
        Inherits IFieldEdit
    End Interface

    Public Interface IFields
        ReadOnly Property FieldCount As Integer
        ReadOnly Property Field(Index As Integer) As IField
        Function FindField(Name As String) As Integer
    End Interface

    Public Interface IFieldsEdit
        Inherits IFields
        Sub AddField(Field As IField)
    End Interface

    ' ---- tables and feature classes ----

    Public Interface IClass
        ReadOnly Property Fields As IFields
        Function FindField(Name As String) As Integer
        Sub AddField(Field As IField)
        Sub DeleteField(Field As IField)
        ReadOnly Property HasOID As Boolean
        ReadOnly Property OIDFieldName As String
    End Interface

    Public Interface IObjectClass
        Inherits IClass
        ReadOnly Property AliasName As String
    End Interface

    Public Interface ITable
        Inherits IClass
        Function CreateRow() As IRow
        Function CreateRowBuffer() As IRowBuffer
        Function GetRow(OID As Integer) As IRow
        Function Search(QueryFilter As IQueryFilter, Recycling As Boolean) As ICursor
        Function Update(QueryFilter As IQueryFilter, Recycling As Boolean) As ICursor
        Function Insert(useBuffering As Boolean) As ICursor
        Function RowCount(QueryFilter As IQueryFilter) As Integer
    End Interface

    ''' <summary>A dataset with a place on the earth: its spatial reference.</summary>
    Public Interface IGeoDataset
        ReadOnly Property SpatialReference As ISpatialReference
    End Interface

    Public Interface IFeatureClass
        Inherits IObjectClass
        Function CreateFeature() As IFeature
        Function CreateFeatureBuffer() As IFeatureBuffer
        Function GetFeature(ID As Integer) As IFeature
        Function Search(filter As IQueryFilter, Recycling As Boolean) As IFeatureCursor
        Function Update(filter As IQueryFilter, Recycling As Boolean) As IFeatureCursor
        Function Insert(useBuffering As Boolean) As IFeatureCursor
        Function FeatureCount(QueryFilter As IQueryFilter) As Integer
        ReadOnly Property ShapeFieldName As String
        ReadOnly Property ShapeType As esriGeometryType
    End Interface

    ' ---- rows and features ----

    Public Interface IRowBuffer
        ReadOnly Property Fields As IFields
        Property Value(Index As Integer) As Object
    End Interface

    Public Interface IRow
        Inherits IRowBuffer
        ReadOnly Property OID As Integer
        ReadOnly Property HasOID As Boolean
        ReadOnly Property Table As ITable
        Sub Store()
        Sub Delete()
    End Interface

    Public Interface IObject
        Inherits IRow
        ReadOnly Property [Class] As IObjectClass
    End Interface

    Public Interface IFeatureBuffer
        Inherits IRowBuffer
        Property Shape As IGeometry
    End Interface

    Public Interface IFeature
        Inherits IObject
        Property Shape As IGeometry
        ReadOnly Property ShapeCopy As IGeometry
        ReadOnly Property Extent As IEnvelope
        ' One file calls the setter by its accessor name.
        Shadows Sub set_Value(Index As Integer, Value As Object)
    End Interface

    ' ---- cursors and filters ----

    Public Interface ICursor
        ReadOnly Property Fields As IFields
        Function FindField(Name As String) As Integer
        Function NextRow() As IRow
        Function InsertRow(buffer As IRowBuffer) As Object
        Sub UpdateRow(Row As IRow)
        Sub DeleteRow()
        Sub Flush()
    End Interface

    Public Interface IFeatureCursor
        ReadOnly Property Fields As IFields
        Function FindField(Name As String) As Integer
        Function NextFeature() As IFeature
        Function InsertFeature(buffer As IFeatureBuffer) As Object
        Sub UpdateFeature([Object] As IFeature)
        Sub DeleteFeature()
        Sub Flush()
    End Interface

    Public Interface IQueryFilter
        Property WhereClause As String
        Property SubFields As String
    End Interface

    Public Interface ISpatialFilter
        Inherits IQueryFilter
        Property Geometry As IGeometry
        Property SpatialRel As esriSpatialRelEnum
    End Interface

    Public Interface IEnumIDs
        Function [Next]() As Integer
        Sub Reset()
    End Interface

    Public Interface ISelectionSet
        ReadOnly Property Count As Integer
        ReadOnly Property Target As ITable
        ReadOnly Property IDs As IEnumIDs
        Sub Add(OID As Integer)
        Sub Search(QueryFilter As IQueryFilter, Recycling As Boolean, ByRef Cursor As ICursor)
    End Interface

    ' ---- rasters (the raster interfaces of this namespace; the rest are in DataSourcesRaster) ----

    Public Interface IPnt
        Property X As Double
        Property Y As Double
        Sub SetCoords(dX As Double, dY As Double)
    End Interface

    Public Interface IRaster
        Function CreatePixelBlock(Size As IPnt) As IPixelBlock
    End Interface

    Public Interface IPixelBlock
        ReadOnly Property Width As Integer
        ReadOnly Property Height As Integer
    End Interface

    Public Interface IRasterDataset
        Function CreateDefaultRaster() As IRaster
        ReadOnly Property CompleteName As String
    End Interface

End Namespace
