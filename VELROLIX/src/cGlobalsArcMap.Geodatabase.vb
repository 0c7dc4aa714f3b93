Option Compare Text

Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Classes, tables and rasters of the project geodatabase (or of another one given by its path),
''' the distinct values of a map selection and the 3D lengths.
''' </summary>
Partial Public Class cGlobalsArcMap

    ''' <summary>
    ''' The feature class sName of the geodatabase sGeoPath. The project's own geodatabase is opened
    ''' once (oWorkspace); with bShowError a class that cannot be opened is reported to the user.
    ''' Nothing when it cannot be opened.
    ''' </summary>
    Public Function GetFClassFromGeoDataBase(ByVal sGeoPath As String, ByVal sName As String, Optional ByVal bShowError As Boolean = True) As IFeatureClass
        Try
            Return CType(GetWorkspace(sGeoPath), IFeatureWorkspace).OpenFeatureClass(sName)
        Catch ex As Exception
            Trace.WriteLine(sGeoPath & "\" & sName & ": " & ex.Message, "GetFClassFromGeoDataBase")
            If bShowError Then MsgBox("No se puede abrir la capa " & sName & " de " & sGeoPath & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "SIGOPRAM")
            Return Nothing
        End Try
    End Function

    ''' <summary>The table sName of the geodatabase sGeoPath (a workspace object is also taken), or Nothing when it has none.</summary>
    Public Function GetTableFromGeoDataBase(ByVal oGeo As Object, ByVal sName As String) As ITable
        Try
            Dim oWS As IWorkspace = TryCast(oGeo, IWorkspace)
            If oWS Is Nothing Then oWS = GetWorkspace(CStr(oGeo))
            Return CType(oWS, IFeatureWorkspace).OpenTable(sName)
        Catch ex As Exception
            Trace.WriteLine(CStr(IIf(TypeOf oGeo Is String, oGeo, "")) & "\" & sName & ": " & ex.Message, "GetTableFromGeoDataBase")
            Return Nothing
        End Try
    End Function

    ''' <summary>A cursor on the rows of sTable of the geodatabase sGeoPath meeting sWhere (all when ""), with the fields sSubFields (all when "").</summary>
    Public Function getTabCursorFromGeodatabase2(ByVal sGeoPath As String, ByVal sTable As String, ByVal sWhere As String, ByVal sSubFields As String) As ICursor
        Dim oTable As ITable = GetTableFromGeoDataBase(sGeoPath, sTable)
        If oTable Is Nothing Then Return Nothing
        Dim oFilter As IQueryFilter = New QueryFilter
        If Not sWhere Is Nothing AndAlso sWhere <> "" Then oFilter.WhereClause = sWhere
        If Not sSubFields Is Nothing AndAlso sSubFields <> "" Then oFilter.SubFields = sSubFields
        Return oTable.Search(oFilter, False)
    End Function

    ''' <summary>
    ''' The workspace of the geodatabase sGeoPath: the project's (oWorkspace, opened when it is not
    ''' yet) when the path is the project's, otherwise opened on each call.
    ''' </summary>
    Public Function GetWorkspace(ByVal sGeoPath As String) As IWorkspace
        If sGeoPath Is Nothing OrElse sGeoPath = "" Then sGeoPath = oGlobals.sGeoPath
        If SamePath(sGeoPath, oGlobals.sGeoPath) Then
            If oWorkspace Is Nothing OrElse Not SamePath(oWorkspace.PathName, sGeoPath) Then
                oWorkspace = OpenGeoWorkspace(sGeoPath)
                oTransaction = oWorkspace
            End If
            Return oWorkspace
        End If
        Return OpenGeoWorkspace(sGeoPath)
    End Function

    Private Shared Function SamePath(ByVal s1 As String, ByVal s2 As String) As Boolean
        If s1 Is Nothing Or s2 Is Nothing Then Return False
        Try
            Return String.Equals(System.IO.Path.GetFullPath(RutaLocal(s1)).TrimEnd("\"c, "/"c), System.IO.Path.GetFullPath(RutaLocal(s2)).TrimEnd("\"c, "/"c), StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return String.Equals(s1, s2, StringComparison.OrdinalIgnoreCase)
        End Try
    End Function

    ''' <summary>
    ''' A raster dataset given by its full file name (sPath), or by a folder and the dataset name in it
    ''' (".asc" when the name has no extension). Nothing when it cannot be opened.
    ''' </summary>
    Public Function GetRasterDataset(ByVal sPath As String, Optional ByVal sName As String = "") As IRasterDataset
        If sPath Is Nothing OrElse sPath = "" Then Return Nothing
        sPath = RutaLocal(sPath)
        If sName Is Nothing OrElse sName = "" Then
            Return MODGIS_F.GetRasterDataset(System.IO.Path.GetDirectoryName(sPath), System.IO.Path.GetFileNameWithoutExtension(sPath), System.IO.Path.GetExtension(sPath))
        End If
        Return MODGIS_F.GetRasterDataset(sPath, System.IO.Path.GetFileNameWithoutExtension(sName), System.IO.Path.GetExtension(sName))
    End Function

    ''' <summary>
    ''' Adds the raster dataset to the focus map as a layer named sLayerName; with sGroupName inside the
    ''' group layer of that name (created when missing). An earlier layer of that name is replaced.
    ''' iTransparency is the percentage the layer should be seen through; this map has no such setting.
    ''' </summary>
    Public Sub LoadRasterLayer(ByVal oDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument, ByVal sGroupName As String, ByVal oRasterDS As IRasterDataset,
                               ByVal sLayerName As String, ByVal iTransparency As Integer)
        If oDoc Is Nothing Or oRasterDS Is Nothing Then Exit Sub
        MODGIS_F.RemoveLayer(sLayerName)
        Dim oLayer As IRasterLayer = New RasterLayer
        oLayer.CreateFromRaster(oRasterDS.CreateDefaultRaster)
        oLayer.Name = sLayerName
        Dim oGroup As IGroupLayer = Nothing
        If Not sGroupName Is Nothing AndAlso sGroupName <> "" Then
            For i As Integer = 0 To oDoc.FocusMap.LayerCount - 1
                If TypeOf oDoc.FocusMap.Layer(i) Is IGroupLayer AndAlso UCase(oDoc.FocusMap.Layer(i).Name) = UCase(sGroupName) Then oGroup = oDoc.FocusMap.Layer(i)
            Next
        End If
        If oGroup Is Nothing Then
            oDoc.FocusMap.AddLayer(oLayer)
        Else
            oGroup.Add(oLayer)
        End If
        oDoc.ActiveView.Refresh()
    End Sub

    ''' <summary>The distinct values (as text, sorted) of sField among the features selected in the layer, which belong to oFClass.</summary>
    Public Function GetDistinctValuesFromMapSelection(ByVal oSelection As IFeatureSelection, ByVal oFClass As IFeatureClass, ByVal sField As String) As List(Of String)
        Dim lValues As New List(Of String)
        If oSelection Is Nothing OrElse oSelection.SelectionSet Is Nothing OrElse oFClass Is Nothing Then Return lValues
        Dim iField As Integer = oFClass.FindField(sField)
        If iField < 0 Then Return lValues
        Dim oIDs As IEnumIDs = oSelection.SelectionSet.IDs
        oIDs.Reset()
        Dim iOID As Integer = oIDs.Next
        Do While iOID <> -1
            Dim oFeature As IFeature = oFClass.GetFeature(iOID)
            Dim v As Object = oFeature.Value(iField)
            If Not v Is Nothing AndAlso Not IsDBNull(v) AndAlso CStr(v) <> "" AndAlso Not lValues.Contains(CStr(v)) Then lValues.Add(CStr(v))
            iOID = oIDs.Next
        Loop
        lValues.Sort(StringComparer.OrdinalIgnoreCase)
        Return lValues
    End Function

    ''' <summary>True when the project measures pipes by their 3D length (Meta_General.Use3DLength).</summary>
    Public ReadOnly Property bUse3D As Boolean
        Get
            Return New cMetaGeneral(oGlobals.sGeoPath).bUse3DLength
        End Get
    End Property

    ''' <summary>Length of the feature's line counting the heights (Z) of its vertices; a vertex without Z counts as flat.</summary>
    Public Function Get3DLengthFromFeatuere(ByVal oFeature As IFeature) As Double
        If oFeature Is Nothing OrElse oFeature.Shape Is Nothing Then Return 0
        Dim oGeomColl As IGeometryCollection = TryCast(oFeature.Shape, IGeometryCollection)
        Dim lParts As New List(Of IPointCollection)
        If oGeomColl Is Nothing Then
            lParts.Add(TryCast(oFeature.Shape, IPointCollection))
        Else
            For i As Integer = 0 To oGeomColl.GeometryCount - 1
                lParts.Add(TryCast(oGeomColl.Geometry(i), IPointCollection))
            Next
        End If
        Dim dLength As Double = 0
        For Each oPC As IPointCollection In lParts
            If oPC Is Nothing Then Continue For
            For i As Integer = 1 To oPC.PointCount - 1
                Dim p0 As IPoint = oPC.Point(i - 1), p1 As IPoint = oPC.Point(i)
                Dim dZ As Double = p1.Z - p0.Z
                If Double.IsNaN(dZ) Then dZ = 0
                dLength += Math.Sqrt((p1.X - p0.X) ^ 2 + (p1.Y - p0.Y) ^ 2 + dZ ^ 2)
            Next
        Next
        Return dLength
    End Function

End Class
