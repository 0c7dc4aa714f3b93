' Builds a new route axis that joins two network arcs, either with a straight bridge line
' (cAcuerdoRecto) or with a circular fillet between their tangent segments (cAcuerdoCircular), and
' then moves the network onto that axis. Both helper classes draw red preview graphics and pass
' themselves to a cTrazado constructor, which at once splices the bridge into the union of the
' arcs that link the two ends. For a fillet the calls must run in this order:
' CreaSegmentoTangenteExtendido(1), CreaSegmentoTangenteExtendido(2),
' CalculaRadiosAcuerdoCircular, DibujaAcuerdoCircular, GetTrazado. ImplantaTrazado then snaps the
' nodes of those arcs onto the axis inside one edit transaction, reshapes and re-costs the arc
' features, and commits. Option Compare Text makes the VB string comparisons of IDs and types in
' this file case-insensitive.
Option Compare Text
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports System.Drawing
Imports Point = ESRI.ArcGIS.Geometry.Point
Imports System

''' <summary>
''' Built only through the two constructors below, each of which runs CreateTrazado at once, so
''' EjeTrazado and lEjeArcos are ready when a constructor returns, unless bHaserror was set.
''' </summary>
Public Class cTrazado

    Public Property EjeTrazado As IGeometry
    Public Property lEjeArcos As List(Of VELROLIX.cArcos)
    Public Property oProjecte As VELROLIX.cProjecte
    Public Property oGAM As VELROLIX.cGlobalsArcMap
    Public Property oAcuerdoCircular As cAcuerdoCircular
    Public Property oAcuerdoRecto As cAcuerdoRecto

    ''' <summary>
    ''' Set by CreateTrazado when the fillet cannot be spliced into the extended tangents;
    ''' ImplantaTrazado then does nothing.
    ''' </summary>
    Public Property bHaserror As Boolean = False

    ''' <summary>
    ''' The caller fills oPT1, oPT2, oArc1 and oArc2 before dibujaPuenteRecto; GetTrazado needs
    ''' oBridgeLineGeo, which only dibujaPuenteRecto sets.
    ''' </summary>
    Public Class cAcuerdoRecto
        Public oPT1 As IPoint
        Public oPT2 As IPoint
        Public Property oArc1 As VELROLIX.cArcos
        Public Property oArc2 As VELROLIX.cArcos
        Public Property oBridgeLineGeo As IGeometry
        Public Property oGAM As VELROLIX.cGlobalsArcMap
        Public Property oProjecte As VELROLIX.cProjecte

        Sub New(aGAM As VELROLIX.cGlobalsArcMap, aProjecte As VELROLIX.cProjecte)
            oProjecte = aProjecte
            oGAM = aGAM
        End Sub

        Friend Sub dibujaPuenteRecto()
            ' The straight bridge runs from oPT1 to oPT2; CreateTrazado later splits the joined
            ' arcs at its first and last vertex, so the order of the two points sets the direction
            ' of the splice.
            Dim BridgeLineGeo As IPolyline = oGAM.CreateLineFrom2Points(oPT1, oPT2)
            oBridgeLineGeo = BridgeLineGeo

            Dim oElem As IElement
            Dim oGraphicsContainer As IGraphicsContainer
            oGraphicsContainer = g_oGlobalsArcGis.oMxDoc.FocusMap
            ' Clears every graphic of the focus map so that each preview replaces the previous one
            ' instead of stacking on it.
            oGraphicsContainer.DeleteAllElements()
            'ADD SELECTION
            ModGIS_S.AddGraphicToMap(oGAM.oMxDoc.FocusMap, oBridgeLineGeo, Color.Red, Color.Red, oElem, Nothing, "Recta", False, 6, 1)
            ModGIS_S.AddGraphicToMap(oGAM.oMxDoc.FocusMap, oPT1, Color.Red, Color.Red, oElem, Nothing, "", False, 7, 1)
            ' Only this last call passes True as the eighth argument, the same pattern
            ' DibujaAcuerdoCircular uses for its final graphic.
            ModGIS_S.AddGraphicToMap(oGAM.oMxDoc.FocusMap, oPT2, Color.Red, Color.Red, oElem, Nothing, "", True, 7, 1)

        End Sub

        ''' <summary>
        ''' The cTrazado constructor runs CreateTrazado with this object's bridge line and arcs, so
        ''' dibujaPuenteRecto must have run first.
        ''' </summary>
        Friend Function GetTrazado() As VELROLIX.cTrazado
            Dim oTrazado As VELROLIX.cTrazado = New VELROLIX.cTrazado(Me)
            Return oTrazado
        End Function

    End Class

    ''' <summary>
    ''' Holds the state of the fillet workflow: lSegmentos keeps the original segments at oPT1
    ''' (index 0) and oPT2 (index 1), lSegmentosExtendidos their extended copies, and the radius
    ''' fields stay at -1 until a range is computed.
    ''' </summary>
    Public Class cAcuerdoCircular
        Public oPT1 As IPoint
        Public oPT2 As IPoint
        Public oArc1 As VELROLIX.cArcos
        Public oArc2 As VELROLIX.cArcos
        Public oProjecte As VELROLIX.cProjecte
        Public oGAM As VELROLIX.cGlobalsArcMap
        Public lSegmentos As List(Of ILine) = New List(Of ILine)
        Public lSegmentosExtendidos As List(Of ILine) = New List(Of ILine)
        Private oHintPoint As IPoint
        ''' <summary>
        ''' -1 marks a range that has not been computed yet or that the fillet query could not
        ''' produce.
        ''' </summary>
        Public RMin As Double = -1
        Public RMax As Double = -1
        Public RadioCurva As Double = -1

        ''' <summary>
        ''' Written by DibujaAcuerdoCircular and read by the cTrazado constructor as the bridge
        ''' geometry.
        ''' </summary>
        Public oCircularGeo As IGeometry
        Public Property oNewEjeTrazade As Polyline

        Sub New(aGAM As VELROLIX.cGlobalsArcMap, aProjecte As VELROLIX.cProjecte)

            oProjecte = aProjecte
            oGAM = aGAM
        End Sub

        ''' <summary>
        ''' Having no As clause, this returns Object, so callers receive the cTrazado late-bound.
        ''' </summary>
        Public Function GetTrazado()
            Dim oTrazado As VELROLIX.cTrazado = New VELROLIX.cTrazado(Me)
            Return oTrazado
        End Function
        ''' <summary>
        ''' N = 1 empties both lists before adding the segment at oPT1, and N = 2 appends the
        ''' segment at oPT2; calling 2 without 1, or 1 twice without 2, leaves the lists out of step
        ''' with the indexes 0 and 1 that later methods read; any other N does nothing.
        ''' </summary>
        Friend Sub CreaSegmentoTangenteExtendido(N As Integer, dLextent As Double)
            If N = 1 Then
                lSegmentos.Clear()
                lSegmentosExtendidos.Clear()
                CreaSegmentoTangenteExtendido(oPT1, oArc1, dLextent)
            ElseIf N = 2 Then
                CreaSegmentoTangenteExtendido(oPT2, oArc2, dLextent)
            End If
        End Sub

        Friend Sub CreaSegmentoTangenteExtendido(oPoint As IPoint, oArco As VELROLIX.cArcos, dLextent As Double)
            ' The oGAM call for this arc's IDArc runs before the segment lookup, which then finds
            ' the segment of the arc at oPoint.
            oGAM.GetArcosVerticesSegments(oProjecte, Nothing, oArco.IDArc, "X", True)
            Dim lSegLine As ILine = oGAM.GetArcoSegmentByPoint(oArco, oPoint)
            lSegmentos.Add(lSegLine)
            ' The count after the add decides which end is extended: the first segment grows past
            ' its To end and the second past its From end, so the two lines reach toward each
            ' other; a third segment is stored but never extended.
            Select Case lSegmentos.Count
                Case 1
                    lSegmentosExtendidos.Add(g_oGlobalsArcGis.ExtendLine(lSegLine, dLextent, esriSegmentExtension.esriExtendTangentAtTo, True, "L1"))
                Case 2
                    lSegmentosExtendidos.Add(g_oGlobalsArcGis.ExtendLine(lSegLine, dLextent, esriSegmentExtension.esriExtendTangentAtFrom, True, "L2"))
            End Select

        End Sub

        ''' <summary>
        ''' The hint is the mean of the four end points; for segments (0,0)-(10,0) and
        ''' (20,10)-(20,30) it is ((0+10+20+20)/4, (0+0+10+30)/4) = (12.5, 10), which tells the
        ''' fillet construction which candidate arc to pick.
        ''' </summary>
        Private Function GetHintPoint(pSegline1 As ILine, pSegLine2 As ILine) As IPoint
            Dim oHintPoint As IPoint = New Point
            Dim From1 As Point
            From1 = pSegline1.FromPoint
            Dim To1 As Point
            To1 = pSegline1.ToPoint
            Dim From2 As Point
            From2 = pSegLine2.FromPoint
            Dim To2 As Point
            To2 = pSegLine2.ToPoint

            oHintPoint.PutCoords((From1.X + To1.X + From2.X + To2.X) / 4, (From1.Y + To1.Y + From2.Y + To2.Y) / 4)

            Return oHintPoint

        End Function

        ''' <summary>
        ''' Asks ArcObjects for the smallest and largest fillet radius that fits the two lines near
        ''' the hint point; any error jumps to label 1, which sets both limits to -1.
        ''' </summary>
        Private Sub SetMinMaxR(Pline1 As ILine, pline2 As ILine, pHintPoint As IPoint)
            Dim pConstructCircularArc As IConstructCircularArc = New CircularArc

            Dim dRfrom As Double
            Dim dRTo As Double
            'ERROR POSIBLE NO TIENEN INTERSECCION
            On Error GoTo 1
            pConstructCircularArc.QueryFilletRadiusRange(Pline1, pline2, pHintPoint, dRfrom, dRTo)

            RMin = dRfrom
            RMax = dRTo

            Exit Sub
1:
            RMin = -1
            RMax = -1
        End Sub

        ''' <summary>
        ''' Clamps the radius to the computed range before drawing; with RMin 5 and RMax 120, a
        ''' request of 200 becomes 120 and one of 2 becomes 5; when both limits are still -1 any
        ''' request becomes -1.
        ''' </summary>
        Public Sub DibujaAcuerdoCircular(aR As Double)
            Try
                If aR > RMax Then aR = RMax
                If aR < RMin Then aR = RMin
                RadioCurva = aR

                ' Needs both extended tangents and the hint point, so
                ' CreaSegmentoTangenteExtendido(1) and (2) and CalculaRadiosAcuerdoCircular must
                ' have run; otherwise the index or the fillet call throws and the Catch shows the
                ' message.
                Dim Segline1 As ILine = lSegmentosExtendidos(0)
                Dim Segline2 As ILine = lSegmentosExtendidos(1)
                Dim HintPoint As IPoint = oHintPoint

                Dim l_lGraphicsContainerActiveMap As IGraphicsContainer = oGAM.oMxDoc.FocusMap
                l_lGraphicsContainerActiveMap.DeleteAllElements()

                ' The extended tangents are redrawn as two-point polylines labelled L1 and L2,
                ' together with both pick points.
                Dim oPL As Polyline = New Polyline
                oPL.AddPoint(Segline1.FromPoint)
                oPL.AddPoint(Segline1.ToPoint)
                Dim ol As IElement
                ModGIS_S.AddGraphicToMap(oGAM.oMxDoc.FocusMap, oPL, Color.Red, Color.Red, ol, Nothing, "L1", False, 6, 1)
                Dim oPL2 As Polyline = New Polyline
                oPL2.AddPoint(Segline2.FromPoint)
                oPL2.AddPoint(Segline2.ToPoint)
                ModGIS_S.AddGraphicToMap(oGAM.oMxDoc.FocusMap, oPL2, Color.Red, Color.Red, ol, Nothing, "L2", False, 6, 1)
                ModGIS_S.AddGraphicToMap(oGAM.oMxDoc.FocusMap, oPT1, Color.Red, Color.Red, ol, Nothing, "", False, 7, 1)
                ModGIS_S.AddGraphicToMap(oGAM.oMxDoc.FocusMap, oPT2, Color.Red, Color.Red, ol, Nothing, "", False, 7, 1)

                Dim oConstructCircularArc As IConstructCircularArc = New CircularArc
                Dim oCircularArc As ICircularArc = oConstructCircularArc

                ' A radius of exactly 0, reached for example when aR is 0 and RMin is 0, is
                ' replaced by 0.5 before the fillet is built.
                If RadioCurva = 0 Then RadioCurva = 0.5
                ' Builds the arc of radius RadioCurva tangent to both extended lines, on the side
                ' chosen by the hint point.
                oConstructCircularArc.ConstructFilletRadius(Segline1, Segline2, RadioCurva, HintPoint)

                Dim oCirGeo As IGeometry = oCircularArc

                ' The converted geometry is what the cTrazado constructor later treats as a
                ' polycurve and point collection.
                oCirGeo = oGAM.ToGeometry2(oCircularArc)
                oCircularGeo = oCirGeo
                ' The label uses Math.Round with its default round-half-to-even, so 37.6 shows as
                ' R=38, 37.5 as R=38 and 36.5 as R=36.
                ModGIS_S.AddGraphicToMap(oGAM.oMxDoc.FocusMap, oCirGeo, Color.Red, Color.Red, ol, Nothing, "R=" & Math.Round(RadioCurva), True, 6, 1)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' The hint point comes from the original segments while the radius range comes from the
        ''' extended ones; on failure RMin and RMax stay -1.
        ''' </summary>
        Public Sub CalculaRadiosAcuerdoCircular()

            Try
                oHintPoint = GetHintPoint(lSegmentos(0), lSegmentos(1))
                SetMinMaxR(lSegmentosExtendidos(0), lSegmentosExtendidos(1), oHintPoint)

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' oAcuerdoCircular is assigned before CreateTrazado because CreateTrazado tests it to choose
    ''' the fillet path.
    ''' </summary>
    Sub New(aAC As cAcuerdoCircular)

        oGAM = aAC.oGAM
        oProjecte = aAC.oProjecte
        oAcuerdoCircular = aAC
        CreateTrazado(oAcuerdoCircular.oCircularGeo, oAcuerdoCircular.oArc1, oAcuerdoCircular.oArc2)

    End Sub

    ''' <summary>
    ''' oAcuerdoCircular stays Nothing here, so CreateTrazado uses the straight bridge as it is.
    ''' </summary>
    Sub New(oAR As cAcuerdoRecto)

        oGAM = oAR.oGAM
        oProjecte = oAR.oProjecte
        oAcuerdoRecto = oAR
        CreateTrazado(oAcuerdoRecto.oBridgeLineGeo, oAcuerdoRecto.oArc1, oAcuerdoRecto.oArc2)

    End Sub

    ''' <summary>
    ''' Splices the bridge into the chain of arcs between FromArc and toArc and stores the result as
    ''' one single-part polyline in EjeTrazado, with the arc list in lEjeArcos.
    ''' </summary>
    Public Sub CreateTrazado(BridgeGeo As IGeometry, FromArc As VELROLIX.cArcos, toArc As VELROLIX.cArcos)
        Dim oCircularGeo As IGeometry

        If oAcuerdoCircular IsNot Nothing Then
            oCircularGeo = CreateExtendedFiletGeometry(BridgeGeo)
        Else
            oCircularGeo = BridgeGeo
        End If

        ' Nothing comes back when the fillet could not be cut into its tangents; EjeTrazado and
        ' lEjeArcos then stay unset.
        If oCircularGeo Is Nothing Then bHaserror = True : Exit Sub

        Dim lEjeArcos As List(Of VELROLIX.cArcos) = New List(Of VELROLIX.cArcos)
        Dim oCurrentArc As VELROLIX.cArcos
        oCurrentArc = toArc
        ' Walks from toArc up through the parent arc of each arc's first node until the IDArc of
        ' FromArc is met, so FromArc must be reachable upward from toArc; the list runs from toArc
        ' to FromArc.
        While oCurrentArc.IDArc <> FromArc.IDArc
            lEjeArcos.Add(oCurrentArc)
            oCurrentArc = oCurrentArc.lNodesArc(0).oArcPare
        End While
        lEjeArcos.Add(oCurrentArc)

        Dim oTopo As ITopologicalOperator
        Dim oArcFeaure As IFeature
        ' The first arc's shape seeds the running union held in oTopo.
        oArcFeaure = oGAM.oArcFClass.GetFeature(lEjeArcos(0).OBJECTID)
        Dim oFirstArcGeo As IGeometry = oArcFeaure.Shape
        oTopo = oFirstArcGeo

        Dim oAdjustedArcsGeo As IGeometry
        ' With one arc there is nothing to join and its shape is used directly.
        If lEjeArcos.Count = 1 Then
            oAdjustedArcsGeo = oGAM.oArcFClass.GetFeature(lEjeArcos(0).OBJECTID).Shape
        Else
            Dim v As Integer
            ' Each further arc is joined into the running result, so three arcs give (a0 ∪ a1) ∪
            ' a2.
            For v = 1 To lEjeArcos.Count - 1
                Dim oNextArcGeo As IGeometry
                oNextArcGeo = oGAM.oArcFClass.GetFeature(lEjeArcos(v).OBJECTID).Shape
                oAdjustedArcsGeo = oTopo.Union(oNextArcGeo)
                oTopo = oAdjustedArcsGeo
            Next
        End If

        'CREAR PUNTOS BRIGE GEOMETRY
        Dim oSplitPoints As IPointCollection = New Multipoint
        ' The bridge's first and last vertices mark where the joined arcs are cut.
        Dim oBridgeGeoPoints As IPointCollection = oCircularGeo
        oSplitPoints.AddPoint(oBridgeGeoPoints.Point(0))
        oSplitPoints.AddPoint(oBridgeGeoPoints.Point(oBridgeGeoPoints.PointCount - 1))

        Dim pPolycurve As IPolycurve2
        pPolycurve = oAdjustedArcsGeo
        ' Splits the joined arcs at the bridge ends, creating a new part at each split, with 10
        ' passed as the cutoff distance.
        pPolycurve.SplitAtPoints(oSplitPoints.EnumVertices, False, True, 10)
        Dim pOriGeo As IGeometryCollection
        pOriGeo = pPolycurve
        Dim pBridgeCircularGeo As IGeometryCollection
        pBridgeCircularGeo = oCircularGeo
        ' Three parts mean both bridge ends fell inside the arcs: the middle part [A, M, B] is
        ' swapped for the bridge parts, giving [A, bridge, B].
        If pOriGeo.GeometryCount = 3 Then
            pOriGeo.RemoveGeometries(1, 1)
            Dim oGeoBase As IGeometry = pOriGeo
            pOriGeo.InsertGeometryCollection(1, pBridgeCircularGeo)
        ElseIf pOriGeo.GeometryCount = 2 Then
            If Math.Round(oBridgeGeoPoints.Point(0).X, 4) = Math.Round(FromArc.lNodesArc(0).X, 4) And Math.Round(oBridgeGeoPoints.Point(0).Y, 4) = Math.Round(FromArc.lNodesArc(0).Y, 4) Then
                pOriGeo.RemoveGeometries(0, 1)
                Dim oGeoBase As IGeometry = pOriGeo
                pOriGeo.InsertGeometryCollection(0, pBridgeCircularGeo)
            Else
                pOriGeo.RemoveGeometries(1, 1)
                pOriGeo.InsertGeometryCollection(1, pBridgeCircularGeo)
            End If
        Else
            ' With any other count, such as no split at all, the axis is the bridge geometry
            ' alone.
            pOriGeo = oCircularGeo
        End If
        ' All parts are flattened in order into one single-part polyline, so an end point shared
        ' by two parts is added twice.
        Dim os_EjeTrazado As Polyline = New Polyline
        For i = 0 To pOriGeo.GeometryCount - 1
            Dim PtCollection As IPointCollection = pOriGeo.Geometry(i)
            For u = 0 To PtCollection.PointCount - 1
                os_EjeTrazado.AddPoint(PtCollection.Point(u))
            Next
        Next

        EjeTrazado = os_EjeTrazado
        Me.lEjeArcos = lEjeArcos

    End Sub

    ''' <summary>
    ''' Cuts the two extended tangents at the fillet's ends and joins head of L1, fillet and tail of
    ''' L2 into one polyline.
    ''' </summary>
    Private Function CreateExtendedFiletGeometry(oRamalCircularTramo As IGeometry) As IGeometry
        Dim oPol As IPolycurve = oRamalCircularTramo

        ' Generalize turns the fillet into straight segments in place, so the same object, read
        ' later through o2, carries the generalized shape.
        oPol.Generalize(0.1)

        Dim oPtc As IPointCollection = oPol

        Dim lSplitpoints1 As IPointCollection = New Multipoint
        Dim lSplitpoints2 As IPointCollection = New Multipoint

        lSplitpoints1.AddPoint(oPtc.Point(0))
        lSplitpoints2.AddPoint(oPtc.Point(oPtc.PointCount - 1))

        Dim pExtendedLine1Geo As IPolycurve2
        Dim pExtendedLine1GeoCo As IGeometryCollection

        pExtendedLine1Geo = oGAM.LineToPolyline(oAcuerdoCircular.lSegmentosExtendidos(0))
        pExtendedLine1Geo.SplitAtPoints(lSplitpoints1.EnumVertices, False, True, 10)
        pExtendedLine1GeoCo = pExtendedLine1Geo

        If pExtendedLine1GeoCo.GeometryCount <= 1 Then
            MsgBox("Curvatura no es tangente en punto 1", MsgBoxStyle.Exclamation, "SIGOPRAM")
            Return Nothing
        Else
            pExtendedLine1GeoCo.RemoveGeometries(1, 1)
        End If

        Dim pExtendedLine2Geo As IPolycurve2
        Dim pExtendedLine2GeoCo As IGeometryCollection
        pExtendedLine2Geo = oGAM.LineToPolyline(oAcuerdoCircular.lSegmentosExtendidos(1))
        pExtendedLine2Geo.SplitAtPoints(lSplitpoints2.EnumVertices, False, True, 10)
        pExtendedLine2GeoCo = pExtendedLine2Geo

        If pExtendedLine2GeoCo.GeometryCount <= 1 Then
            MsgBox("Curvatura no es tangente en punto 2", MsgBoxStyle.Exclamation, "SIGOPRAM")
            Return Nothing
        Else
            pExtendedLine2GeoCo.RemoveGeometries(0, 1)
        End If

        'ADD Geometries
        Dim g1 As IGeometryCollection = pExtendedLine1GeoCo
        Dim g2 As IGeometryCollection = pExtendedLine2GeoCo
        Dim o2 As IGeometryCollection = oRamalCircularTramo
        Dim gc As IGeometryCollection = g1
        ' gc is the same collection as g1, so the result is L1 head, then the fillet parts, then
        ' L2 tail, in that order.
        gc.InsertGeometryCollection(1, o2)
        gc.InsertGeometryCollection(2, g2)

        Dim os_EjeTrazado As Polyline = New Polyline
        For i = 0 To gc.GeometryCount - 1
            Dim PtCollection As IPointCollection = gc.Geometry(i)
            For u = 0 To PtCollection.PointCount - 1
                os_EjeTrazado.AddPoint(PtCollection.Point(u))
            Next
        Next

        Return os_EjeTrazado
    End Function

    ''' <summary>
    ''' Uses lEjeArcos and EjeTrazado from CreateTrazado; dTolerancia is the largest distance a node
    ''' may move onto the axis.
    ''' </summary>
    Public Sub ImplantaTrazado(dTolerancia As Double)
        If bHaserror Then Exit Sub
        AjustaTrazadoRamal2(lEjeArcos, EjeTrazado, dTolerancia)

    End Sub


    ''' <summary>
    ''' Moves each node of the arcs to its nearest point on the axis, trims the arcs that touch it,
    ''' then cuts the axis into per-arc pieces and writes their shapes, lengths and costs, all
    ''' within one edit transaction.
    ''' </summary>
    Private Sub AjustaTrazadoRamal2(lArcos As List(Of VELROLIX.cArcos), EJEGeo As IGeometry, dTolerancia As Double)

        Dim lTuberias As List(Of VELROLIX.cTuberias)
        lTuberias = oProjecte.lTab_Tuberias

        Dim b3d As Boolean
        b3d = oProjecte.bUse3DLength

        Dim lNewNodes As List(Of VELROLIX.cNodos) = New List(Of VELROLIX.cNodos)

        For Each Arco As VELROLIX.cArcos In lArcos
            Dim FromNode, ToNode As VELROLIX.cNodos
            FromNode = Arco.lNodesArc(0)
            ToNode = Arco.lNodesArc(1)

            If lNewNodes.Contains(FromNode) = False Then lNewNodes.Add(FromNode)
            If lNewNodes.Contains(ToNode) = False Then lNewNodes.Add(ToNode)
        Next

        Dim SQLStr As String = ""

        'Movemos Nodos
        For Each oNewNode As VELROLIX.cNodos In lNewNodes
            ' Builds an OR filter with quotes doubled; nodes N1 and N2 give "IDNode ='N1' or
            ' IDNode ='N2' or ", and the next line cuts the last four characters; lArcos holds at
            ' least FromArc, so the string is never empty.
            SQLStr = SQLStr & "IDNode ='" & Replace(oNewNode.IDNode, "'", "''") & "' or "
        Next

        SQLStr = Left(SQLStr, Len(SQLStr) - 4)

        Dim QueryFilter As IQueryFilter = New QueryFilter
        Dim oFeatureClass As IFeatureClass
        oFeatureClass = oGAM.oNodFClass
        QueryFilter.WhereClause = SQLStr
        Dim oFeatureCursor As IFeatureCursor = oFeatureClass.Search(QueryFilter, False)

        Dim oFeature As IFeature = oFeatureCursor.NextFeature

        ' Every node and arc edit from here to CommitTransaction belongs to this transaction, and
        ' the tolerance check aborts it.
        oGAM.oTransaction.StartTransaction()

        Dim dicNewPoints As Dictionary(Of String, IPoint) = New Dictionary(Of String, IPoint)
        Dim AllnewpointsMPoint As IPointCollection = New Multipoint
        ' Keeps each node object's first coordinates so they can be put back in memory when the
        ' transaction is aborted.
        Dim dicOldXY As Dictionary(Of VELROLIX.cNodos, Double()) = New Dictionary(Of VELROLIX.cNodos, Double())

        While (oFeature IsNot Nothing)

            Dim CurIDNode As String = oFeature.Value(oFeature.Fields.FindField("idNode"))

            Dim oCurrentNodo As VELROLIX.cNodos = lNewNodes.Find(Function(w As cNodos) w.IDNode = CurIDNode)
            If Not oCurrentNodo Is Nothing Then
                Dim CurPoint As IPoint = New Point
                CurPoint = oFeature.Shape
                Dim CurNearPoint As IProximityOperator = EJEGeo
                ' The nearest point lies on the axis itself, with no extension past its ends.
                Dim oNewPoint As IPoint = CurNearPoint.ReturnNearestPoint(CurPoint, esriSegmentExtension.esriNoExtension)

                Dim dDistance As Double
                ' Planar distance only; a node at (3,4) from its new point moves 5, which aborts
                ' the whole run when dTolerancia is 2.
                dDistance = Math.Sqrt((oNewPoint.X - CurPoint.X) ^ 2 + (oNewPoint.Y - CurPoint.Y) ^ 2)

                If dDistance > dTolerancia Then
                    MsgBox("Distancia entre Arcos y Eje de Ramal demasiado elevada! Por Seguridad se abortá el proceso de ajuste." & vbCrLf & "Verifique que los ramales estén bien clasificado o aumente tolerancia.", MsgBoxStyle.Exclamation, "SIGOPRAM")
                    ' Rolls back the database edits, then restores the node objects, releases the
                    ' cursor and leaves before any arc is split.
                    oGAM.oTransaction.AbortTransaction()
                    For Each kvpOld As KeyValuePair(Of VELROLIX.cNodos, Double()) In dicOldXY
                        kvpOld.Key.X = kvpOld.Value(0)
                        kvpOld.Key.Y = kvpOld.Value(1)
                    Next
                    If System.Runtime.InteropServices.Marshal.IsComObject(oFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeatureCursor)
                    Exit Sub
                End If

                dicNewPoints.Add(CurIDNode, oNewPoint)
                AllnewpointsMPoint.AddPoint(oNewPoint)

                Dim doupdate As Boolean = True

                If doupdate Then

                    ' Only the first move of a node is recorded, so a restore returns it to its
                    ' original place.
                    If Not dicOldXY.ContainsKey(oCurrentNodo) Then dicOldXY.Add(oCurrentNodo, New Double() {oCurrentNodo.X, oCurrentNodo.Y})
                    oCurrentNodo.X = oNewPoint.X
                    oCurrentNodo.Y = oNewPoint.Y

                    oFeature.Shape = oNewPoint
                    oFeature.Value(oFeature.Fields.FindField("X")) = oNewPoint.X
                    oFeature.Value(oFeature.Fields.FindField("Y")) = oNewPoint.Y

                    ' Nodes of type RES keep their stored Z; the others take Z from the raster at
                    ' the new position.
                    If oCurrentNodo.TIPUS <> "RES" Then
                        oFeature.Value(oFeature.Fields.FindField("Z")) = MODGIS_F.GetPixelValue(oGAM.oMDT, oNewPoint, oGAM.oSRVector)
                    End If

                    oFeature.Store()

                    Dim oFClass As IFeatureClass
                    oFClass = oGAM.oArcFClass
                    ' Arcs are searched at the node's old position, that is the arcs that met it
                    ' before the move.
                    Dim CurArcafeatureCursor As IFeatureCursor = MODGIS_F.SearchFeature(oFClass, CurPoint, "", "", -1)
                    Dim CurArcafeature As IFeature = CurArcafeatureCursor.NextFeature

                    While (CurArcafeature IsNot Nothing)
                        Dim sValue As String
                        sValue = CurArcafeature.Value(CurArcafeature.Fields.FindField("NINI"))

                        Dim os_EjeTrazado As IPolyline2

                        os_EjeTrazado = CurArcafeature.Shape

                        Dim pc As IPointCollection
                        pc = os_EjeTrazado
                        ' When the node is the arc's start, vertex 0 moves and segments are
                        ' scanned from the second one, since the first now starts at the moved
                        ' point; if the new point lies on segment P2-P3 of P0..P5, RemovePoints(1,
                        ' 2) drops P1 and P2, leaving P0', P3, P4, P5.
                        If sValue = CurIDNode Then ' IS Nini
                            pc.UpdatePoint(0, oNewPoint)

                            For v = 1 To pc.PointCount - 2
                                Dim Point1 As IPoint = New Point
                                Dim Point2 As IPoint = New Point
                                pc.QueryPoint(v, Point1)
                                pc.QueryPoint(v + 1, Point2)
                                Dim Yacopsegment As IPolyline
                                Yacopsegment = oGAM.GetPolylineFromPoints(Point1, Point2)
                                Dim oRo As IRelationalOperator2 = Yacopsegment
                                If oRo.IsNear(CType(oNewPoint, IGeometry), 0.0001) = True Then
                                    pc.RemovePoints(1, v)
                                    Exit For
                                End If
                            Next
                        Else
                            ' When the node is the arc's end, the last vertex moves and the first
                            ' segment within 0.0001 cuts the rest; for P0..P5 and a match on
                            ' P1-P2, RemovePoints(2, 3) drops P2 to P4, leaving P0, P1, P5'; a
                            ' match only on the last segment removes nothing.
                            pc.UpdatePoint(pc.PointCount - 1, oNewPoint)
                            For v = 0 To pc.PointCount - 2
                                Dim Point1 As IPoint = New Point
                                Dim Point2 As IPoint = New Point
                                pc.QueryPoint(v, Point1)
                                pc.QueryPoint(v + 1, Point2)
                                Dim Yacopsegment As IPolyline
                                Yacopsegment = oGAM.GetPolylineFromPoints(Point1, Point2)
                                Dim oRo As IRelationalOperator2 = Yacopsegment
                                If oRo.IsNear(CType(oNewPoint, IGeometry), 0.0001) = True Then
                                    pc.RemovePoints(v + 1, pc.PointCount - v - 2)
                                    Exit For
                                End If
                            Next
                        End If

                        Dim outPol As IPolyline = pc
                        CurArcafeature.Shape = outPol
                        ' The cost length follows the project's choice of 3D or planar length,
                        ' while Length_3d is stored either way.
                        Dim Length3d As Double = oGAM.Get3DLengthFromFeatuere(CurArcafeature)
                        Dim linelength As Double
                        If b3d = True Then
                            linelength = Length3d
                        Else
                            linelength = outPol.Length
                        End If

                        ' Cost is unit cost times length, for example 12.5 × 40 = 500; a null
                        ' material sets 0, and a material not in lTuberias leaves the cost as it
                        ' was.
                        If IsDBNull(CurArcafeature.Value(CurArcafeature.Fields.FindField("TUB_MATERIAL"))) = False Then
                            Dim csCurTuberia As String = CurArcafeature.Value(CurArcafeature.Fields.FindField("TUB_MATERIAL"))
                            Dim oTub As cTuberias = lTuberias.Find(Function(w As cTuberias) w.Referencia = csCurTuberia)
                            If Not oTub Is Nothing Then
                                CurArcafeature.Value(CurArcafeature.Fields.FindField("TUB_COSTE")) = oTub.Coste * linelength
                            End If

                        Else
                            CurArcafeature.Value(CurArcafeature.Fields.FindField("TUB_COSTE")) = 0
                        End If


                        CurArcafeature.Value(CurArcafeature.Fields.FindField("Length_3d")) = Length3d

                        CurArcafeature.Store()
                        CurArcafeature = CurArcafeatureCursor.NextFeature
                    End While
                    ' Each node's arc cursor is released before the next node is read.
                    If System.Runtime.InteropServices.Marshal.IsComObject(CurArcafeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(CurArcafeatureCursor)

                End If
            End If

            oFeature = oFeatureCursor.NextFeature
        End While


        If System.Runtime.InteropServices.Marshal.IsComObject(oFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeatureCursor)

        Dim osPolycurveBrige As IPolycurve2
        osPolycurveBrige = EJEGeo

        ' Cuts the axis at every new node position, with cutoff 100, so each part runs between
        ' consecutive moved nodes.
        osPolycurveBrige.SplitAtPoints(AllnewpointsMPoint.EnumVertices, False, True, 100)

        Dim osBridgeCollection As IGeometryCollection
        osBridgeCollection = osPolycurveBrige

        Dim odicNewTramos As Dictionary(Of String, IPolyline) = New Dictionary(Of String, IPolyline)

        ' Each part is matched to the moved node whose point equals its first vertex exactly, and
        ' then to the arc of type R that starts at that node; parts with no match are dropped.
        For i = 0 To osBridgeCollection.GeometryCount - 1
            Dim PtCollection As IPointCollection = osBridgeCollection.Geometry(i)
            Dim os_EjeTrazado As Polyline = New Polyline
            For u = 0 To PtCollection.PointCount - 1
                os_EjeTrazado.AddPoint(PtCollection.Point(u))
            Next
            Dim ptcNewGeo As IPoint = PtCollection.Point(0)
            ' -1 is stored as the string "-1", which stays as the key when no node matches.
            Dim csIdArcoNini As String = -1
            For Each kvp As KeyValuePair(Of String, IPoint) In dicNewPoints
                If kvp.Value.X = ptcNewGeo.X And kvp.Value.Y = ptcNewGeo.Y Then
                    csIdArcoNini = kvp.Key : Exit For
                End If
            Next
            Dim curARCO As VELROLIX.cArcos = lArcos.Find(Function(w As cArcos) w.NINI = csIdArcoNini And w.TIPUS = "R")
            If Not curARCO Is Nothing Then odicNewTramos.Add(curARCO.IDArc, os_EjeTrazado)
        Next

        SQLStr = ""
        ' Same OR filter as for the nodes, now on IDarc over all arcs of the route.
        For Each oNewArc As VELROLIX.cArcos In lArcos
            SQLStr = SQLStr & "IDarc ='" & Replace(oNewArc.IDArc, "'", "''") & "' or "
        Next

        SQLStr = Left(SQLStr, Len(SQLStr) - 4)

        QueryFilter.WhereClause = SQLStr
        oFeatureCursor = oGAM.oArcFClass.Search(QueryFilter, False)
        oFeature = oFeatureCursor.NextFeature

        While (oFeature IsNot Nothing)
            Dim CurIDNode As String = oFeature.Value(oFeature.Fields.FindField("IDArc"))

            If odicNewTramos.ContainsKey(CurIDNode) Then
                Dim previuosPoly As IPolyline
                odicNewTramos.TryGetValue(CurIDNode, previuosPoly)

                Dim TSimp As ITopologicalOperator = previuosPoly
                ' The piece is simplified only when it is not already known to be simple, before
                ' it becomes the arc's shape.
                If TSimp.IsKnownSimple = False Then TSimp.Simplify()

                oFeature.Shape = previuosPoly
                Dim Length3d As Double = oGAM.Get3DLengthFromFeatuere(oFeature)
                Dim linelength As Double
                If b3d = True Then
                    linelength = Length3d
                Else
                    linelength = previuosPoly.Length
                End If

                If IsDBNull(oFeature.Value(oFeature.Fields.FindField("TUB_MATERIAL"))) = False Then
                    Dim csCurTuberia As String = oFeature.Value(oFeature.Fields.FindField("TUB_MATERIAL"))
                    Dim oTub As cTuberias = lTuberias.Find(Function(w As cTuberias) w.Referencia = csCurTuberia)
                    If Not oTub Is Nothing Then
                        oFeature.Value(oFeature.Fields.FindField("TUB_COSTE")) = oTub.Coste * linelength
                    End If

                Else
                    oFeature.Value(oFeature.Fields.FindField("TUB_COSTE")) = 0
                End If

                oFeature.Value(oFeature.Fields.FindField("Length_3d")) = Length3d

                oFeature.Store()
                oFeature = oFeatureCursor.NextFeature
            Else
                oFeature = oFeatureCursor.NextFeature
            End If
        End While

        If System.Runtime.InteropServices.Marshal.IsComObject(oFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeatureCursor)

        ' Called while the edit transaction is still open, just before the commit.
        g_oGlobalsArcGis.SincronizaRamal(oProjecte.sRED, -1, Nothing)

        oGAM.oTransaction.CommitTransaction()

        Dim oNodeFLayer As ILayer
        ' Finds the Nodos layer for the current simulation, marks it cached and refreshes the
        ' geography phase so the moved network is shown.
        oNodeFLayer = MODGIS_F.GetFlayer(oGAM.oMxDoc, "Nodos", oGAM.oGlobals.sSimulName, "")
        oNodeFLayer.Cached = True

        oGAM.oMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)
    End Sub

End Class
