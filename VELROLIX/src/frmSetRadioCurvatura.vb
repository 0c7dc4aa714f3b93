' Lets the user choose the radius of a circular fillet (cTrazado.cAcuerdoCircular) and previews it
' on the ArcMap map. The constructor stores the fillet, has it compute its minimum and maximum
' radii, shows them and draws the fillet at their rounded midpoint. After that, each mouse-wheel
' notch or Enter key in TextBox1 redraws through DibujaAcuerdoCircular, and the box then shows the
' RadioCurva that the fillet reports. OK applies the owning cTrazado to the map. Closing clears
' the preview graphics, releases the global form reference and shows g_App again.
Option Compare Text
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Public Class frmSetRadioCurvatura
    ''' <summary>
    ''' Every handler draws through this fillet; it is set in the constructor before
    ''' StartFilletTool, so handlers rely on it being non-null.
    ''' </summary>
    Public oAC As cTrazado.cAcuerdoCircular
    Private oMetaGeneral As cMetaGeneral
    Private oTuberias As cTuberias
    Private bUse3d As Boolean
    Private lTuberias As List(Of cTuberias)

    ''' <summary>
    ''' InitializeComponent must run before StartFilletTool, because that method writes to the
    ''' labels and to TextBox1.
    ''' </summary>
    Public Sub New(oAcuerdoCircular As cTrazado.cAcuerdoCircular)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        oAC = oAcuerdoCircular
        StartFilletTool()

    End Sub
    Public Sub StartFilletTool()
        Dim oPR As IPoint
        Dim Radio As Double
        Try
            ' RMin and RMax are only valid after this call. Example: RMin 120.34 and RMax 480 give
            ' the labels "RMin = 120.3" and "RMax = 480", and a start radius of Math.Round(300.17)
            ' = 300.
            oAC.CalculaRadiosAcuerdoCircular()
            lblRMin.Text = "RMin = " & Math.Round(oAC.RMin, 1)
            lblRMax.Text = "RMax = " & Math.Round(oAC.RMax, 1)

            Radio = Math.Round((oAC.RMin + oAC.RMax) / 2)
            TextBox1.Text = Radio

            oAC.DibujaAcuerdoCircular(Radio)

        Catch ex As Exception
            ' On any failure the form stays open with whatever labels were already set.
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub frmSetRadioCurvatura_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Removes the preview elements and redraws only the graphics phase, so the feature layers
        ' are not redrawn.
        g_oGlobalsArcGis.ClearElements()
        g_oGlobalsArcGis.oMxDoc.ActiveView.PartialRefresh(
                esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)
        ' Disposing and clearing the shared reference lets the next request create a fresh form
        ' instead of reusing a closed one.
        If theSetRadioCurvaturaForm IsNot Nothing Then
            theSetRadioCurvaturaForm.Dispose()
            theSetRadioCurvaturaForm = Nothing
        End If
        g_App.Visible = True
    End Sub

    Private Sub frmSetRadioCurvatura_Load(sender As Object, e As EventArgs) Handles Me.Load
        g_oRegional.UpdateControlText("", Me)
    End Sub


    Private Sub TextBox1_MouseWheel(sender As Object, e As MouseEventArgs) Handles TextBox1.MouseWheel
        Dim Radio As Double
        Dim increm As Double

        ' An empty box is treated as 0, so a wheel notch on it requests a radius of 1 or -1.
        If TextBox1.Text = "" Then TextBox1.Text = 0

        ' Only the sign of Delta counts, so a fast scroll still moves a single unit.
        If e.Delta > 0 Then
            increm = 1
        Else
            increm = -1
        End If

        ' CInt rounds the text to a whole number, so each wheel notch moves one unit from the
        ' rounded value whatever the size of e.Delta. Text that is not numeric is ignored.
        If Not IsNumeric(TextBox1.Text) Then Exit Sub
        Radio = CInt(TextBox1.Text) + increm
        ' Example: text "300.6" becomes CInt 301, so a notch up requests 302.
        oAC.DibujaAcuerdoCircular(Radio)

        ' The box shows the radius the fillet reports after drawing, not the requested value, so
        ' the next notch starts from that value.
        TextBox1.Text = oAC.RadioCurva
    End Sub


    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub

    ' Allow change radius using keyboard for especific radius
    Private Sub TextBox1_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyUp
        Dim R As Double
        Dim oLine As IPolyline
        Dim oGM As IGeometry
        Dim oElem As IElement

        If e.KeyCode = Keys.Enter Then
            ' Option Compare Text makes "r" match as well. Entering R replaces the fillet preview
            ' with a straight line from oPT1 to oPT2.
            If Not TextBox1.Text = "R" Then
                ' The text converts implicitly to Double; text that does not parse as a number in
                ' the current culture is ignored.
                If Not IsNumeric(TextBox1.Text) Then Exit Sub
                R = TextBox1.Text
                oAC.DibujaAcuerdoCircular(R)
                TextBox1.Text = oAC.RadioCurva
            Else
                oLine = g_oGlobalsArcGis.CreateLineFrom2Points(oAC.oPT1, oAC.oPT2)
                oGM = oLine
                Dim oGc As IGraphicsContainer = g_oGlobalsArcGis.oMxDoc.FocusMap
                ' Deletes every graphic element in the focus map, not only this form's preview.
                oGc.DeleteAllElements()
                AddGraphicToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, oGM, Color.Red, Color.Red, oElem, Nothing, "Recta", True, 6, 1)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Builds a counter-clockwise full circle around (x, y) as one closed ring inside a polygon.
    ''' The CircleElement only carries the polygon and hands it back as the result.
    ''' </summary>
    Private Function DrawCircle(ByVal radius As Double, ByVal x As Double, ByVal y As Double) As IGeometry
        Dim point As IPoint
        Dim circularArc As ICircularArc
        Dim constructCircularArc As IConstructCircularArc
        Dim segment As ISegment
        Dim segmentCollection As ISegmentCollection
        Dim ring As IRing
        Dim geometryCollection As IGeometryCollection
        Dim element As IElement
        Dim geometry As IGeometry

        point = New Point()
        point.PutCoords(x, y)


        circularArc = New CircularArc()
        constructCircularArc = TryCast(circularArc, IConstructCircularArc)
        constructCircularArc.ConstructCircle(point, radius, True)
        segment = TryCast(circularArc, ISegment)


        segmentCollection = New Ring()
        Dim oMiss As Object
        ' Type.Missing for the before and after arguments appends the segment at the end of the
        ' collection.
        oMiss = Type.Missing
        segmentCollection.AddSegment(segment, oMiss, oMiss)
        ring = TryCast(segmentCollection, IRing)
        ring.Close()


        geometryCollection = New Polygon()
        geometryCollection.AddGeometry(ring, oMiss, oMiss)


        element = New CircleElement()
        element.Geometry = TryCast(geometryCollection, IGeometry)

        geometry = element.Geometry

        Return geometry

    End Function

    ''' <summary>
    ''' Runs for the upstream arc, then the downstream arc. For each arc it walks consecutive vertex
    ''' pairs and keeps the first segment that touches a 0.001 buffer around that arc's point. The
    ''' list therefore holds zero to two lines. Index 0 is upstream only when the upstream arc found
    ''' a match.
    ''' </summary>
    Private Function GetLineSegments(oArcoUS As cArcos, oArcoDS As cArcos, oPTUS As IPoint, oPTDS As IPoint) As List(Of ILine)
        Dim oLines As New List(Of ILine)
        Dim i As Integer
        Dim oPT2 As IPoint
        Dim oPT1 As IPoint
        Dim oL As ILine
        Dim oCArcos As cArcos
        Dim oPT As IPoint


        For i = 1 To 2
            If i = 1 Then
                oCArcos = oArcoUS
                oPT = oPTUS
            Else
                oCArcos = oArcoDS
                oPT = oPTDS
            End If
            oPT1 = New Point
            oPT2 = New Point
            oL = New Line

            ' An arc with fewer than two vertices runs no iterations and adds nothing.
            For j = 0 To oCArcos.lVertices.Count - 2
                oPT1.PutCoords(oCArcos.lVertices.Item(j).X, oCArcos.lVertices.Item(j).Y)
                oPT2.PutCoords(oCArcos.lVertices.Item(j + 1).X, oCArcos.lVertices.Item(j + 1).Y)
                oL.PutCoords(oPT1, oPT2)
                oL.SpatialReference = g_oGlobalsArcGis.oSRVector

                Dim oLine As Polyline = New Polyline
                oLine.AddPoint(oPT1)
                oLine.AddPoint(oPT2)
                Dim oTOperator As ITopologicalOperator
                Dim oPoly As Polygon
                Dim oRO As IRelationalOperator

                oTOperator = oPT
                ' The tiny buffer is a tolerance, so a point lying on the segment counts despite
                ' rounding.
                oPoly = oTOperator.Buffer(0.001)

                oRO = oLine
                If oRO.Disjoint(oPoly) = False Then
                    oLines.Add(oL)
                    Exit For
                End If
            Next

        Next

        Return oLines
    End Function

    ''' <summary>
    ''' Draws both input lines. It extends L1 at its to-end and L2 at its from-end, clips each
    ''' extension to a 1000-unit circle around that end, draws the clipped parts and returns them as
    ''' straight lines.
    ''' </summary>
    Private Function GetExtendedLines(pSegment1 As ILine, pSegment2 As ILine) As List(Of ILine)
        Dim distance As Double = 1000
        Dim ElementoTest As IElement
        Dim L1 As ILine
        L1 = pSegment1
        Dim L2 As ILine
        L2 = pSegment2

        Dim L1Eq As New Polyline
        L1Eq.AddPoint(L1.FromPoint)
        L1Eq.AddPoint(L1.ToPoint)
        AddGraphicToMap(g_oGlobalsARCGIS.oMxDoc.FocusMap, L1Eq, Color.Red, Color.Red, ElementoTest, Nothing, "L1", True, 6, 4)

        ' Prolongate L1 to the end of right direction
        Dim L1Extended As IConstructLine = New Line()
        L1Extended.ConstructExtended(L1, esriSegmentExtension.esriExtendTangentAtTo)

        ' Use the polyline class instead a line
        Dim L1ExtendedPL As Line = New Line
        L1ExtendedPL = DirectCast(L1Extended, Line)
        Dim pl2 As Polyline = New Polyline
        pl2.AddPoint(L1ExtendedPL.FromPoint)
        pl2.AddPoint(L1ExtendedPL.ToPoint)


        Dim pTopo As ITopologicalOperator
        Dim buffer As IPolygon
        ' The L1 buffer centres on where L1 ends, and the L2 buffer below centres on where L2
        ' starts. Each kept part therefore stays within 1000 units of the joint.
        pTopo = L1.ToPoint
        buffer = pTopo.Buffer(distance)


        ' Intersection figure
        Dim intersection As IGeometry
        pTopo = buffer
        ' Asking for the 1-dimensional intersection yields a polyline, which is why the cast to
        ' IPolyline further down is possible.
        intersection = pTopo.Intersect(pl2, esriGeometryDimension.esriGeometry1Dimension)

        AddGraphicToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, intersection, Color.DarkRed, Color.DarkRed, ElementoTest, Nothing, "L1", True, 6, 1)

        Dim L2Eq As New Polyline
        L2Eq.AddPoint(L2.FromPoint)
        L2Eq.AddPoint(L2.ToPoint)
        AddGraphicToMap(g_oGlobalsARCGIS.oMxDoc.FocusMap, L2Eq, Color.Red, Color.Red, ElementoTest, Nothing, "L2", True, 6, 4)

        ' Prolongate L2 to the end of right direction
        Dim L2Extended As IConstructLine = New Line()
        L2Extended.ConstructExtended(L2, esriSegmentExtension.esriExtendTangentAtFrom)

        ' Use the polyline class instead a line
        Dim L2ExtendedPL As Line = New Line
        L2ExtendedPL = DirectCast(L2Extended, Line)

        Dim pl4 As Polyline = New Polyline
        pl4.AddPoint(L2ExtendedPL.FromPoint)
        pl4.AddPoint(L2ExtendedPL.ToPoint)

        Dim pTopoL2 As ITopologicalOperator
        Dim bufferL2 As IPolygon
        pTopoL2 = L2.FromPoint
        bufferL2 = pTopoL2.Buffer(distance)

        Dim intersectionL2 As IGeometry
        pTopoL2 = bufferL2
        intersectionL2 = pTopoL2.Intersect(pl4, esriGeometryDimension.esriGeometry1Dimension)

        AddGraphicToMap(g_oGlobalsARCGIS.oMxDoc.FocusMap, intersectionL2, Color.Blue, Color.Blue, ElementoTest, Nothing, "L2", True, 6, 1)


        Dim linea1 As ILine = New Line()
        Dim linea2 As ILine = New Line()
        Dim plinea1 As IPolyline
        Dim plinea2 As IPolyline

        plinea1 = intersection
        plinea2 = intersectionL2
        ' Only the first and last points are kept. A multi-part clip result collapses to one
        ' straight line between them.
        linea1.PutCoords(plinea1.FromPoint, plinea1.ToPoint)
        linea2.PutCoords(plinea2.FromPoint, plinea2.ToPoint)
        Dim listaLineas As New List(Of ILine)
        listaLineas.Add(linea1)
        listaLineas.Add(linea2)

        Return listaLineas

    End Function

    'Convert ICircularArc to IGeometry
    Private Function ToGeometry(ByVal aCircularArc As ICircularArc) As IGeometry

        Dim segment As ISegment
        Dim segmentCollection As ISegmentCollection
        Dim ring As IRing
        Dim geometryCollection As IGeometryCollection
        Dim element As IElement

        segment = TryCast(aCircularArc, ISegment)
        segmentCollection = New Ring

        Dim oMiss As Object
        oMiss = Type.Missing
        segmentCollection.AddSegment(segment, oMiss, oMiss)


        ring = TryCast(segmentCollection, IRing)

        geometryCollection = New Polygon

        geometryCollection.AddGeometry(ring, oMiss, oMiss)
        element = New CircleElement
        element.Geometry = TryCast(geometryCollection, IGeometry)

        Return element.Geometry
    End Function

    Private Sub lblRMin_Click(sender As Object, e As EventArgs) Handles lblRMin.Click

    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim oT As cTrazado
        ' The fillet hands back the cTrazado it belongs to, and the whole alignment is applied
        ' from there.
        oT = oAC.GetTrazado
        oT.ImplantaTrazado(10000)

        ' A full refresh is needed here, unlike the graphics-only refresh on close, because
        ' applying the alignment changes more than the graphics layer. The form stays open after
        ' OK.
        g_oGlobalsARCGIS.oMxDoc.ActiveView.Refresh()
    End Sub
End Class
