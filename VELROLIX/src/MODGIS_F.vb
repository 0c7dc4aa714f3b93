Option Compare Text

Imports System.IO
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' GIS functions of the add-in: fields, searches at a point, layers of the map and their filters and
''' selections, terrain values, tables of the project geodatabase and the tool and edit state.
''' </summary>
Module MODGIS_F

#Region "Campos y búsquedas"

    ''' <summary>
    ''' Adds a field to a table or feature class; nothing is done when it already has one of that
    ''' name. The length counts for strings only. oDomain and vDefault are kept by this geodatabase
    ''' neither as domain nor as default: they are only reported when given.
    ''' </summary>
    Public Sub AddField(ByVal oClass As IClass, ByVal sName As String, ByVal eType As esriFieldType, ByVal iLength As Integer, ByVal oDomain As Object, ByVal vDefault As Object)
        If oClass Is Nothing Then Exit Sub
        If oClass.FindField(sName) <> -1 Then Exit Sub
        Dim oField As IFieldEdit = New Field
        oField.Name_2 = sName
        oField.AliasName_2 = sName
        oField.Type_2 = eType
        If eType = esriFieldType.esriFieldTypeString Then oField.Length_2 = IIf(iLength > 0, iLength, 50)
        oField.IsNullable_2 = True
        oClass.AddField(oField)
        If Not oDomain Is Nothing Or Not vDefault Is Nothing Then Trace.WriteLine(sName & ": domain/default not kept", "AddField")
    End Sub

    ''' <summary>
    ''' Features of oFClass that touch the geometry (a point is widened by the search tolerance,
    ''' SearchTolerance) and meet sWhere, with the fields sSubFields (all when ""). iCount returns
    ''' how many there are. With no geometry only sWhere counts.
    ''' </summary>
    Public Function SearchFeature(ByVal oFClass As IFeatureClass, ByVal oGeometry As IGeometry, Optional ByVal sWhere As String = "",
                                  Optional ByVal sSubFields As String = "", Optional ByRef iCount As Integer = -1) As IFeatureCursor
        Dim oFilter As IQueryFilter = SearchFilter(oGeometry, sWhere, sSubFields)
        iCount = oFClass.FeatureCount(oFilter)
        Return oFClass.Search(oFilter, False)
    End Function

    ''' <summary>The filter of SearchFeature: the geometry (a point widened by the search tolerance), the where clause and the fields.</summary>
    Private Function SearchFilter(ByVal oGeometry As IGeometry, ByVal sWhere As String, ByVal sSubFields As String) As IQueryFilter
        Dim oFilter As IQueryFilter
        If oGeometry Is Nothing OrElse oGeometry.IsEmpty Then
            oFilter = New QueryFilter
        Else
            Dim oSFilter As ISpatialFilter = New SpatialFilter
            If TypeOf oGeometry Is IPoint Then
                oSFilter.Geometry = CType(oGeometry, ITopologicalOperator).Buffer(SearchTolerance())
            Else
                oSFilter.Geometry = oGeometry
            End If
            oSFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
            oFilter = oSFilter
        End If
        If Not sWhere Is Nothing AndAlso sWhere <> "" Then oFilter.WhereClause = sWhere
        If Not sSubFields Is Nothing AndAlso sSubFields <> "" Then oFilter.SubFields = sSubFields
        Return oFilter
    End Function

    ''' <summary>As SearchFeature, the cursor for updating the features found.</summary>
    Public Function SearchUpdateFeature(ByVal oFClass As IFeatureClass, ByVal oGeometry As IGeometry, Optional ByVal sWhere As String = "",
                                        Optional ByVal sSubFields As String = "") As IFeatureCursor
        Dim oFilter As IQueryFilter = SearchFilter(oGeometry, sWhere, sSubFields)
        Return oFClass.Update(oFilter, False)
    End Function

    ''' <summary>The spatial reference of an EPSG code (4326 is WGS 84 longitude/latitude).</summary>
    Public Function GetSpatialReferenceFromEPSG(ByVal iEPSG As Integer) As ISpatialReference
        Dim oFactory As ISpatialReferenceFactory2 = New SpatialReferenceEnvironment
        Return oFactory.CreateSpatialReference(iEPSG)
    End Function

    ''' <summary>
    ''' Distance in map units within which a click finds a feature: the snapping tolerance of the
    ''' map window (ModGIS_Snap2.GetSnapTolerance).
    ''' </summary>
    Public Function SearchTolerance() As Double
        Return GetSnapTolerance()
    End Function

    ''' <summary>Largest value of a numeric field (or of the numbers in a text field such as IDNode) among the rows meeting sWhere; 0 when there is none.</summary>
    Public Function GetMaxValue(ByVal oClass As Object, ByVal sField As String, ByVal sWhere As String) As Long
        Dim oFilter As IQueryFilter = New QueryFilter
        If sWhere <> "" Then oFilter.WhereClause = sWhere
        oFilter.SubFields = sField
        Dim oCursor As ICursor = CType(oClass, ITable).Search(oFilter, False)
        Dim iField As Integer = oCursor.FindField(sField)
        If iField < 0 Then Return 0
        Dim lMax As Long = 0
        Dim oRow As IRow = oCursor.NextRow
        Do While Not oRow Is Nothing
            Dim v As Object = oRow.Value(iField)
            If Not v Is Nothing AndAlso Not IsDBNull(v) Then
                Dim d As Double
                If Double.TryParse(CStr(v), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) OrElse
                   Double.TryParse(CStr(v), d) Then
                    If d > lMax Then lMax = CLng(Math.Floor(d))
                End If
            End If
            oRow = oCursor.NextRow
        Loop
        Return lMax
    End Function

    ''' <summary>Largest numeric value of the field among the rows meeting sWhere (0 when none), as GetMaxValue.</summary>
    Public Function GetMaxValue2(ByVal oClass As Object, ByVal sField As String, ByVal sWhere As String) As Long
        Return GetMaxValue(oClass, sField, sWhere)
    End Function

#End Region

#Region "Capas del mapa"

    ''' <summary>
    ''' The layer of the focus map with that name (ignoring case), looking inside group layers;
    ''' else the feature layer whose feature class has that name. Nothing when there is none.
    ''' </summary>
    Public Function GetFlayer(ByVal sLayerName As String) As ILayer
        If g_oGlobalsArcGis Is Nothing OrElse g_oGlobalsArcGis.oMxDoc Is Nothing Then Return Nothing
        Return GetFlayer(g_oGlobalsArcGis.oMxDoc, sLayerName, "", "")
    End Function

    ''' <summary>
    ''' The layer sLayerName of the document's focus map; with sGroupName, only inside the group layer
    ''' of that name (the whole map when it has no such group: a document holding the project's layers
    ''' ungrouped); with sGeoPath, only a feature layer whose class is in that geodatabase.
    ''' </summary>
    Public Function GetFlayer(ByVal oMxDoc As IMxDocument, ByVal sLayerName As String, ByVal sGroupName As String, ByVal sGeoPath As String) As ILayer
        If oMxDoc Is Nothing OrElse oMxDoc.FocusMap Is Nothing Then Return Nothing
        Dim lLayers As List(Of ILayer) = GetMapLayers(oMxDoc.FocusMap, sGroupName)
        If lLayers.Count = 0 Then lLayers = GetMapLayers(oMxDoc.FocusMap)
        For Each oLayer As ILayer In lLayers
            If UCase(oLayer.Name) = UCase(sLayerName) AndAlso LayerInGeo(oLayer, sGeoPath) Then Return oLayer
        Next
        For Each oLayer As ILayer In lLayers
            If TypeOf oLayer Is IFeatureLayer AndAlso Not CType(oLayer, IFeatureLayer).FeatureClass Is Nothing Then
                If UCase(CType(CType(oLayer, IFeatureLayer).FeatureClass, IDataset).Name) = UCase(sLayerName) AndAlso LayerInGeo(oLayer, sGeoPath) Then Return oLayer
            End If
        Next
        Return Nothing
    End Function

    Private Function LayerInGeo(ByVal oLayer As ILayer, ByVal sGeoPath As String) As Boolean
        If sGeoPath Is Nothing OrElse sGeoPath = "" Then Return True
        If Not TypeOf oLayer Is IFeatureLayer Then Return False
        Dim oFClass As IFeatureClass = CType(oLayer, IFeatureLayer).FeatureClass
        If oFClass Is Nothing Then Return False
        Return String.Equals(System.IO.Path.GetFullPath(RutaLocal(CType(oFClass, IDataset).Workspace.PathName)), System.IO.Path.GetFullPath(RutaLocal(sGeoPath)), StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>The layers of the map, group layers opened (the groups too); with sGroupName only the layers inside that group.</summary>
    Public Function GetMapLayers(ByVal oMap As IMap, Optional ByVal sGroupName As String = "") As List(Of ILayer)
        Dim lLayers As New List(Of ILayer)
        For i As Integer = 0 To oMap.LayerCount - 1
            CollectLayers(oMap.Layer(i), sGroupName, sGroupName = "" OrElse sGroupName Is Nothing, lLayers)
        Next
        Return lLayers
    End Function

    Private Sub CollectLayers(ByVal oLayer As ILayer, ByVal sGroupName As String, ByVal bInGroup As Boolean, ByVal lLayers As List(Of ILayer))
        If oLayer Is Nothing Then Exit Sub
        If bInGroup Then lLayers.Add(oLayer)
        If TypeOf oLayer Is ICompositeLayer Then
            Dim oComposite As ICompositeLayer = oLayer
            Dim bInside As Boolean = bInGroup OrElse UCase(oLayer.Name) = UCase(sGroupName)
            For j As Integer = 0 To oComposite.Count - 1
                CollectLayers(oComposite.Layer(j), sGroupName, bInside, lLayers)
            Next
        End If
    End Sub

    ''' <summary>The selection of the feature layer sLayerName of the focus map, or Nothing when there is no such layer.</summary>
    Public Function GetSelectedFeatures(ByVal sLayerName As String) As IFeatureSelection
        Return TryCast(GetFlayer(sLayerName), IFeatureSelection)
    End Function

    ''' <summary>Selects the features of the layer meeting sWhere (new, added or removed as eMethod says) and, with bRefresh, redraws the map.</summary>
    Public Sub SelectFeatureByAtribute(ByVal oMxDoc As IMxDocument, ByVal oLayer As ILayer, ByVal sWhere As String,
                                       ByVal eMethod As esriSelectionResultEnum, ByVal bRefresh As Boolean)
        Dim oSelection As IFeatureSelection = TryCast(oLayer, IFeatureSelection)
        If oSelection Is Nothing Then Exit Sub
        Dim oFilter As IQueryFilter = New QueryFilter
        oFilter.WhereClause = sWhere
        oSelection.SelectFeatures(oFilter, eMethod, False)
        If bRefresh AndAlso Not oMxDoc Is Nothing Then oMxDoc.ActiveView.PartialRefresh(ESRI.ArcGIS.Carto.esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Joins sWhere to the definition expression of the layer sLayerName with sOperator ("AND",
    ''' "OR"); an empty expression, or sOperator "", makes sWhere the whole definition. The map is
    ''' redrawn.
    ''' </summary>
    Public Sub FiltraLayer(ByVal sLayerName As String, ByVal sOperator As String, ByVal sWhere As String)
        Dim oDef As IFeatureLayerDefinition = TryCast(GetFlayer(sLayerName), IFeatureLayerDefinition)
        If oDef Is Nothing Then Exit Sub
        Dim sDef As String = Trim(oDef.DefinitionExpression)
        If sDef = "" Or sDef = "1=1" Or Trim(sOperator) = "" Then
            oDef.DefinitionExpression = sWhere
        Else
            oDef.DefinitionExpression = "(" & sDef & ") " & Trim(sOperator) & " (" & sWhere & ")"
        End If
        RefreshMap()
    End Sub

    ''' <summary>Removes the definition expression of the layer sLayerName, so it shows all its features again.</summary>
    Public Sub FiltraLayerClear(ByVal sLayerName As String)
        Dim oDef As IFeatureLayerDefinition = TryCast(GetFlayer(sLayerName), IFeatureLayerDefinition)
        If oDef Is Nothing Then Exit Sub
        oDef.DefinitionExpression = ""
        RefreshMap()
    End Sub

    Private Sub RefreshMap()
        If Not g_oGlobalsArcGis Is Nothing AndAlso Not g_oGlobalsArcGis.oMxDoc Is Nothing Then g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
    End Sub

    ''' <summary>
    ''' Removes from the focus map the layer sLayerName (every one of that name, inside group layers
    ''' too) and returns the position the first one had among the map's layers, -1 when there was none.
    ''' </summary>
    Public Function RemoveLayer(ByVal sLayerName As String) As Integer
        If g_oGlobalsArcGis Is Nothing OrElse g_oGlobalsArcGis.oMxDoc Is Nothing Then Return -1
        Dim oMap As IMap = g_oGlobalsArcGis.oMxDoc.FocusMap
        Dim iPos As Integer = -1
        For i As Integer = oMap.LayerCount - 1 To 0 Step -1
            Dim oLayer As ILayer = oMap.Layer(i)
            If UCase(oLayer.Name) = UCase(sLayerName) Then
                oMap.DeleteLayer(oLayer)
                iPos = i
            ElseIf TypeOf oLayer Is IGroupLayer Then
                Dim oComposite As ICompositeLayer = oLayer
                For j As Integer = oComposite.Count - 1 To 0 Step -1
                    If UCase(oComposite.Layer(j).Name) = UCase(sLayerName) Then
                        CType(oLayer, IGroupLayer).Delete(oComposite.Layer(j))
                        iPos = i
                    End If
                Next
            End If
        Next
        If iPos >= 0 Then g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
        Return iPos
    End Function

    ''' <summary>
    ''' Adds to the focus map the data of sFolder\sFile as a layer named sLayerName: a raster grid
    ''' (.asc) as a raster layer, a class of a geodatabase (sFolder the .mdb/.gdb, sFile the class) as
    ''' a feature layer, a layer file (.lyr) as the layer it holds, whose layers without data take the
    ''' class of their name from the project's geodatabase. bVisible sets the layer's visibility; the other
    ''' flags (expanded in the table of contents, cached, selectable) and the position have no
    ''' counterpart in this map, which adds layers on top.
    ''' </summary>
    Public Function AddLayer(ByVal sFolder As String, ByVal sFile As String, ByVal iPos As Integer, ByVal sLayerName As String,
                             Optional ByVal bVisible As Boolean = True, Optional ByVal bExpanded As Boolean = True,
                             Optional ByVal bCached As Boolean = True, Optional ByVal bSelectable As Boolean = False) As ILayer
        If g_oGlobalsArcGis Is Nothing OrElse g_oGlobalsArcGis.oMxDoc Is Nothing Then Return Nothing
        sFolder = RutaLocal(sFolder)
        Dim sPath As String = sFolder
        If Not sFile Is Nothing AndAlso sFile <> "" AndAlso Not sFolder.EndsWith(sFile, StringComparison.OrdinalIgnoreCase) Then sPath = System.IO.Path.Combine(sFolder, sFile)
        Dim oLayer As ILayer = Nothing
        Try
            If sFolder.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase) Or sFolder.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) Then
                Dim oFLayer As IFeatureLayer = New FeatureLayer
                oFLayer.FeatureClass = CType(cGlobalsArcMap.OpenGeoWorkspace(sFolder), IFeatureWorkspace).OpenFeatureClass(sFile)
                oLayer = oFLayer
            ElseIf sPath.EndsWith(".lyr", StringComparison.OrdinalIgnoreCase) Then
                Dim oLayerFile As ILayerFile = New LayerFile
                oLayerFile.Open(sPath)
                oLayer = oLayerFile.Layer
                Dim lLayers As New List(Of ILayer) From {oLayer}
                If TypeOf oLayer Is ICompositeLayer Then
                    For i As Integer = 0 To CType(oLayer, ICompositeLayer).Count - 1
                        lLayers.Add(CType(oLayer, ICompositeLayer).Layer(i))
                    Next
                End If
                For Each oFLayer As IFeatureLayer In lLayers.OfType(Of IFeatureLayer)()
                    If oFLayer.FeatureClass Is Nothing Then oFLayer.FeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, oFLayer.Name, True)
                Next
            Else
                Dim oRDS As IRasterDataset = GetRasterDataset(System.IO.Path.GetDirectoryName(sPath), System.IO.Path.GetFileNameWithoutExtension(sPath), System.IO.Path.GetExtension(sPath))
                If oRDS Is Nothing Then Return Nothing
                Dim oRLayer As IRasterLayer = New RasterLayer
                oRLayer.CreateFromRaster(oRDS.CreateDefaultRaster)
                oLayer = oRLayer
            End If
        Catch ex As Exception
            g_oGlobalsArcGis.oStatusBar.Message(0) = sPath & ": " & ex.Message
            Return Nothing
        End Try
        oLayer.Name = sLayerName
        oLayer.Visible = bVisible
        oLayer.Cached = bCached
        g_oGlobalsArcGis.oMxDoc.FocusMap.AddLayer(oLayer)
        g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
        Return oLayer
    End Function

    ''' <summary>
    ''' Lets the user choose one dataset with the catalog dialog titled sTitle: iTipo 1 lists tables,
    ''' any other value every dataset (rasters, classes). Nothing when the user cancels.
    ''' </summary>
    Public Function GetGxLayerGxDialog(ByVal sTitle As String, ByVal iTipo As Integer) As ESRI.ArcGIS.Catalog.IGxObject
        Dim oDialog As ESRI.ArcGIS.CatalogUI.IGxDialog = New ESRI.ArcGIS.CatalogUI.GxDialog
        oDialog.AllowMultiSelect = False
        oDialog.Title = sTitle
        If iTipo = 1 Then oDialog.ObjectFilter = New ESRI.ArcGIS.CatalogUI.GxFilterTables
        Dim oSel As ESRI.ArcGIS.Catalog.IEnumGxObject = Nothing
        If Not oDialog.DoModalOpen(0, oSel) OrElse oSel Is Nothing Then Return Nothing
        oSel.Reset()
        Return oSel.Next
    End Function

    ''' <summary>Zooms the map to the features selected in its feature layers (a little wider); nothing when none is selected.</summary>
    Public Sub ZoomSelectFeatures()
        Dim oEnv As IEnvelope = Nothing
        For Each oLayer As ILayer In GetMapLayers(g_oGlobalsArcGis.oMxDoc.FocusMap)
            Dim oSel As IFeatureSelection = TryCast(oLayer, IFeatureSelection)
            Dim oFLayer As IFeatureLayer = TryCast(oLayer, IFeatureLayer)
            If oSel Is Nothing OrElse oFLayer Is Nothing OrElse oFLayer.FeatureClass Is Nothing OrElse oSel.SelectionSet Is Nothing Then Continue For
            Dim oIDs As IEnumIDs = oSel.SelectionSet.IDs
            oIDs.Reset()
            Dim iOID As Integer = oIDs.Next
            Do While iOID <> -1
                Dim oShape As IGeometry = oFLayer.FeatureClass.GetFeature(iOID).Shape
                If Not oShape Is Nothing AndAlso Not oShape.IsEmpty Then
                    Dim e As IEnvelope = oShape.Envelope
                    If oEnv Is Nothing Then
                        oEnv = New Envelope
                        oEnv.PutCoords(e.XMin, e.YMin, e.XMax, e.YMax)
                    Else
                        oEnv.PutCoords(Math.Min(oEnv.XMin, e.XMin), Math.Min(oEnv.YMin, e.YMin), Math.Max(oEnv.XMax, e.XMax), Math.Max(oEnv.YMax, e.YMax))
                    End If
                End If
                iOID = oIDs.Next
            Loop
        Next
        If oEnv Is Nothing Then Exit Sub
        Dim dMargen As Double = Math.Max(Math.Max(oEnv.Width, oEnv.Height) * 0.1, 1)
        oEnv.PutCoords(oEnv.XMin - dMargen, oEnv.YMin - dMargen, oEnv.XMax + dMargen, oEnv.YMax + dMargen)
        g_oGlobalsArcGis.oMxDoc.ActiveView.Extent = oEnv
        g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
    End Sub

#End Region

#Region "Google Earth"

    ''' <summary>
    ''' The symbology of the KML group layer as a layer file (.lyr): layer files are the host's format,
    ''' which is not written here; the status bar says so and the file is left as it is.
    ''' </summary>
    Public Sub SaveKMLLyrFile(ByVal sLyrFile As String)
        g_oGlobalsArcGis.oStatusBar.Message(0) = "No se guarda la simbología en " & sLyrFile
    End Sub

    ''' <summary>
    ''' Writes the features of the layers inside the group layer KML (the group that sLyrFile loads; the
    ''' map's layers when it has no such group, as when the host cannot read that layer file) to
    ''' the Google Earth file sKmzFile (a zip holding doc.kml): one folder per layer, one placemark per
    ''' feature, named by its first text field, in WGS 84 longitude/latitude.
    ''' </summary>
    Public Sub ExportKMZ(ByVal sLyrFile As String, ByVal sKmzFile As String)
        Dim oWGS84 As ISpatialReference = GetSpatialReferenceFromEPSG(4326)
        Dim ci As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
        sb.AppendLine("<kml xmlns=""http://www.opengis.net/kml/2.2""><Document><name>" & Security.SecurityElement.Escape(g_oGlobals.sSimulName) & "</name>")
        Dim lLayers As List(Of ILayer) = GetMapLayers(g_oGlobalsArcGis.oMxDoc.FocusMap, "KML")
        If lLayers.Count = 0 Then lLayers = GetMapLayers(g_oGlobalsArcGis.oMxDoc.FocusMap)
        For Each oLayer As ILayer In lLayers
            Dim oFLayer As IFeatureLayer = TryCast(oLayer, IFeatureLayer)
            If oFLayer Is Nothing OrElse oFLayer.FeatureClass Is Nothing OrElse Not oFLayer.Visible Then Continue For
            sb.AppendLine("<Folder><name>" & Security.SecurityElement.Escape(oLayer.Name) & "</name>")
            Dim oCursor As IFeatureCursor = oFLayer.Search(Nothing, False)
            Dim iName As Integer = -1
            For i As Integer = 0 To oCursor.Fields.FieldCount - 1
                If oCursor.Fields.Field(i).Type = esriFieldType.esriFieldTypeString Then iName = i : Exit For
            Next
            Dim oFeature As IFeature = oCursor.NextFeature
            Do While Not oFeature Is Nothing
                Dim oShape As IGeometry = oFeature.ShapeCopy
                If Not oShape Is Nothing AndAlso Not oShape.IsEmpty Then
                    oShape.Project(oWGS84)
                    Dim sName As String = IIf(iName >= 0, CStr(oFeature.Value(iName) & ""), CStr(oFeature.OID))
                    sb.Append("<Placemark><name>" & Security.SecurityElement.Escape(sName) & "</name>")
                    sb.Append(KmlGeometry(oShape, ci))
                    sb.AppendLine("</Placemark>")
                End If
                oFeature = oCursor.NextFeature
            Loop
            sb.AppendLine("</Folder>")
        Next
        sb.AppendLine("</Document></kml>")
        Dim sPath As String = RutaLocal(sKmzFile)
        If File.Exists(sPath) Then File.Delete(sPath)
        Using oZip As System.IO.Compression.ZipArchive = New System.IO.Compression.ZipArchive(File.Create(sPath), System.IO.Compression.ZipArchiveMode.Create)
            Using w As New StreamWriter(oZip.CreateEntry("doc.kml").Open(), New System.Text.UTF8Encoding(False))
                w.Write(sb.ToString)
            End Using
        End Using
    End Sub

    ''' <summary>The KML element of a geometry: a point, a line per part, or a polygon per ring.</summary>
    Private Function KmlGeometry(ByVal oShape As IGeometry, ByVal ci As Globalization.CultureInfo) As String
        If TypeOf oShape Is IPoint Then
            Dim p As IPoint = oShape
            Return "<Point><coordinates>" & p.X.ToString(ci) & "," & p.Y.ToString(ci) & "</coordinates></Point>"
        End If
        Dim lParts As New List(Of IPointCollection)
        Dim oColl As IGeometryCollection = TryCast(oShape, IGeometryCollection)
        If oColl Is Nothing Then
            lParts.Add(TryCast(oShape, IPointCollection))
        Else
            For i As Integer = 0 To oColl.GeometryCount - 1
                lParts.Add(TryCast(oColl.Geometry(i), IPointCollection))
            Next
        End If
        Dim bPolygon As Boolean = TypeOf oShape Is IPolygon
        Dim sb As New System.Text.StringBuilder("<MultiGeometry>")
        For Each oPC As IPointCollection In lParts
            If oPC Is Nothing Then Continue For
            Dim lCoords As New List(Of String)
            For i As Integer = 0 To oPC.PointCount - 1
                lCoords.Add(oPC.Point(i).X.ToString(ci) & "," & oPC.Point(i).Y.ToString(ci))
            Next
            If bPolygon Then
                sb.Append("<Polygon><outerBoundaryIs><LinearRing><coordinates>" & String.Join(" ", lCoords) & "</coordinates></LinearRing></outerBoundaryIs></Polygon>")
            Else
                sb.Append("<LineString><coordinates>" & String.Join(" ", lCoords) & "</coordinates></LineString>")
            End If
        Next
        Return sb.Append("</MultiGeometry>").ToString
    End Function

#End Region

#Region "Rasters"

    ''' <summary>
    ''' Terrain value at a point in the vector reference: the point is taken to the raster's reference
    ''' (for the project's terrain model) and the cell under it read (band 0). -9999 outside the raster or on a cell without data.
    ''' </summary>
    Public Function GetPixelValue(ByVal oRaster As IRaster2, ByVal oPoint As IPoint, ByVal oSRVector As ISpatialReference) As Double
        Const NO_DATA As Double = -9999
        If oRaster Is Nothing OrElse oPoint Is Nothing Then Return NO_DATA
        Dim oPt As IPoint = oPoint
        ' The reference of the project's terrain model is known (oSRRaster); other rasters are read
        ' in the vector reference.
        Dim oSRRaster As ISpatialReference = Nothing
        If Not g_oGlobalsArcGis Is Nothing AndAlso oRaster Is g_oGlobalsArcGis.oMDT Then oSRRaster = g_oGlobalsArcGis.oSRRaster
        If Not oSRVector Is Nothing AndAlso Not oSRRaster Is Nothing Then oPt = ProjectPoint(oPoint, oSRVector, oSRRaster)
        Dim iCol As Integer = oRaster.ToPixelColumn(oPt.X)
        Dim iRow As Integer = oRaster.ToPixelRow(oPt.Y)
        Dim oProps As IRasterProps = TryCast(oRaster, IRasterProps)
        If Not oProps Is Nothing Then
            If iCol < 0 Or iRow < 0 Or iCol >= oProps.Width Or iRow >= oProps.Height Then Return NO_DATA
        End If
        Dim v As Object
        Try
            v = oRaster.GetPixelValue(0, iCol, iRow)
        Catch ex As Exception
            Return NO_DATA
        End Try
        If v Is Nothing OrElse IsDBNull(v) OrElse Not IsNumeric(v) Then Return NO_DATA
        If Not oProps Is Nothing AndAlso Not oProps.NoDataValue Is Nothing AndAlso IsNumeric(oProps.NoDataValue) AndAlso CDbl(v) = CDbl(oProps.NoDataValue) Then Return NO_DATA
        Return CDbl(v)
    End Function

    ''' <summary>A copy of the point (X, Y, Z, M) taken from the reference oFrom to oTo.</summary>
    Public Function ProjectPoint(ByVal oPoint As IPoint, ByVal oFrom As ISpatialReference, ByVal oTo As ISpatialReference) As IPoint
        Dim oNew As IPoint = New Point
        CType(oNew, IZAware).ZAware = True
        CType(oNew, IMAware).MAware = True
        oNew.PutCoords(oPoint.X, oPoint.Y)
        oNew.Z = oPoint.Z
        oNew.M = oPoint.M
        If oFrom Is Nothing Or oTo Is Nothing Then Return oNew
        oNew.SpatialReference = oFrom
        oNew.Project(oTo)
        Return oNew
    End Function

    ''' <summary>
    ''' A raster of nCols x nRows cells of dCellSize whose lower-left corner is (dX, dY), kept in
    ''' memory (no file), one band of 32-bit integers, to be filled with IRasterEdit.
    ''' </summary>
    Public Function CreateInMemoryRasterDS(ByVal sName As String, ByVal dX As Double, ByVal dY As Double, ByVal nCols As Long, ByVal nRows As Long,
                                           ByVal dCellSize As Double, ByVal oSR As ISpatialReference) As IRasterDataset
        Dim oWSF As IWorkspaceFactory = New RasterWorkspaceFactory
        Dim oRWS As IRasterWorkspace2 = oWSF.OpenFromFile(System.IO.Path.GetTempPath, 0)
        Dim oOrigin As IPoint = New Point
        oOrigin.PutCoords(dX, dY)
        Return oRWS.CreateRasterDataset(sName, "MEM", oOrigin, CInt(nCols), CInt(nRows), dCellSize, dCellSize, 1, rstPixelType.PT_LONG, oSR, False)
    End Function

    ''' <summary>The raster dataset sName & sExtension of the folder sFolder (".asc" when sExtension is ""), or Nothing when it cannot be opened.</summary>
    Public Function GetRasterDataset(ByVal sFolder As String, ByVal sName As String, ByVal sExtension As String) As IRasterDataset
        sFolder = RutaLocal(sFolder)
        Try
            If Not sExtension Is Nothing AndAlso sExtension <> "" AndAlso Not sExtension.StartsWith(".") Then sExtension = "." & sExtension
            If sExtension Is Nothing OrElse sExtension = "" Then sExtension = IIf(File.Exists(System.IO.Path.Combine(sFolder, sName)), "", ".asc")
            Dim oWSF As IWorkspaceFactory = New RasterWorkspaceFactory
            Dim oRWS As IRasterWorkspace = oWSF.OpenFromFile(sFolder, 0)
            Return oRWS.OpenRasterDataset(sName & sExtension)
        Catch ex As Exception
            Trace.WriteLine(sFolder & " " & sName & sExtension & ": " & ex.Message, "GetRasterDataset")
            Return Nothing
        End Try
    End Function

#End Region

#Region "Tablas de la geodatabase"

    ''' <summary>The table sTable of the geodatabase sGeoPath (a .mdb file or a .gdb folder).</summary>
    Public Function GetTableFromGeoDataBase(ByVal sGeoPath As String, ByVal sTable As String) As ITable
        Return g_oGlobalsArcGis.GetTableFromGeoDataBase(sGeoPath, sTable)
    End Function

    ''' <summary>
    ''' A cursor on the rows of sTable of the geodatabase sGeoPath meeting sWhere (all when ""), for
    ''' update with bUpdate, with the fields sSubFields (all when ""). sPrefix and sPostfix are the
    ''' clauses a host query filter may carry before and after the fields (DISTINCT, ORDER BY): this
    ''' geodatabase's filters have none, so a given one is reported and not applied.
    ''' </summary>
    Public Function getTabCursorFromGeodatabase(ByVal sGeoPath As String, ByVal sTable As String, ByVal sWhere As String, ByVal bUpdate As Boolean,
                                                ByVal sSubFields As String, ByVal sPrefix As String, ByVal sPostfix As String) As ICursor
        Dim oTable As ITable = g_oGlobalsArcGis.GetTableFromGeoDataBase(sGeoPath, sTable)
        Dim oFilter As IQueryFilter = New QueryFilter
        If Not sWhere Is Nothing AndAlso sWhere <> "" Then oFilter.WhereClause = sWhere
        If Not sSubFields Is Nothing AndAlso sSubFields <> "" Then oFilter.SubFields = sSubFields
        If sPrefix & sPostfix <> "" Then Trace.WriteLine(sTable & ": " & sPrefix & " " & sPostfix & " not applied", "getTabCursorFromGeodatabase")
        If bUpdate Then Return oTable.Update(oFilter, False)
        Return oTable.Search(oFilter, False)
    End Function

    ''' <summary>
    ''' "Renumerar red": with bRenumera, gives the nodes of the geodatabase sGeoPath IDNode lMinNodos,
    ''' lMinNodos+1... and the arcs IDArc lMinArcos... (in object id order), the arcs' end nodes (NINI,
    ''' NFIN) following; without it nothing changes. lMinOtros is the first id of other classes, none of
    ''' which is numbered here.
    ''' </summary>
    Public Sub Recodifica_OIDs(ByVal sGeoPath As String, ByVal bRenumera As Boolean, ByVal lMinArcos As Long, ByVal lMinNodos As Long, ByVal lMinOtros As Long)
        If Not bRenumera Then Exit Sub
        Dim oFW As IFeatureWorkspace = g_oGlobalsArcGis.GetWorkspace(sGeoPath)
        Dim oNodos As IFeatureClass = oFW.OpenFeatureClass("Nodos")
        Dim oArcos As IFeatureClass = oFW.OpenFeatureClass("Arcos")
        Dim dicNodos As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim oCursor As IFeatureCursor = oNodos.Update(Nothing, False)
        Dim iID As Integer = oCursor.FindField("IDNode")
        Dim lNext As Long = lMinNodos - 1
        Dim oFeature As IFeature = oCursor.NextFeature
        Do While Not oFeature Is Nothing
            lNext += 1
            Dim sOld As String = IIf(IsDBNull(oFeature.Value(iID)), "", CStr(oFeature.Value(iID)))
            If sOld <> "" AndAlso Not dicNodos.ContainsKey(sOld) Then dicNodos.Add(sOld, CStr(lNext))
            oFeature.Value(iID) = CStr(lNext)
            oCursor.UpdateFeature(oFeature)
            oFeature = oCursor.NextFeature
        Loop
        oCursor = oArcos.Update(Nothing, False)
        Dim iArc As Integer = oCursor.FindField("IDArc"), iIni As Integer = oCursor.FindField("NINI"), iFin As Integer = oCursor.FindField("NFIN")
        lNext = lMinArcos - 1
        oFeature = oCursor.NextFeature
        Do While Not oFeature Is Nothing
            lNext += 1
            oFeature.Value(iArc) = CStr(lNext)
            For Each i As Integer In New Integer() {iIni, iFin}
                If i >= 0 AndAlso Not IsDBNull(oFeature.Value(i)) AndAlso dicNodos.ContainsKey(CStr(oFeature.Value(i))) Then oFeature.Value(i) = dicNodos(CStr(oFeature.Value(i)))
            Next
            oCursor.UpdateFeature(oFeature)
            oFeature = oCursor.NextFeature
        Loop
    End Sub

#End Region

#Region "Herramientas y edición"

    ''' <summary>Leaves the application without a current tool (the pointer), so the active tool is deactivated; with bRefresh the map is redrawn.</summary>
    Public Sub DeactivateTool(ByVal oApp As IApplication, Optional ByVal bRefresh As Boolean = False)
        If oApp Is Nothing Then Exit Sub
        oApp.CurrentTool = Nothing
        If bRefresh AndAlso TypeOf oApp.Document Is IMxDocument Then CType(oApp.Document, IMxDocument).ActiveView.Refresh()
    End Sub

    ''' <summary>
    ''' Ends the edits of the project geodatabase: a transaction left open by a tool is committed, so
    ''' what it stored is kept.
    ''' </summary>
    Public Sub StopEditing()
        If g_oGlobalsArcGis Is Nothing OrElse g_oGlobalsArcGis.oTransaction Is Nothing Then Exit Sub
        If g_oGlobalsArcGis.oTransaction.InTransaction Then g_oGlobalsArcGis.oTransaction.CommitTransaction()
    End Sub

#End Region

End Module
