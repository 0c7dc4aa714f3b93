' Inserts a drawn polyline into the network's arc feature class as a chain of connected arcs,
' keeping the in-memory project in step. InsertarTramoV2RI first classifies the line with
' GetInsertTramoArcTipus. It then gathers split points: existing nodes the line crosses, the
' line's ends, and, when bEmpalmaIntersecciones is set, its crossings with network arcs. It
' creates a node at each point with CreaNodo_, splits the line there, and numbers the pieces on
' from the highest IDArc. IsertarArcoMultiples writes each piece, mirrors it into oProjecte.lArcos
' and reverses the unconnected arcs that run into its end node. Everything runs inside
' g_oGlobalsArcGis.oTransaction. Option Compare Text makes every string = and <> in the module
' case-insensitive, including the TIPUS and RED tests.
Option Compare Text

Imports System.Collections.Generic
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.SystemUI
Imports System.Windows.Forms
Imports System.Reflection

Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports System.Runtime.InteropServices
Imports System.Data.OleDb


Partial Module modGIS_Editor

   ''' <summary>
   ''' Returns True only after the transaction commits. It returns False when GetInsertTramoArcTipus
   ''' yields Nothing or when any exception is caught. lInsertedNodes is always replaced with a new
   ''' list, which receives the end node of each inserted piece in split order.
   ''' theStartEmpalmeIDNode is set to the start node's ID, or, when that ID is empty, to the begin
   ''' node of the first piece.
   ''' </summary>
   Public Function InsertarTramoV2RI(ByVal theFeedBackPolyline As IPolyline, ByVal oProjecte As cProjecte, ByVal bEmpalmaIntersecciones As Boolean, ByRef lInsertedNodes As List(Of cNodos), ByVal TagInsertedArc As String, Optional ByRef theStartEmpalmeIDNode As String = "") As Boolean
      Try
         lInsertedNodes = New List(Of cNodos)

         Dim d As Date = Now
         Dim d2 As Date
         Dim b As Boolean = oProjecte.bUse3DLength

         Dim bEsRevesOriginal As Boolean
         Dim theStartNode As cNodos
         Dim theEndNode As cNodos
         Dim theFirstConectedArc As cArcos
         Dim theLastConectedArc As cArcos

         Dim theStraightArc As cArcos

         ' The ByRef arguments come back filled: bEsRevesOriginal, both end nodes and the first
         ' and last connected arcs. The returned arc's RED is given to every new piece.
         theStraightArc = GetInsertTramoArcTipus(theFeedBackPolyline, oProjecte, bEsRevesOriginal, theStartNode,
                                                          theEndNode, theFirstConectedArc, theLastConectedArc)

         If theStraightArc Is Nothing Then Return False

         If theStartNode IsNot Nothing Then theStartEmpalmeIDNode = theStartNode.IDNode

         If theStraightArc IsNot Nothing Then

            ' Committed near the end of the method and aborted in the Catch, so the node and arc
            ' edits below stand or fall together.
            g_oGlobalsArcGis.oTransaction.StartTransaction()

            ' Keys are node IDs, the placeholders "0" and "1", or "#<vertex index>" for the drawn
            ' ends. Only the point values are used later, where they are appended to the
            ' multipoint as split points.
            Dim dicNodeIDPoint As New Dictionary(Of String, Object)
            Dim oIPoint As IPoint
            Dim oTopologicalOperator As ITopologicalOperator

            ' This is the same object as theFeedBackPolyline viewed as a point collection, so it
            ' also sees the later in-place reversal and split.
            Dim oPloyline As IPointCollection = theFeedBackPolyline ' lo pongo espefico para extraer los nodos, 
            Dim oMultipoint As IPointCollection = New Multipoint

            ' The filter is used only in the bEmpalmaIntersecciones branches. Its Geometry is set
            ' once, to the drawn line, and is reused for the arc search with a new WhereClause.
            Dim oSpatialFilter As ISpatialFilter = New SpatialFilter
            oSpatialFilter.SubFields = "RED,CONECT, TIPUS, IDNODE"
            oSpatialFilter.WhereClause = "CONECT='NO' AND RED='" & "?" & "'"
            oSpatialFilter.SubFields = ""
            oSpatialFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects

            oIPoint = New Point

            If bEmpalmaIntersecciones Then
               ' Ahora introducimos los nodos que topologicamente se intersectan con la linea introducida
               ' en el diccionario si existen
               Dim sKey As String
               Dim oNodFCursor As IFeatureCursor
               Dim oNodoFeat As IFeature

               oSpatialFilter.Geometry = theFeedBackPolyline
               oNodFCursor = g_oGlobalsArcGis.oNodFClass.Search(oSpatialFilter, False)
               oNodoFeat = oNodFCursor.NextFeature
               While oNodoFeat IsNot Nothing
                  ' Dictionary.Add throws on a repeated IDNode. The exception reaches the Catch
                  ' and aborts the transaction.
                  sKey = CStr(oNodoFeat.Value(oNodoFeat.Fields.FindField("IDNode")))
                  oIPoint = oNodoFeat.Shape
                  dicNodeIDPoint.Add(sKey, oIPoint)
                  oNodoFeat = oNodFCursor.NextFeature
               End While

               ' This branch needs theStartNode to be non-null, or the exception path is taken. A
               ' start node the search did not return is still added as a split point, built from
               ' its X and Y only.
               If theStartNode.IDNode IsNot Nothing Then
                  If Not dicNodeIDPoint.ContainsKey(theStartNode.IDNode) Then
                     ' reinicializamos y metemos las coordenadas del nodo inicial
                     oIPoint = New Point()
                     oIPoint.X = theStartNode.X
                     oIPoint.Y = theStartNode.Y
                     dicNodeIDPoint.Add(theStartNode.IDNode, oIPoint)
                  End If
               End If

               ' The search cursor is released explicitly so that the COM cursor does not outlive
               ' this block.
               If Marshal.IsComObject(oNodFCursor) Then Marshal.FinalReleaseComObject(oNodFCursor)
               ' Both ends of the drawn line split it too, so an end in open ground gets its node.
               For Each iEnd As Integer In {0, oPloyline.PointCount - 1}
                  dicNodeIDPoint("#" & iEnd) = oPloyline.Point(iEnd)
               Next
            Else
               ' construimos el diccionario con las coordenadas de los extremos del tramo
               oIPoint = New Point
               oPloyline.QueryPoint(0, oIPoint)
               ' Comparing a string to Nothing with = is also True for "", so an empty ID gets the
               ' placeholder key "0" here and "1" for the end.
               If theStartNode.IDNode = Nothing Then
                  dicNodeIDPoint.Add(CStr(0), oIPoint)
               Else
                  dicNodeIDPoint.Add(theStartNode.IDNode, oIPoint)
               End If
               oIPoint = New Point
               oPloyline.QueryPoint(oPloyline.PointCount - 1, oIPoint)
               If theEndNode.IDNode = Nothing Then
                  dicNodeIDPoint.Add(CStr(1), oIPoint)
               Else
                  dicNodeIDPoint.Add(theEndNode.IDNode, oIPoint)
               End If
            End If

            d2 = Now
            d = Now

            Dim oCurve As ICurve
            ' The reversal is made in place on the caller's polyline. The split pieces, and so the
            ' arcs' direction, follow the reversed orientation, and the caller sees the reversed
            ' geometry.
            If bEsRevesOriginal Then
               oCurve = theFeedBackPolyline
               oCurve.ReverseOrientation()
            End If

            If bEmpalmaIntersecciones Then
               ' OBTENEMOS LOS PUNTOS DE INTERSECCION CON LOS ARCOS DE LA RED
               oSpatialFilter.WhereClause = "(RED='?' AND (TIPUS='R' OR TIPUS = 'A' OR TIPUS = 'L'))"
               If theStartNode.IDNode = Nothing Then oSpatialFilter.WhereClause = oSpatialFilter.WhereClause & " OR (IDArc='" & theFirstConectedArc.IDArc & "')"
               Dim oArcFCursor As IFeatureCursor = g_oGlobalsArcGis.oArcFClass.Search(oSpatialFilter, False)
               Dim iArc As Integer = 0
               Dim oArcFeat As IFeature = oArcFCursor.NextFeature
               While oArcFeat IsNot Nothing
                  iArc = iArc + 1
                  ' Topological operations expect simple geometry, so the drawn line is simplified
                  ' before each intersection.
                  oTopologicalOperator = theFeedBackPolyline
                  oTopologicalOperator.Simplify()
                  oTopologicalOperator = oArcFeat.Shape
                  ' A 0-dimension intersect returns the crossing and touching points as a
                  ' multipoint.
                  Dim oIntersectMultipoint As IMultipoint = oTopologicalOperator.Intersect(theFeedBackPolyline, esriGeometryDimension.esriGeometry0Dimension)
                  Dim oIntersectPoints As IPointCollection = oIntersectMultipoint
                  ' The first arc's result replaces the empty Multipoint created above, and later
                  ' arcs append to it. When no arc matches, only the dictionary points added next
                  ' remain.
                  If iArc = 1 Then
                     oMultipoint = oIntersectPoints
                  Else
                     For j As Integer = 0 To oIntersectPoints.PointCount - 1
                        oMultipoint.AddPointCollection(oIntersectPoints)
                     Next
                  End If
                  oArcFeat = oArcFCursor.NextFeature
               End While
               If Marshal.IsComObject(oArcFCursor) Then Marshal.FinalReleaseComObject(oArcFCursor)
            End If

            ' The dictionary points go after the intersection points, so every existing node and
            ' drawn end also becomes a split point.
            For Each pair As KeyValuePair(Of String, Object) In dicNodeIDPoint
               oMultipoint.AddPoint(pair.Value)
            Next

            d2 = Now
            d = Now

            ' ****************** CREAMOS LOS NODOS EN LAS INTERSECCIONES **********************
            Dim dicIDNodePoint As New Dictionary(Of Long, Object)
            ' The bar runs from 0 to the point count. The second bar below starts at that count,
            ' so the two phases read as one run.
            g_oGlobalsArcGis.oStatusBar.ShowProgressBar("Creando Nodos en Intersecciones", 0, oMultipoint.PointCount, 1, True)
            g_oGlobalsArcGis.oStatusBar.ProgressBar.Position = 0
            g_oGlobalsArcGis.oStatusBar.PlayProgressAnimation(True)
            Dim lLastPoint As Long = oMultipoint.PointCount - 1
            Dim idNodeFin As Long
            Dim oNodPoint As IPoint
            Dim sExistingIDNode As String
            For iVertex As Integer = 0 To lLastPoint
               oNodPoint = New Point
               oMultipoint.QueryPoint(iVertex, oNodPoint)
               If iVertex < lLastPoint Then
                  ' The code treats a NewIDNode of -1 as meaning that no node was created. In that
                  ' case the node already at the point is taken from sExistingIDNode, which
                  ' CreaNodo_ fills ByRef.
                  idNodeFin = CLng(CreaNodo_(oNodPoint, "NOD", Nothing, "", "", sExistingIDNode, g_oGlobalsArcGis.bUse3D, oProjecte, False)("NewIDNode"))
               Else
                  idNodeFin = CLng(CreaNodo_(oNodPoint, "NOD", Nothing, "", "", sExistingIDNode, g_oGlobalsArcGis.bUse3D, oProjecte, False)("NewIDNode"))
               End If
               If idNodeFin <> -1 Then
                  If Not dicIDNodePoint.ContainsKey(idNodeFin) Then dicIDNodePoint.Add(idNodeFin, oNodPoint)
               Else
                  If Not dicIDNodePoint.ContainsKey(CLng(sExistingIDNode)) Then dicIDNodePoint.Add(CInt(sExistingIDNode), oNodPoint)
               End If
               g_oGlobalsArcGis.oStatusBar.StepProgressBar()
            Next

            ' createParts=True makes each piece between split points its own path, so the geometry
            ' collection below yields one path per future arc. With projectOnto=False a point off
            ' the line does not split it.
            Dim sta As IEnumVertex = oMultipoint.EnumVertices
            Dim oPloyline2 As IPolycurve2 = theFeedBackPolyline

            Dim oGC As IGeometryCollection
            Dim enumSplitPoint As IEnumSplitPoint

            ' partimos la geometria empleando como puntos de corte los vertices del multipunto
            enumSplitPoint = oPloyline2.SplitAtPoints(sta, False, True, -1)

            oGC = oPloyline2

            ' ************************************************************************************
            ' ****************** INSERTAMOS LAS SECCIONES EN EL ARCFCLASS **********************
            ' ****************** Y ACTUALIZAMOS LA CONECTIVIDAD DE LOS OBJETOS **********************
            g_oGlobalsArcGis.oStatusBar.ShowProgressBar("Insertando Arcos", 0, oMultipoint.PointCount + oGC.GeometryCount, 1, True)
            g_oGlobalsArcGis.oStatusBar.ProgressBar.Position = oMultipoint.PointCount
            g_oGlobalsArcGis.oStatusBar.PlayProgressAnimation(True)

            d2 = Now
            d = Now
            ' Pieces get consecutive IDs after the current maximum: with a maximum of 120 and
            ' three pieces they become 121, 122 and 123. The same value is later written to ORDEN.
            Dim oMaxIDFeatureArc As Long = GetMaxValue(g_oGlobalsArcGis.oArcFClass, "IDArc", "")
            Dim lArcosInsert As New List(Of cArcoInsert)
            Dim oArcoInsert As cArcoInsert

            For i As Integer = 0 To oGC.GeometryCount - 1
               g_oGlobalsArcGis.oStatusBar.StepProgressBar()
               oMaxIDFeatureArc = oMaxIDFeatureArc + 1

               ' DETERMINAMOS EL NODEID CON EL QUE CADA EXTREMO DEL SEGMENTO COINCIDE
               Dim oPath As IPath = oGC.Geometry(i)

               Dim oNewPloyline As IPolyline2

               oNewPloyline = New Polyline
               Dim ogcNew As IGeometryCollection = oNewPloyline
               ogcNew.AddGeometry(oPath)
               Dim oPloylineNew As IPointCollection = oNewPloyline

               Dim pBeginPoint As IPoint = New Point
               Dim pEndPoint As IPoint = New Point
               oPloylineNew.QueryPoint(0, pBeginPoint)
               oPloylineNew.QueryPoint(oPloylineNew.PointCount - 1, pEndPoint)

               ' A Dim without an initializer inside a loop body keeps its value between
               ' iterations in VB. When no node point matches an end, the previous piece's ID
               ' stays, or 0 on the first piece.
               Dim vIniPoint As Long
               Dim vEndPoint As Long
               Dim oIntersectGeometry As IGeometry

               ' Each known node point is tested against the piece's two ends, and the last node
               ' whose intersection is non-empty wins. Coincidence is judged within the geometry's
               ' spatial reference tolerance.
               For Each pair As KeyValuePair(Of Long, Object) In dicIDNodePoint
                  idNodeFin = pair.Key
                  oNodPoint = pair.Value
                  oTopologicalOperator = oNodPoint
                  ' BeginPoint               
                  oIntersectGeometry = oTopologicalOperator.Intersect(pBeginPoint, esriGeometryDimension.esriGeometry0Dimension)
                  If Not oIntersectGeometry.IsEmpty Then vIniPoint = idNodeFin
                  ' EndPoint               
                  oIntersectGeometry = oTopologicalOperator.Intersect(pEndPoint, esriGeometryDimension.esriGeometry0Dimension)
                  If Not oIntersectGeometry.IsEmpty Then vEndPoint = idNodeFin
               Next

               '***************************************
               oArcoInsert = New cArcoInsert
               oArcoInsert.PLine = oNewPloyline
               oArcoInsert.INini = vIniPoint
               ' And evaluates both sides. The Long ID is converted to the String output
               ' parameter.
               If i = 0 And theStartNode.IDNode = "" Then theStartEmpalmeIDNode = vIniPoint

               oArcoInsert.NFin = vEndPoint

               oArcoInsert.IDArc = oMaxIDFeatureArc
               oArcoInsert.Red = theStraightArc.RED
               lArcosInsert.Add(oArcoInsert)

               ' This looks up the project node by the piece's end ID, giving one entry per piece
               ' in split order.
               lInsertedNodes.Add(oProjecte.GetNodo(CStr(vEndPoint)))

            Next
            ' All pieces are written in one call after they are built, still inside the open
            ' transaction.
            IsertarArcoMultiples(lArcosInsert, oProjecte, TagInsertedArc)
            ' The call runs after the new arcs are in oProjecte.lArcos, starting from the first
            ' project node whose TIPUS is RES. Find returns Nothing when there is none.
            oProjecte.RellenaListasAmuntAvall(oProjecte.lNodes.Find(Function(w) w.TIPUS = "RES"), False, Nothing)
            g_oGlobalsArcGis.oStatusBar.HideProgressBar()
            g_oGlobalsArcGis.oStatusBar.Message(0) = "Inserción Arcos OK"
            g_oGlobalsArcGis.oStatusBar.PlayProgressAnimation(False)
            g_oGlobalsArcGis.oTransaction.CommitTransaction()
            d2 = Now
            Return True
         Else
            Return False
         End If

      Catch ex As Exception
         ' The abort rolls back every edit since StartTransaction, including those made in
         ' IsertarArcoMultiples, which has no handler of its own.
         g_oGlobalsArcGis.oTransaction.AbortTransaction()
         DeactivateTool(g_App, False)
         MsgBox(ex.Message & ex.StackTrace)
         Return False
      End Try
   End Function

   ''' <summary>
   ''' There is no declared return type and no Return, so the caller ignores the result.
   ''' lArcosInsert must be non-empty, because item 0 decides the network type. The INini and NFin
   ''' carried in each record are replaced by nodes found spatially at the piece's first and last
   ''' vertex. Any exception here, including a search that finds no node, propagates to the caller's
   ''' Catch.
   ''' </summary>
   Private Function IsertarArcoMultiples(ByVal lArcosInsert As List(Of cArcoInsert), ByVal oProj As cProjecte, ByVal SysTagNewNodesArcs As String)
      StopEditing()
      Dim oPolyline As IGeometry
      Dim vIniPoint As String
      Dim vEndPoint As String
      Dim FeatureID As String
      Dim newRed As String

      ' determinamos el tipo de proyecto por los metadatos de la red
      Dim oTipoProj As TipoProj = ModF.GetMetaRedInfo("TIPO_RED", lArcosInsert(0).Red, False)

      ' One buffer is reused for all inserts, and each pass overwrites its fields. VMin and VMax
      ' are written only when RED is not '?', so otherwise they keep the last values written to
      ' them.
      Dim oNewFeatureBuffer As IFeatureBuffer = g_oGlobalsArcGis.oArcFClass.CreateFeatureBuffer()

      ' Starts an InsertCursor
      Dim oInsertCursor As IFeatureCursor = g_oGlobalsArcGis.oArcFClass.Insert(True)

      Dim oUpdateCursor As IFeatureCursor
      Dim oNewFeatureNodCursor As IFeatureCursor = Nothing
      Dim oNodUpdateCursor As IFeatureCursor = Nothing
      Dim oNewFeatureNodFromUpdate As IFeature
      Dim oNewFeatureNodFromSearch As IFeature
      Dim oNodFeatureFromUpdate As IFeature
      Dim oArcoInsert As cArcoInsert
      Dim newTipoFin As String
      Dim newTipus As String
      Dim std As String
      Dim newTIPUS_INI As String
      Dim spaFilter As IQueryFilter
      Dim oTmp As cArcos = Nothing

      For Each oArcoInsert In lArcosInsert

         oPolyline = oArcoInsert.PLine
         vIniPoint = CStr(oArcoInsert.INini)
         vEndPoint = CStr(oArcoInsert.NFin)
         FeatureID = CStr(oArcoInsert.IDArc)
         newRed = oArcoInsert.Red

         Dim oIPointCollection = CType(oPolyline, IPointCollection)

         Dim thePoint As IPoint = New Point
         oIPointCollection.QueryPoint(0, thePoint)

         spaFilter = New QueryFilter

         ' Buscamos el nodo inicial
         If oNewFeatureNodCursor IsNot Nothing AndAlso Marshal.IsComObject(oNewFeatureNodCursor) Then Marshal.FinalReleaseComObject(oNewFeatureNodCursor)
         ' The recorded end node is excluded so that a search at the first vertex cannot return
         ' the piece's own end node.
         oNewFeatureNodCursor = SearchFeature(g_oGlobalsArcGis.oNodFClass, thePoint, "IDNode <> '" & vEndPoint & "'", "", -1)
         oNewFeatureNodFromSearch = oNewFeatureNodCursor.NextFeature()
         vIniPoint = CStr(oNewFeatureNodFromSearch.Value(oNewFeatureNodFromSearch.Fields.FindField("IDNode")))
         newTIPUS_INI = CStr(oNewFeatureNodFromSearch.Value(oNewFeatureNodFromSearch.Fields.FindField("Tipus")))
         If oNewFeatureNodCursor IsNot Nothing AndAlso Marshal.IsComObject(oNewFeatureNodCursor) Then Marshal.FinalReleaseComObject(oNewFeatureNodCursor)

         ' Obtenemos el nodo por su extremo final
         oIPointCollection.QueryPoint(oIPointCollection.PointCount - 1, thePoint)
         oNewFeatureNodCursor = SearchFeature(g_oGlobalsArcGis.oNodFClass, thePoint, "", "", -1)
         oNewFeatureNodFromSearch = oNewFeatureNodCursor.NextFeature()
         vEndPoint = CStr(oNewFeatureNodFromSearch.Value(oNewFeatureNodFromSearch.Fields.FindField("IDNode")))
         newTipoFin = oNewFeatureNodFromSearch.Value(oNewFeatureNodFromSearch.Fields.FindField("Tipus"))
         std = ""
         ' The arc type is derived from the start and end node types. The flag switches
         ' GetArcTipus to the Reg_Interior rules.
         newTipus = g_oGlobalsArcGis.GetArcTipus(newTIPUS_INI, newTipoFin, std, True, oTipoProj = TipoProj.Reg_Interior)
         ' An L piece becomes R once the project holds any arc whose RED is not '?'. Its end node
         ' is then set to NOD, in both the feature and the project copy, and tagged.
         If newTipus = "L" Then
            If oProj.lArcos.FindAll(Function(b) b.RED <> "?").Count <> 0 Then
               newTipus = "R"
               newTipoFin = "NOD"
               oNewFeatureNodFromSearch.Value(oNewFeatureNodFromSearch.Fields.FindField("Tipus")) = newTipoFin
               If oProj IsNot Nothing Then
                  Dim oNodTmp As cNodos = oProj.GetNodo(CStr(oNewFeatureNodFromSearch.Value(oNewFeatureNodFromSearch.Fields.FindField("IDNode"))))
                  oNodTmp.TIPUS = newTipoFin
                  oNodTmp.SYSTAG = SysTagNewNodesArcs
               End If
               oNewFeatureNodFromSearch.Store()
            End If
         End If
         If oNewFeatureNodCursor IsNot Nothing AndAlso Marshal.IsComObject(oNewFeatureNodCursor) Then Marshal.FinalReleaseComObject(oNewFeatureNodCursor)

         ' Insertamos el arco
         oNewFeatureBuffer.Shape = oPolyline

         ' IDArc and ORDEN take the same value, and the pk fields are reset to -1, as for every
         ' arc touched here.
         oNewFeatureBuffer.Value(oNewFeatureBuffer.Fields.FindField("IDArc")) = FeatureID
         oNewFeatureBuffer.Value(oNewFeatureBuffer.Fields.FindField("ORDEN")) = FeatureID
         oNewFeatureBuffer.Value(oNewFeatureBuffer.Fields.FindField("NIni")) = vIniPoint
         oNewFeatureBuffer.Value(oNewFeatureBuffer.Fields.FindField("NFin")) = vEndPoint
         oNewFeatureBuffer.Value(oNewFeatureBuffer.Fields.FindField("CONECT")) = "SI"
         oNewFeatureBuffer.Value(oNewFeatureBuffer.Fields.FindField("RED")) = newRed
         oNewFeatureBuffer.Value(oNewFeatureBuffer.Fields.FindField("SUB_RED")) = newRed
         oNewFeatureBuffer.Value(oNewFeatureBuffer.Fields.FindField("TIPUS")) = newTipus
         oNewFeatureBuffer.Value(oNewFeatureBuffer.Fields.FindField("pk_ini")) = -1
         oNewFeatureBuffer.Value(oNewFeatureBuffer.Fields.FindField("pk_fin")) = -1

         If newRed <> "?" Then
            oNewFeatureBuffer.Value(oNewFeatureBuffer.Fields.FindField("VMin")) = ModF.GetMetaRedInfo(UCase("Vmin"), newRed, False)
            oNewFeatureBuffer.Value(oNewFeatureBuffer.Fields.FindField("VMax")) = ModF.GetMetaRedInfo(UCase("VMax"), newRed, False)
         End If
         ' This must follow the Shape assignment, because the 3D length is computed from the
         ' buffer's geometry.
         oNewFeatureBuffer.Value(oNewFeatureBuffer.Fields.FindField("Length_3D")) = g_oGlobalsArcGis.Get3DLengthFromFeatuere(oNewFeatureBuffer)

         oInsertCursor.InsertFeature(oNewFeatureBuffer)

         ' VMin, VMax and Length_3D are read back from the buffer, so the project copy matches
         ' what was inserted. lNodesArc holds the start node at index 0 and the end node at index
         ' 1.
         If oProj IsNot Nothing Then
            ' Y añadimos el Arco al proyecto
            Dim oTmpArc As New cArcos
            oTmpArc.IDArc = FeatureID

            oTmpArc.Orden = CLng(FeatureID)
            oTmpArc.NINI = vIniPoint
            oTmpArc.NFIN = vEndPoint
            oTmpArc.CONECT = "SI"
            oTmpArc.RED = newRed
            oTmpArc.SUB_RED = newRed
            oTmpArc.TIPUS = newTipus
            oTmpArc.VMin = oNewFeatureBuffer.Value(oNewFeatureBuffer.Fields.FindField("VMin"))
            oTmpArc.VMax = oNewFeatureBuffer.Value(oNewFeatureBuffer.Fields.FindField("VMax"))

            oTmpArc.dLongitud3D = oNewFeatureBuffer.Value(oNewFeatureBuffer.Fields.FindField("Length_3D"))

            oTmpArc.lNodesArc.Add(oProj.GetNodo(vIniPoint))
            oTmpArc.lNodesArc.Add(oProj.GetNodo(vEndPoint))

            oTmpArc.SysTag = SysTagNewNodesArcs
            oTmpArc.pki = -1
            oTmpArc.pkf = -1
            oProj.lArcos.Add(oTmpArc)
         End If

         If oNewFeatureNodCursor IsNot Nothing AndAlso Marshal.IsComObject(oNewFeatureNodCursor) Then Marshal.FinalReleaseComObject(oNewFeatureNodCursor)

         ' A MAL end node skips the upstream update entirely. An end ID of -1 shows a regional
         ' message instead.
         If newTipoFin <> "MAL" Then
            If Not vEndPoint = -1 Then

               'Ahora actualizamos los arcos que salen del nodo final del tramo a añadir
               spaFilter.WhereClause = "NFin = " & "'" & vEndPoint & "' And CONECT = 'NO'"
               spaFilter.SubFields = ""

               oUpdateCursor = g_oGlobalsArcGis.oArcFClass.Update(spaFilter, False)
               oNewFeatureNodFromUpdate = oUpdateCursor.NextFeature()

               While Not oNewFeatureNodFromUpdate Is Nothing
                  Dim oGeometryActualizar As ICurve = oNewFeatureNodFromUpdate.Shape
                  oGeometryActualizar.ReverseOrientation()
                  oNewFeatureNodFromUpdate.Shape = oGeometryActualizar
                  Dim newIDNodeIni As Long = oNewFeatureNodFromUpdate.Value(oNewFeatureNodFromUpdate.Fields.FindField("NINI"))
                  Dim newIDNodeFin As Long = oNewFeatureNodFromUpdate.Value(oNewFeatureNodFromUpdate.Fields.FindField("NFIN"))
                  Dim oldFeatureID As Long = oNewFeatureNodFromUpdate.Value(oNewFeatureNodFromUpdate.Fields.FindField("IDArc"))

                  Dim oldrectipus As String = oNewFeatureNodFromUpdate.Value(oNewFeatureNodFromUpdate.Fields.FindField("TIPUS"))

                  oNewFeatureNodFromUpdate.Value(oNewFeatureNodFromUpdate.Fields.FindField("NIni")) = newIDNodeFin
                  oNewFeatureNodFromUpdate.Value(oNewFeatureNodFromUpdate.Fields.FindField("NFIN")) = newIDNodeIni

                  oNewFeatureNodFromUpdate.Value(oNewFeatureNodFromUpdate.Fields.FindField("pk_Ini")) = -1
                  oNewFeatureNodFromUpdate.Value(oNewFeatureNodFromUpdate.Fields.FindField("pk_fin")) = -1
                  oNewFeatureNodFromUpdate.Value(oNewFeatureNodFromUpdate.Fields.FindField("CONECT")) = "SI"
                  If oProj IsNot Nothing Then
                     ' igual que cuando se revierte el arco al ir de aguas arriba a abajo
                     ' resetea la relacion con los dos nodos extremos en el nuevo orden
                     oTmp = oProj.GetArco(CStr(oldFeatureID))
                     oTmp.NINI = newIDNodeFin
                     oTmp.NFIN = newIDNodeIni
                     oTmp.CONECT = "SI"
                     ' The node list is rebuilt in the swapped order so that index 0 and index 1
                     ' stay the start and end nodes.
                     oTmp.lNodesArc(0) = oProj.GetNodo(oTmp.NINI)
                     oTmp.lNodesArc(1) = oProj.GetNodo(oTmp.NFIN)
                  End If

                  spaFilter.WhereClause = "IDNode = '" & CStr(newIDNodeIni) & "'"
                  spaFilter.SubFields = ""
                  If oNodUpdateCursor IsNot Nothing AndAlso Marshal.IsComObject(oNodUpdateCursor) Then Marshal.FinalReleaseComObject(oNodUpdateCursor)
                  oNodUpdateCursor = g_oGlobalsArcGis.oNodFClass.Update(spaFilter, False)
                  oNodFeatureFromUpdate = oNodUpdateCursor.NextFeature()
                  ' actualizamos el tipo del arco automáticamente
                  If oNodFeatureFromUpdate IsNot Nothing Then
                     ' The type combines the inserted piece's start-node type with the type of the
                     ' reversed arc's old start node, now its end.
                     Dim sTipoNodo As String = CStr(oNodFeatureFromUpdate.Value(oNodFeatureFromUpdate.Fields.FindField("TIPUS")))
                     Dim sStd As String = ""
                     oNewFeatureNodFromUpdate.Value(oNewFeatureNodFromUpdate.Fields.FindField("TIPUS")) = g_oGlobalsArcGis.GetArcTipus(newTIPUS_INI, sTipoNodo, sStd, True, oTipoProj = TipoProj.Reg_Interior)
                  End If

                  'Y ademas aqui tambien queremos actualizar el vmin y el vmax
                  oNewFeatureNodFromUpdate.Value(oNewFeatureNodFromUpdate.Fields.FindField("VMin")) = ModF.GetMetaRedInfo(UCase("Vmin"), newRed, False)
                  oNewFeatureNodFromUpdate.Value(oNewFeatureNodFromUpdate.Fields.FindField("VMax")) = ModF.GetMetaRedInfo(UCase("VMax"), newRed, False)
                  oNewFeatureNodFromUpdate.Value(oNewFeatureNodFromUpdate.Fields.FindField("Length_3D")) = g_oGlobalsArcGis.Get3DLengthFromFeatuere(oNewFeatureNodFromUpdate)
                  oUpdateCursor.UpdateFeature(oNewFeatureNodFromUpdate)

                  If oTmp IsNot Nothing Then
                     oTmp.TIPUS = oNewFeatureNodFromUpdate.Value(oNewFeatureNodFromUpdate.Fields.FindField("TIPUS"))
                     oTmp.VMin = oNewFeatureNodFromUpdate.Value(oNewFeatureNodFromUpdate.Fields.FindField("VMin"))
                     oTmp.VMax = oNewFeatureNodFromUpdate.Value(oNewFeatureNodFromUpdate.Fields.FindField("VMax"))
                     oTmp.dLongitud3D = oNewFeatureNodFromUpdate.Value(oNewFeatureNodFromUpdate.Fields.FindField("Length_3D"))
                  End If
                  FeatureID = oldFeatureID
                  ' Each pass opens a fresh update cursor and takes only its first row, so the
                  ' walk follows a single chain.
                  spaFilter.WhereClause = "NFin = '" & CStr(newIDNodeIni) & "' And CONECT = 'NO'"
                  If oUpdateCursor IsNot Nothing AndAlso Marshal.IsComObject(oUpdateCursor) Then Marshal.FinalReleaseComObject(oUpdateCursor)
                  oUpdateCursor = g_oGlobalsArcGis.oArcFClass.Update(spaFilter, False)
                  oNewFeatureNodFromUpdate = oUpdateCursor.NextFeature()
               End While

               If oUpdateCursor IsNot Nothing AndAlso Marshal.IsComObject(oUpdateCursor) Then Marshal.FinalReleaseComObject(oUpdateCursor)
               If oNodUpdateCursor IsNot Nothing AndAlso Marshal.IsComObject(oNodUpdateCursor) Then Marshal.FinalReleaseComObject(oNodUpdateCursor)
            Else
               MsgBox(g_oRegional.GetRegionalText("spmsg129", "", "", "", ""), MsgBoxStyle.Exclamation, "SIGOPRAM")
            End If
         End If
      Next
      ' Any rows still held by the buffered insert cursor are written no later than this release.
      If Marshal.IsComObject(oInsertCursor) Then Marshal.FinalReleaseComObject(oInsertCursor)

   End Function


End Module
