' Stand-in for the host's rows, features and their buffers (IRow, IObject, IFeature, IRowBuffer, IFeatureBuffer) and
' for its cursors (ICursor, IFeatureCursor) over a geodatabase table.
' Values come out as the host types (Integer OIDs, Short, Integer, Single, Double, String, Date, IGeometry) and
' DBNull.Value for nulls. Shape is read from the stored WKT when first asked for; Store writes changed values,
' including a shape changed in place.
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>A row of a table, or a buffer for one (IRow, IObject, IRowBuffer).</summary>
    Friend Class GdbRow
        Implements IObject

        Friend ReadOnly Owner As GdbTable
        Friend ReadOnly FieldSet As Fields
        Friend ReadOnly Values() As Object
        Friend ReadOnly Dirty() As Boolean
        Friend IsBuffer As Boolean
        Protected ReadOnly m_shapeIndex As Integer
        Private m_rawShape As Object
        Private m_shapeLoaded As Boolean

        Friend Sub New(owner As GdbTable, flds As Fields, raw() As Object)
            Me.Owner = owner
            FieldSet = flds
            ReDim Values(flds.FieldCount - 1)
            ReDim Dirty(flds.FieldCount - 1)
            m_shapeIndex = -1
            For i As Integer = 0 To flds.FieldCount - 1
                Dim f As IField = flds.Field(i)
                If f.Type = esriFieldType.esriFieldTypeGeometry Then
                    m_shapeIndex = i
                    m_rawShape = raw(i)
                    Values(i) = DBNull.Value
                Else
                    Values(i) = GdbStore.FromDb(raw(i), f)
                End If
            Next
        End Sub

        ''' <summary>
        ''' The OID is looked up only by the field name OBJECTID, so a row whose table names its OID
        ''' field otherwise gives -1 here; the host reads the table's OID field whatever it is
        ''' named.
        ''' </summary>
        Friend ReadOnly Property OidValue As Integer
            Get
                Dim i As Integer = FieldSet.FindField("OBJECTID")
                If i < 0 OrElse TypeOf Values(i) Is DBNull Then Return -1
                Return CInt(Values(i))
            End Get
        End Property

        Friend Function ValueByName(name As String) As Object
            Dim i As Integer = FieldSet.FindField(name)
            If i < 0 Then Return DBNull.Value
            Return GetAt(i)
        End Function

        Friend Sub ClearDirty()
            For i As Integer = 0 To Dirty.Length - 1
                Dirty(i) = False
            Next
            If m_shapeIndex >= 0 AndAlso m_shapeLoaded Then
                Dim g As IGeometry = TryCast(Values(m_shapeIndex), IGeometry)
                m_rawShape = If(g Is Nothing, CObj(DBNull.Value), ShapeText.ToWkt(g))
            End If
        End Sub

        Protected Function GetAt(i As Integer) As Object
            If i = m_shapeIndex Then
                If Not m_shapeLoaded Then
                    m_shapeLoaded = True
                    If m_rawShape Is Nothing OrElse TypeOf m_rawShape Is DBNull Then
                        Values(i) = DBNull.Value
                    Else
                        Values(i) = GdbStore.FromDb(m_rawShape, FieldSet.Field(i))
                        If TypeOf Values(i) Is IGeometry Then CType(Values(i), IGeometry).SpatialReference = Owner.SpatialRef
                    End If
                End If
            End If
            Return Values(i)
        End Function

        Protected Sub SetAt(i As Integer, v As Object)
            ' A stored row keeps its OBJECTID: a value set on that field is not written.
            If FieldSet.Field(i).Type = esriFieldType.esriFieldTypeOID AndAlso Not IsBuffer Then Return
            If i = m_shapeIndex Then m_shapeLoaded = True
            ' Check the value against the field now, as the host does when a value is set.
            GdbStore.ToDb(v, FieldSet.Field(i))
            Values(i) = If(v, DBNull.Value)
            Dirty(i) = True
        End Sub

        Private Sub MarkShapeIfChanged()
            If m_shapeIndex < 0 OrElse Not m_shapeLoaded OrElse Dirty(m_shapeIndex) Then Return
            Dim g As IGeometry = TryCast(Values(m_shapeIndex), IGeometry)
            Dim now As Object = If(g Is Nothing, CObj(DBNull.Value), ShapeText.ToWkt(g))
            If Not Object.Equals(now, m_rawShape) Then Dirty(m_shapeIndex) = True
        End Sub

        ' ---- IRowBuffer ----

        Public ReadOnly Property Fields As IFields Implements IRowBuffer.Fields
            Get
                Return FieldSet
            End Get
        End Property

        Public Property Value(Index As Integer) As Object Implements IRowBuffer.Value
            Get
                Return GetAt(Index)
            End Get
            Set(v As Object)
                SetAt(Index, v)
            End Set
        End Property

        ' ---- IRow / IObject ----

        Public ReadOnly Property OID As Integer Implements IRow.OID
            Get
                Return OidValue
            End Get
        End Property

        ''' <summary>
        ''' HasOID is true only when a field is named OBJECTID, unlike the host, which checks for an
        ''' OID field of any name.
        ''' </summary>
        Public ReadOnly Property HasOID As Boolean Implements IRow.HasOID
            Get
                Return FieldSet.FindField("OBJECTID") >= 0
            End Get
        End Property

        Public ReadOnly Property Table As ITable Implements IRow.Table
            Get
                Return Owner
            End Get
        End Property

        Public ReadOnly Property [Class] As IObjectClass Implements IObject.Class
            Get
                Return Owner
            End Get
        End Property

        Public Sub Store() Implements IRow.Store
            If IsBuffer Then
                Throw New Runtime.InteropServices.COMException("A row buffer cannot be stored; insert it through a cursor.", &H80004005)
            End If
            MarkShapeIfChanged()
            Owner.UpdateValues(Me)
        End Sub

        Public Sub Delete() Implements IRow.Delete
            Owner.DeleteOid(OidValue)
        End Sub

    End Class

    ''' <summary>A feature of a feature class, or a buffer for one (IFeature, IFeatureBuffer).</summary>
    Friend Class GdbFeature
        Inherits GdbRow
        Implements IFeature, IFeatureBuffer

        Friend Sub New(owner As GdbTable, flds As Fields, raw() As Object)
            MyBase.New(owner, flds, raw)
        End Sub

        Private Sub SetValueAt(Index As Integer, v As Object) Implements IFeature.set_Value
            SetAt(Index, v)
        End Sub

        ' ---- IFeature / IFeatureBuffer ----

        Public Property Shape As IGeometry Implements IFeature.Shape, IFeatureBuffer.Shape
            Get
                If m_shapeIndex < 0 Then Return Nothing
                Return TryCast(GetAt(m_shapeIndex), IGeometry)
            End Get
            Set(value As IGeometry)
                If m_shapeIndex < 0 Then
                    Throw New Runtime.InteropServices.COMException("The table " & Owner.TableName & " has no SHAPE column.", &H80004005)
                End If
                SetAt(m_shapeIndex, value)
            End Set
        End Property

        Public ReadOnly Property ShapeCopy As IGeometry Implements IFeature.ShapeCopy
            Get
                Dim g As IGeometry = Shape
                If g Is Nothing Then Return Nothing
                Dim c As IGeometry = ShapeText.FromWkt(ShapeText.ToWkt(g))
                If c IsNot Nothing Then c.SpatialReference = g.SpatialReference
                Return c
            End Get
        End Property

        Public ReadOnly Property Extent As IEnvelope Implements IFeature.Extent
            Get
                Dim g As IGeometry = Shape
                If g Is Nothing Then Return Nothing
                Return g.Envelope
            End Get
        End Property
    End Class

    Friend Class GdbCursor
        Implements ICursor, IFeatureCursor

        Friend Enum CursorMode
            Search
            Update
            Insert
        End Enum

        Private ReadOnly m_table As GdbTable
        Private ReadOnly m_rows As List(Of GdbRow)
        Private ReadOnly m_mode As CursorMode
        Private m_pos As Integer = -1

        Friend Sub New(table As GdbTable, rows As List(Of GdbRow), mode As CursorMode)
            m_table = table
            m_rows = If(rows, New List(Of GdbRow))
            m_mode = mode
        End Sub

        Private ReadOnly Property Current As GdbRow
            Get
                If m_pos < 0 OrElse m_pos >= m_rows.Count Then
                    Throw New Runtime.InteropServices.COMException("The cursor has no current row.", &H80040950)
                End If
                Return m_rows(m_pos)
            End Get
        End Property

        Public ReadOnly Property Fields As IFields Implements ICursor.Fields, IFeatureCursor.Fields
            Get
                Return m_table.FieldList
            End Get
        End Property

        Public Function FindField(Name As String) As Integer Implements ICursor.FindField, IFeatureCursor.FindField
            Return m_table.FieldList.FindField(Name)
        End Function

        Private Function NextOne() As GdbRow
            If m_pos < m_rows.Count Then m_pos += 1
            If m_pos >= m_rows.Count Then Return Nothing
            Return m_rows(m_pos)
        End Function

        Public Function NextRow() As IRow Implements ICursor.NextRow
            Return NextOne()
        End Function

        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            Return CType(NextOne(), IFeature)
        End Function

        Private Function InsertOne(buffer As Object) As Object
            If m_mode <> CursorMode.Insert Then
                Throw New Runtime.InteropServices.COMException("Only an insert cursor inserts rows.", &H80004005)
            End If
            Dim b As GdbRow = TryCast(buffer, GdbRow)
            If b Is Nothing Then Throw New ArgumentException("The buffer does not come from a geodatabase table.")
            Return m_table.InsertValues(b)
        End Function

        Public Function InsertRow(buffer As IRowBuffer) As Object Implements ICursor.InsertRow
            Return InsertOne(buffer)
        End Function

        Public Function InsertFeature(buffer As IFeatureBuffer) As Object Implements IFeatureCursor.InsertFeature
            Return InsertOne(buffer)
        End Function

        Private Sub UpdateOne(row As Object)
            If m_mode <> CursorMode.Update Then
                Throw New Runtime.InteropServices.COMException("Only an update cursor updates rows.", &H80004005)
            End If
            Dim r As GdbRow = TryCast(row, GdbRow)
            If r Is Nothing Then Throw New ArgumentException("The row does not come from a geodatabase table.")
            r.Store()
        End Sub

        Public Sub UpdateRow(Row As IRow) Implements ICursor.UpdateRow
            UpdateOne(Row)
        End Sub

        Public Sub UpdateFeature([Object] As IFeature) Implements IFeatureCursor.UpdateFeature
            UpdateOne([Object])
        End Sub

        Private Sub DeleteOne()
            If m_mode <> CursorMode.Update Then
                Throw New Runtime.InteropServices.COMException("Only an update cursor deletes rows.", &H80004005)
            End If
            m_table.DeleteOid(Current.OidValue)
        End Sub

        Public Sub DeleteRow() Implements ICursor.DeleteRow
            DeleteOne()
        End Sub

        Public Sub DeleteFeature() Implements IFeatureCursor.DeleteFeature
            DeleteOne()
        End Sub

        ' Rows are written when inserted, so there is nothing left to write.
        Public Sub Flush() Implements ICursor.Flush, IFeatureCursor.Flush
        End Sub
    End Class

End Namespace
