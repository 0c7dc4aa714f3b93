' Stand-in for the host's tables and feature classes (ITable, IFeatureClass, IObjectClass, IClass, IDataset): each is
' one SQLite table (layout in Fields.vb). Members carry the interface member names and are public, so that late-bound
' calls on Object variables find them as they find the host's. Searches read their rows at once into the cursor, so a cursor never holds
' the database while the add-in writes through another one; inserts, updates and deletes go to SQLite at once.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>A table (ITable, IObjectClass, IDataset); a table with a SHAPE column is a GdbFeatureClass.</summary>
    Friend Class GdbTable
        Implements ITable, IObjectClass, IDataset

        Friend ReadOnly Store As GdbStore
        Private ReadOnly m_workspace As IWorkspace
        Friend ReadOnly TableName As String

        Friend Sub New(store As GdbStore, workspace As IWorkspace, tableName As String)
            Me.Store = store
            m_workspace = workspace
            Me.TableName = tableName
        End Sub

        ''' <summary>The table object for a stored table: a feature class when it has a SHAPE column.</summary>
        Friend Shared Function Create(store As GdbStore, workspace As IWorkspace, tableName As String) As GdbTable
            Dim t As New GdbTable(store, workspace, tableName)
            If t.IsFeatureClass Then Return New GdbFeatureClass(store, workspace, tableName)
            Return t
        End Function

        Friend Function MakeRow(flds As Fields, raw() As Object) As GdbRow
            For i As Integer = 0 To flds.FieldCount - 1
                If flds.Field(i).Type = esriFieldType.esriFieldTypeGeometry Then Return New GdbFeature(Me, flds, raw)
            Next
            Return New GdbRow(Me, flds, raw)
        End Function

        Private m_srLoaded As Boolean
        Private m_sr As ISpatialReference

        ''' <summary>The spatial reference the geodatabase records for the class (Nothing when none), which its shapes carry.</summary>
        Friend ReadOnly Property SpatialRef As ISpatialReference
            Get
                If Not m_srLoaded Then
                    m_srLoaded = True
                    Dim code As Integer = Store.SpatialReferenceCode(TableName)
                    If code <> 0 Then m_sr = New SpatialReferenceEnvironment().CreateSpatialReference(code)
                End If
                Return m_sr
            End Get
        End Property

        Friend ReadOnly Property FieldList As Fields
            Get
                Return Store.GetFields(TableName)
            End Get
        End Property

        Friend ReadOnly Property OidIndex As Integer
            Get
                Return FieldList.FindField("OBJECTID")
            End Get
        End Property

        Friend ReadOnly Property ShapeIndex As Integer
            Get
                Dim i As Integer = FieldList.FindField("SHAPE")
                If i >= 0 AndAlso FieldList.Field(i).Type = esriFieldType.esriFieldTypeGeometry Then Return i
                Return -1
            End Get
        End Property

        Friend ReadOnly Property IsFeatureClass As Boolean
            Get
                Return ShapeIndex >= 0
            End Get
        End Property

        Protected ReadOnly Property QName As String
            Get
                Return JetSql.QuoteIdent(TableName)
            End Get
        End Property

        ' ---- IClass / IObjectClass ----

        Public ReadOnly Property Fields As IFields Implements IClass.Fields
            Get
                Return FieldList
            End Get
        End Property

        Public Function FindField(Name As String) As Integer Implements IClass.FindField
            Return FieldList.FindField(Name)
        End Function

        Public Sub AddField(Field As IField) Implements IClass.AddField
            If FieldList.FindField(Field.Name) >= 0 Then
                Throw New Runtime.InteropServices.COMException("Field already exists: " & Field.Name, &H80040655)
            End If
            Dim def As String
            If TypeOf Field Is Field Then
                def = CType(Field, Field).ColumnDefinition()
            Else
                Dim f As New Field
                f.Name_2 = Field.Name
                f.Type_2 = Field.Type
                f.Length_2 = Field.Length
                def = f.ColumnDefinition()
            End If
            Store.Execute("ALTER TABLE " & QName & " ADD COLUMN " & def)
            Store.ForgetFields(TableName)
        End Sub

        Public Sub DeleteField(Field As IField) Implements IClass.DeleteField
            ' There is no check here against dropping a required field. ArcObjects refuses to
            ' delete the OID or shape field of a class.
            Store.Execute("ALTER TABLE " & QName & " DROP COLUMN " & JetSql.QuoteIdent(Field.Name))
            Store.ForgetFields(TableName)
        End Sub

        Public ReadOnly Property HasOID As Boolean Implements IClass.HasOID
            Get
                Return OidIndex >= 0
            End Get
        End Property

        Public ReadOnly Property OIDFieldName As String Implements IClass.OIDFieldName
            Get
                Return If(OidIndex >= 0, FieldList.Field(OidIndex).Name, "")
            End Get
        End Property

        Public ReadOnly Property AliasName As String Implements IObjectClass.AliasName
            Get
                ' The alias is always the stored table name here. ArcObjects returns the alias the
                ' geodatabase records for the class, which can differ from its name.
                Return TableName
            End Get
        End Property

        ' ---- IDataset ----

        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return TableName
            End Get
        End Property

        Public ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Return TableName
            End Get
        End Property

        Public ReadOnly Property FullName As IName Implements IDataset.FullName
            Get
                Return New GdbTableName(Me)
            End Get
        End Property

        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return m_workspace
            End Get
        End Property

        Public ReadOnly Property Type As esriDatasetType Implements IDataset.Type
            Get
                Return If(IsFeatureClass, esriDatasetType.esriDTFeatureClass, esriDatasetType.esriDTTable)
            End Get
        End Property

        ' ---- reading ----

        ''' <summary>The rows that a filter selects (all rows for Nothing), in OBJECTID order.</summary>
        Friend Function Select_(filter As IQueryFilter, Optional oids As ICollection(Of Integer) = Nothing) As List(Of GdbRow)
            Dim flds As Fields = FieldList
            ' SubFields of the filter is ignored here, so every column is read. In ArcObjects,
            ' SubFields limits which values a fetched row carries.
            Dim sql As String = "SELECT " & GdbStore.RawColumns(flds) & " FROM " & QName
            Dim conds As New List(Of String)
            If filter IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(filter.WhereClause) Then
                conds.Add("(" & JetSql.TranslateExpression(filter.WhereClause) & ")")
            End If
            If oids IsNot Nothing Then
                conds.Add("OBJECTID IN (" & If(oids.Count = 0, "NULL", String.Join(",", oids)) & ")")
            End If
            If conds.Count > 0 Then sql &= " WHERE " & String.Join(" AND ", conds)
            If OidIndex >= 0 Then sql &= " ORDER BY OBJECTID"
            Dim rows As New List(Of GdbRow)
            Dim spatial As ISpatialFilter = TryCast(filter, ISpatialFilter)
            Dim test As Func(Of Object, Boolean) = Nothing
            If spatial IsNot Nothing AndAlso spatial.Geometry IsNot Nothing AndAlso ShapeIndex >= 0 Then
                ' Every spatial relation is tested as intersects here: RelationTest receives
                ' SpatialRel but only asks whether the shapes are not disjoint. ArcObjects tests
                ' the relation that the filter names, such as contains or within.
                test = ShapeText.RelationTest(spatial.Geometry, spatial.SpatialRel)
            End If
            Dim si As Integer = ShapeIndex
            For Each raw As Object() In Store.Query(sql)
                If test IsNot Nothing AndAlso Not test(raw(si)) Then Continue For
                rows.Add(MakeRow(flds, raw))
            Next
            Return rows
        End Function

        Friend Function RowByOid(oid As Integer) As GdbRow
            Dim flds As Fields = FieldList
            Dim found As List(Of Object()) = Store.Query("SELECT " & GdbStore.RawColumns(flds) & " FROM " & QName & " WHERE OBJECTID = @p0", oid)
            If found.Count = 0 Then
                Throw New Runtime.InteropServices.COMException("A requested row object could not be located.", &H80040952)
            End If
            Return MakeRow(flds, found(0))
        End Function

        Friend Function Count(filter As IQueryFilter) As Integer
            If TypeOf filter Is ISpatialFilter AndAlso CType(filter, ISpatialFilter).Geometry IsNot Nothing Then
                Return Select_(filter).Count
            End If
            Dim sql As String = "SELECT COUNT(*) FROM " & QName
            If filter IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(filter.WhereClause) Then
                sql &= " WHERE " & JetSql.TranslateExpression(filter.WhereClause)
            End If
            Return CInt(Convert.ToInt64(Store.Scalar(sql)))
        End Function

        ' ---- writing ----

        ''' <summary>Inserts the buffer's values as a new row and returns its OBJECTID.</summary>
        Friend Function InsertValues(buffer As GdbRow) As Integer
            Dim flds As Fields = FieldList
            Dim names As New List(Of String)
            Dim args As New List(Of Object)
            Dim measures As Dictionary(Of String, Object) = ShapeMeasures(If(ShapeIndex >= 0, buffer.ValueByName(flds.Field(ShapeIndex).Name), Nothing))
            For i As Integer = 0 To flds.FieldCount - 1
                Dim f As IField = flds.Field(i)
                If f.Type = esriFieldType.esriFieldTypeOID Then Continue For
                Dim v As Object = buffer.ValueByName(f.Name)
                If measures.ContainsKey(f.Name) Then v = measures(f.Name)
                If v Is Nothing OrElse TypeOf v Is DBNull Then Continue For
                names.Add(JetSql.QuoteIdent(f.Name))
                args.Add(GdbStore.ToDb(v, f))
            Next
            Dim sql As String
            If names.Count = 0 Then
                sql = "INSERT INTO " & QName & " DEFAULT VALUES"
            Else
                sql = "INSERT INTO " & QName & " (" & String.Join(", ", names) & ") VALUES (" &
                      String.Join(", ", Enumerable.Range(0, names.Count).Select(Function(k) "@p" & k)) & ")"
            End If
            Store.Execute(sql, args.ToArray())
            Return CInt(Convert.ToInt64(Store.Scalar("SELECT last_insert_rowid()")))
        End Function

        ''' <summary>Writes the changed values of a row back by its OBJECTID.</summary>
        Friend Sub UpdateValues(row As GdbRow)
            Dim si As Integer = row.FieldSet.FindField("SHAPE")
            If si >= 0 AndAlso row.Dirty(si) Then
                For Each kv As KeyValuePair(Of String, Object) In ShapeMeasures(row.Values(si))
                    Dim k As Integer = row.FieldSet.FindField(kv.Key)
                    row.Values(k) = kv.Value
                    row.Dirty(k) = True
                Next
            End If
            Dim sets As New List(Of String)
            Dim args As New List(Of Object)
            For i As Integer = 0 To row.FieldSet.FieldCount - 1
                If Not row.Dirty(i) Then Continue For
                Dim f As IField = row.FieldSet.Field(i)
                If f.Type = esriFieldType.esriFieldTypeOID Then Continue For
                If FieldList.FindField(f.Name) < 0 Then Continue For
                args.Add(GdbStore.ToDb(row.Values(i), f))
                sets.Add(JetSql.QuoteIdent(f.Name) & " = @p" & (args.Count - 1))
            Next
            If sets.Count = 0 Then Return
            args.Add(row.OidValue)
            Store.Execute("UPDATE " & QName & " SET " & String.Join(", ", sets) & " WHERE OBJECTID = @p" & (args.Count - 1), args.ToArray())
            row.ClearDirty()
        End Sub

        ''' <summary>The values the geodatabase keeps itself for a shape, for the fields the class has: Shape_Length (the
        ''' length of a line, the perimeter of a polygon) and Shape_Area (of a polygon).</summary>
        Private Function ShapeMeasures(shape As Object) As Dictionary(Of String, Object)
            Dim res As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            Dim g As IGeometry = If(TypeOf shape Is String, ShapeText.FromWkt(CStr(shape)), TryCast(shape, IGeometry))
            If TypeOf g Is ICurve AndAlso FindField("Shape_Length") >= 0 Then res("Shape_Length") = CType(g, ICurve).Length
            If TypeOf g Is IArea AndAlso FindField("Shape_Area") >= 0 Then res("Shape_Area") = Math.Abs(CType(g, IArea).Area)
            Return res
        End Function

        Friend Sub DeleteOid(oid As Integer)
            Store.Execute("DELETE FROM " & QName & " WHERE OBJECTID = @p0", oid)
        End Sub

        Friend Function NewBuffer() As GdbRow
            Dim flds As Fields = FieldList
            Dim raw(flds.FieldCount - 1) As Object
            For i As Integer = 0 To raw.Length - 1
                raw(i) = DBNull.Value
            Next
            Dim b As GdbRow = MakeRow(flds, raw)
            b.IsBuffer = True
            Return b
        End Function

        Friend Function NewStoredRow() As GdbRow
            Dim oid As Integer = InsertValues(NewBuffer())
            Return RowByOid(oid)
        End Function

        ' ---- ITable ----

        Public Function CreateRow() As IRow Implements ITable.CreateRow
            Return NewStoredRow()
        End Function

        Public Function CreateRowBuffer() As IRowBuffer Implements ITable.CreateRowBuffer
            Return NewBuffer()
        End Function

        Public Function GetRow(OID As Integer) As IRow Implements ITable.GetRow
            Return RowByOid(OID)
        End Function

        ''' <summary>
        ''' Recycling is ignored here, and each fetched row is its own object read in advance. In
        ''' ArcObjects, a recycling cursor hands back one reused row object on every fetch.
        ''' </summary>
        Public Function Search(QueryFilter As IQueryFilter, Recycling As Boolean) As ICursor Implements ITable.Search
            Return New GdbCursor(Me, Select_(QueryFilter), GdbCursor.CursorMode.Search)
        End Function

        Public Function Update(QueryFilter As IQueryFilter, Recycling As Boolean) As ICursor Implements ITable.Update
            Return New GdbCursor(Me, Select_(QueryFilter), GdbCursor.CursorMode.Update)
        End Function

        ''' <summary>
        ''' useBuffering is ignored here, so each insert goes to SQLite at once. In ArcObjects, a
        ''' buffered insert cursor may hold rows until Flush or until the cursor is released.
        ''' </summary>
        Public Function Insert(useBuffering As Boolean) As ICursor Implements ITable.Insert
            Return New GdbCursor(Me, Nothing, GdbCursor.CursorMode.Insert)
        End Function

        Public Function RowCount(QueryFilter As IQueryFilter) As Integer Implements ITable.RowCount
            Return Count(QueryFilter)
        End Function

    End Class

    ''' <summary>A feature class (IFeatureClass): a table with a SHAPE column.</summary>
    Friend Class GdbFeatureClass
        Inherits GdbTable
        Implements IFeatureClass, IGeoDataset

        Friend Sub New(store As GdbStore, workspace As IWorkspace, tableName As String)
            MyBase.New(store, workspace, tableName)
        End Sub

        ' ---- IFeatureClass ----

        Public Function CreateFeature() As IFeature Implements IFeatureClass.CreateFeature
            Return NewStoredRow()
        End Function

        Public Function CreateFeatureBuffer() As IFeatureBuffer Implements IFeatureClass.CreateFeatureBuffer
            Return NewBuffer()
        End Function

        Public Function GetFeature(ID As Integer) As IFeature Implements IFeatureClass.GetFeature
            Return RowByOid(ID)
        End Function

        ''' <summary>
        ''' The Recycling argument is ignored here as well, unlike the recycling feature cursors of
        ''' ArcObjects.
        ''' </summary>
        Public Shadows Function Search(filter As IQueryFilter, Recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            Return New GdbCursor(Me, Select_(filter), GdbCursor.CursorMode.Search)
        End Function

        Public Shadows Function Update(filter As IQueryFilter, Recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Update
            Return New GdbCursor(Me, Select_(filter), GdbCursor.CursorMode.Update)
        End Function

        ''' <summary>
        ''' useBuffering is ignored here as well, so features are written at once rather than held
        ''' until Flush as in ArcObjects.
        ''' </summary>
        Public Shadows Function Insert(useBuffering As Boolean) As IFeatureCursor Implements IFeatureClass.Insert
            Return New GdbCursor(Me, Nothing, GdbCursor.CursorMode.Insert)
        End Function

        Public Function FeatureCount(QueryFilter As IQueryFilter) As Integer Implements IFeatureClass.FeatureCount
            Return Count(QueryFilter)
        End Function

        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return SpatialRef
            End Get
        End Property

        Public ReadOnly Property ShapeFieldName As String Implements IFeatureClass.ShapeFieldName
            Get
                Return If(ShapeIndex >= 0, FieldList.Field(ShapeIndex).Name, "")
            End Get
        End Property

        Public ReadOnly Property ShapeType As esriGeometryType Implements IFeatureClass.ShapeType
            Get
                Dim si As Integer = ShapeIndex
                If si < 0 Then Return esriGeometryType.esriGeometryNull
                Dim decl As String = CType(FieldList.Field(si), Field).DeclaredType.Trim().ToUpperInvariant()
                Select Case decl
                    Case "POINT" : Return esriGeometryType.esriGeometryPoint
                    Case "MULTIPOINT" : Return esriGeometryType.esriGeometryMultipoint
                    Case "POLYLINE", "LINESTRING", "MULTILINESTRING" : Return esriGeometryType.esriGeometryPolyline
                    Case "POLYGON", "MULTIPOLYGON" : Return esriGeometryType.esriGeometryPolygon
                End Select
                Dim first As Object = Store.Scalar("SELECT " & GdbStore.RawColumn(FieldList.Field(si).Name) & " FROM " & QName &
                                                   " WHERE " & JetSql.QuoteIdent(FieldList.Field(si).Name) & " IS NOT NULL LIMIT 1")
                If first Is Nothing OrElse TypeOf first Is DBNull Then Return esriGeometryType.esriGeometryNull
                Return ShapeText.WktType(CStr(first))
            End Get
        End Property
    End Class

    ''' <summary>The name object of a table (IDataset.FullName): opening it gives the table back.</summary>
    Friend Class GdbTableName
        Implements IName

        Friend ReadOnly Table As GdbTable

        Friend Sub New(t As GdbTable)
            Table = t
        End Sub

        Public Function Open() As Object Implements IName.Open
            Return Table
        End Function
    End Class

End Namespace
