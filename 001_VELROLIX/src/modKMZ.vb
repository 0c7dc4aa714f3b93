Option Compare Text

Imports System.IO
Imports System.IO.Compression
Imports System.Xml
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

' Export of the network shown on the map to Google Earth: the KML layer file (which layers, with which
' filter) and the KMZ, a zip holding the KML document doc.kml.
Module modKMZ

    ''' <summary>
    ''' The feature layers to export: those of the group layer KML when the map has it, else every
    ''' feature layer of the map.
    ''' </summary>
    Private Function CapasKML() As List(Of IFeatureLayer)
        Dim oMap As IMap = g_oGlobalsArcGis.oMxDoc.FocusMap
        Dim lCapas As List(Of ILayer) = GetMapLayers(oMap, "KML")
        If lCapas.Count = 0 Then lCapas = GetMapLayers(oMap)
        Return lCapas.OfType(Of IFeatureLayer)().Where(Function(l) l.FeatureClass IsNot Nothing).ToList()
    End Function

    ''' <summary>
    ''' Saves in sLyrFile the layers to export to KML, a line each: the layer's name and its filter
    ''' (definition query), separated by a tab.
    ''' </summary>
    Public Sub SaveKMLLyrFile(ByVal sLyrFile As String)
        Dim sFile As String = RutaLocal(sLyrFile)
        Directory.CreateDirectory(IO.Path.GetDirectoryName(sFile))
        File.WriteAllLines(sFile, CapasKML().Select(Function(l) l.Name & vbTab & CType(l, IFeatureLayerDefinition).DefinitionExpression))
    End Sub

    ''' <summary>
    ''' Writes sKMZFile: a folder per layer named in sLyrFile (every layer to export when that file is
    ''' missing), a placemark per feature meeting the layer's filter, named by its IDNode, IDArc or ID_PAR
    ''' (else its OBJECTID), in longitude/latitude (WGS 84) when the class has a spatial reference.
    ''' </summary>
    Public Sub ExportKMZ(ByVal sLyrFile As String, ByVal sKMZFile As String)
        Dim dicCapas As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim sFile As String = RutaLocal(sLyrFile)
        For Each oCapa As IFeatureLayer In CapasKML()
            dicCapas(oCapa.Name) = CType(oCapa, IFeatureLayerDefinition).DefinitionExpression
        Next
        If File.Exists(sFile) Then
            dicCapas = File.ReadAllLines(sFile).Select(Function(s) s.Split(vbTab(0))).ToDictionary(Function(a) a(0), Function(a) If(a.Length > 1, a(1), ""), StringComparer.OrdinalIgnoreCase)
        End If
        Dim oWGS84 As ISpatialReference = GetSpatialReferenceFromEPSG(4326)
        Using oZip As New ZipArchive(New FileStream(RutaLocal(sKMZFile), FileMode.Create), ZipArchiveMode.Create)
            Using w As XmlWriter = XmlWriter.Create(oZip.CreateEntry("doc.kml").Open(), New XmlWriterSettings With {.Indent = True})
                w.WriteStartElement("kml", "http://www.opengis.net/kml/2.2")
                w.WriteStartElement("Document")
                w.WriteElementString("name", IO.Path.GetFileNameWithoutExtension(sKMZFile))
                For Each oCapa As IFeatureLayer In CapasKML().Where(Function(l) dicCapas.ContainsKey(l.Name))
                    w.WriteStartElement("Folder")
                    w.WriteElementString("name", oCapa.Name)
                    Dim oFilter As IQueryFilter = New QueryFilter
                    If dicCapas(oCapa.Name) <> "" Then oFilter.WhereClause = dicCapas(oCapa.Name)
                    Dim oCur As IFeatureCursor = oCapa.FeatureClass.Search(oFilter, False)
                    Dim oFeat As IFeature = oCur.NextFeature
                    Do Until oFeat Is Nothing
                        If oFeat.Shape IsNot Nothing AndAlso Not oFeat.Shape.IsEmpty Then
                            w.WriteStartElement("Placemark")
                            Dim sNombre As String = CStr(oFeat.OID)
                            For Each sCampo As String In {"IDNode", "IDArc", "ID_PAR"}
                                Dim i As Integer = oFeat.Fields.FindField(sCampo)
                                If i >= 0 AndAlso Not IsDBNull(oFeat.Value(i)) Then sNombre = CStr(oFeat.Value(i)) : Exit For
                            Next
                            w.WriteElementString("name", sNombre)
                            Dim oGeom As IGeometry = oFeat.ShapeCopy
                            If oGeom.SpatialReference IsNot Nothing Then oGeom.Project(oWGS84)
                            EscribeGeometriaKML(w, oGeom)
                            w.WriteEndElement()
                        End If
                        oFeat = oCur.NextFeature
                    Loop
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
                w.WriteEndElement()
            End Using
        End Using
    End Sub

    ''' <summary>A point as a KML Point, a line as a LineString per part, an area as a Polygon per ring.</summary>
    Private Sub EscribeGeometriaKML(ByVal w As XmlWriter, ByVal oGeom As IGeometry)
        If TypeOf oGeom Is IPoint Then
            Dim p As IPoint = CType(oGeom, IPoint)
            w.WriteStartElement("Point")
            w.WriteElementString("coordinates", Coordenadas({p}))
            w.WriteEndElement()
            Exit Sub
        End If
        Dim oPartes As IGeometryCollection = CType(oGeom, IGeometryCollection)
        w.WriteStartElement("MultiGeometry")
        For i As Integer = 0 To oPartes.GeometryCount - 1
            Dim oPuntos As IPointCollection = CType(oPartes.Geometry(i), IPointCollection)
            Dim s As String = Coordenadas(Enumerable.Range(0, oPuntos.PointCount).Select(Function(j) oPuntos.Point(j)))
            If TypeOf oGeom Is IPolygon Then
                w.WriteStartElement("Polygon")
                w.WriteStartElement("outerBoundaryIs")
                w.WriteStartElement("LinearRing")
                w.WriteElementString("coordinates", s)
                w.WriteEndElement()
                w.WriteEndElement()
            Else
                w.WriteStartElement("LineString")
                w.WriteElementString("coordinates", s)
            End If
            w.WriteEndElement()
        Next
        w.WriteEndElement()
    End Sub

    ''' <summary>KML coordinates: "x,y" pairs (longitude, latitude) separated by spaces.</summary>
    Private Function Coordenadas(ByVal lPuntos As IEnumerable(Of IPoint)) As String
        Dim ci As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Return String.Join(" ", lPuntos.Select(Function(p) p.X.ToString(ci) & "," & p.Y.ToString(ci)))
    End Function

End Module
