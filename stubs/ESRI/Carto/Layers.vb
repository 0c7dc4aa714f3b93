' Stand-in for the host library's layers (ESRI.ArcGIS.Carto ILayer, IFeatureLayer with its definition query and
' selection, ICompositeLayer/group layers, IDataLayer and raster layers): what each layer shows and selects.
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Carto

    Public Enum esriSelectionResultEnum
        esriSelectionResultNew = 0
        esriSelectionResultAdd = 1
        esriSelectionResultSubtract = 2
        esriSelectionResultAnd = 3
        esriSelectionResultXOR = 4
    End Enum

    ''' <summary>
    ''' ILayer here has only Name, Visible and Cached; the ArcObjects interface also has Valid,
    ''' MinimumScale, MaximumScale, SpatialReference, AreaOfInterest and Draw, among others.
    ''' </summary>
    Public Interface ILayer
        Property Name As String
        Property Visible As Boolean
        Property Cached As Boolean
    End Interface

    ''' <summary>A layer drawn from a data source (feature class or raster).</summary>
    Public Interface IDataLayer
    End Interface

    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass As IFeatureClass
        ''' <summary>The features of the class that the layer shows: the filter and the definition expression.</summary>
        Function Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor
    End Interface

    Public Interface IFeatureLayerDefinition
        ''' <summary>A where clause; only the features meeting it are shown, searched and selected.</summary>
        Property DefinitionExpression As String
    End Interface

    ''' <summary>
    ''' Only the selection set, Clear and SelectFeatures here; the ArcObjects interface also has
    ''' SelectionChanged, Add, CombinationMethod, BufferDistance and the selection colour and
    ''' symbol.
    ''' </summary>
    Public Interface IFeatureSelection
        Property SelectionSet As ISelectionSet
        Sub Clear()
        Sub SelectFeatures(ByVal Filter As IQueryFilter, ByVal Method As esriSelectionResultEnum, ByVal justOne As Boolean)
    End Interface

    Public Interface ICompositeLayer
        ReadOnly Property Count As Integer
        ReadOnly Property Layer(ByVal index As Integer) As ILayer
    End Interface

    ''' <summary>
    ''' No Clear or Expanded here, which the ArcObjects IGroupLayer also has.
    ''' </summary>
    Public Interface IGroupLayer
        Inherits ILayer
        Sub Add(ByVal layer As ILayer)
        Sub Delete(ByVal layer As ILayer)
    End Interface

    ''' <summary>
    ''' Only CreateFromRaster and Raster here; the ArcObjects interface also builds the layer with
    ''' CreateFromFilePath or CreateFromDataset.
    ''' </summary>
    Public Interface IRasterLayer
        Inherits ILayer
        Sub CreateFromRaster(ByVal raster As IRaster)
        ReadOnly Property Raster As IRaster
    End Interface

    ''' <summary>A layer of a feature class, with its definition expression and its selection.</summary>
    Public Class FeatureLayer
        Implements IFeatureLayer, IFeatureLayerDefinition, IFeatureSelection, IDataLayer

        Private m_definition As String = ""
        Private m_selection As ISelectionSet

        Public Property Name As String = "" Implements ILayer.Name
        Public Property Visible As Boolean = True Implements ILayer.Visible
        Public Property Cached As Boolean Implements ILayer.Cached
        Public Property FeatureClass As IFeatureClass Implements IFeatureLayer.FeatureClass

        Public Property DefinitionExpression As String Implements IFeatureLayerDefinition.DefinitionExpression
            Get
                Return m_definition
            End Get
            Set(value As String)
                m_definition = If(value, "")
            End Set
        End Property

        ''' <summary>The definition expression and the where clause together.</summary>
        Public Function CombinedWhere(ByVal whereClause As String) As String
            Dim d As String = If(m_definition, "").Trim(), w As String = If(whereClause, "").Trim()
            If d = "" Then Return w
            If w = "" Then Return d
            Return "(" & d & ") AND (" & w & ")"
        End Function

        Public Function Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor Implements IFeatureLayer.Search
            If FeatureClass Is Nothing Then Return Nothing
            If queryFilter Is Nothing Then
                If m_definition.Trim() = "" Then Return FeatureClass.Search(Nothing, recycling)
                queryFilter = New QueryFilterClass()
            End If
            ' The caller's filter carries the combined clause during the search only.
            Dim given As String = queryFilter.WhereClause
            Try
                queryFilter.WhereClause = CombinedWhere(given)
                Return FeatureClass.Search(queryFilter, recycling)
            Finally
                queryFilter.WhereClause = given
            End Try
        End Function

        Public Property SelectionSet As ISelectionSet Implements IFeatureSelection.SelectionSet
            Get
                If m_selection Is Nothing AndAlso FeatureClass IsNot Nothing Then m_selection = New GdbSelectionSet(CType(FeatureClass, ITable))
                Return m_selection
            End Get
            Set(value As ISelectionSet)
                m_selection = value
            End Set
        End Property

        Public Sub Clear() Implements IFeatureSelection.Clear
            m_selection = Nothing
        End Sub

        ' The OBJECTIDs of the selection.
        Public Function SelectedOids() As List(Of Integer)
            Dim oids As New List(Of Integer)
            If m_selection Is Nothing Then Return oids
            Dim ids As IEnumIDs = m_selection.IDs
            ids.Reset()
            Dim id As Integer = ids.Next()
            Do While id <> -1
                oids.Add(id)
                id = ids.Next()
            Loop
            Return oids
        End Function

        ''' <summary>Selects the shown features that meet the filter, combined with the current selection by Method.</summary>
        Public Sub SelectFeatures(ByVal Filter As IQueryFilter, ByVal Method As esriSelectionResultEnum, ByVal justOne As Boolean) Implements IFeatureSelection.SelectFeatures
            If FeatureClass Is Nothing Then Exit Sub
            Dim found As New List(Of Integer)
            Dim cursor As IFeatureCursor = Search(Filter, False)
            If cursor IsNot Nothing Then
                Dim f As IFeature = cursor.NextFeature()
                Do While f IsNot Nothing
                    found.Add(f.OID)
                    If justOne Then Exit Do
                    f = cursor.NextFeature()
                Loop
            End If
            Dim current As List(Of Integer) = SelectedOids()
            Dim result As List(Of Integer)
            Select Case Method
                Case esriSelectionResultEnum.esriSelectionResultAdd
                    result = current.Union(found).ToList()
                Case esriSelectionResultEnum.esriSelectionResultSubtract
                    result = current.Except(found).ToList()
                Case esriSelectionResultEnum.esriSelectionResultAnd
                    result = current.Intersect(found).ToList()
                Case esriSelectionResultEnum.esriSelectionResultXOR
                    result = current.Except(found).Union(found.Except(current)).ToList()
                Case Else
                    result = found
            End Select
            Dim s As New GdbSelectionSet(CType(FeatureClass, ITable))
            For Each oid As Integer In result
                s.Add(oid)
            Next
            m_selection = s
        End Sub
    End Class

    Public Class FeatureLayerClass
        Inherits FeatureLayer
    End Class

    ''' <summary>A layer that holds other layers.</summary>
    Public Class GroupLayer
        Implements IGroupLayer, ICompositeLayer

        Private ReadOnly m_layers As New List(Of ILayer)

        Public Property Name As String = "" Implements ILayer.Name
        Public Property Visible As Boolean = True Implements ILayer.Visible
        Public Property Cached As Boolean Implements ILayer.Cached

        Public Sub Add(ByVal layer As ILayer) Implements IGroupLayer.Add
            m_layers.Add(layer)
        End Sub

        Public Sub Delete(ByVal layer As ILayer) Implements IGroupLayer.Delete
            m_layers.Remove(layer)
        End Sub

        Public ReadOnly Property Count As Integer Implements ICompositeLayer.Count
            Get
                Return m_layers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(ByVal index As Integer) As ILayer Implements ICompositeLayer.Layer
            Get
                Return m_layers(index)
            End Get
        End Property
    End Class

    Public Class GroupLayerClass
        Inherits GroupLayer
    End Class

    ''' <summary>A layer of a raster; the host window does not draw its cells.</summary>
    Public Class RasterLayer
        Implements IRasterLayer, IDataLayer

        Private m_raster As IRaster

        Public Property Name As String = "" Implements ILayer.Name
        Public Property Visible As Boolean = True Implements ILayer.Visible
        Public Property Cached As Boolean Implements ILayer.Cached

        Public ReadOnly Property Raster As IRaster Implements IRasterLayer.Raster
            Get
                Return m_raster
            End Get
        End Property

        Public Sub CreateFromRaster(ByVal raster As IRaster) Implements IRasterLayer.CreateFromRaster
            m_raster = raster
            Name = RasterName(raster)
        End Sub

        ' The raster dataset's file name without its extension.
        Private Shared Function RasterName(ByVal raster As IRaster) As String
            Dim r2 As ESRI.ArcGIS.DataSourcesRaster.IRaster2 = TryCast(raster, ESRI.ArcGIS.DataSourcesRaster.IRaster2)
            If r2 Is Nothing OrElse r2.RasterDataset Is Nothing Then Return ""
            Return System.IO.Path.GetFileNameWithoutExtension(r2.RasterDataset.CompleteName)
        End Function
    End Class

    Public Class RasterLayerClass
        Inherits RasterLayer
    End Class

End Namespace
