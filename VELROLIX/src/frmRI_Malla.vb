Option Compare Text

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Mesh of laterals of the mesh tool (Tool_RI_MallaPuntoSlope). The first click picks a plot:
''' its outline shrunk by "Margen" is drawn (m_theParcelBuffer). A point and a direction (or X, Y
''' and "Dirección" typed here) then draw the laterals: lines in that direction through the point,
''' one every "Separación" metres across the plot, cut to the shrunk outline. "Consolidar" (or Enter
''' in the tool) inserts the drawn laterals in the plot's network as pipes.
''' </summary>
Public Class frmRI_Malla

    ''' <summary>The graphic of the shrunk plot outline, removed by the tool before the next plot.</summary>
    Public m_theParcelBuffer As IElement
    ' The shrunk outline, the network of the plot, and the laterals drawn with their graphics.
    Private m_pZona As IPolygon
    Private m_sRed As String = ""
    Private m_lLaterales As New List(Of IPolyline)
    Private m_lElementos As New List(Of IElement)

    Private Sub frmRI_Malla_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_oRegional.UpdateControlText("", Me)
        ' The default margin in the regional decimals, as LeeNumero reads it first ("0.5" read 5 under a comma decimal).
        txtMargen.Text = CStr(0.5)
    End Sub

    Private Sub frmRI_Malla_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        BorraMalla()
        RemoveGraphicFromMap(g_oGlobalsArcGis.oMxDoc.FocusMap, m_theParcelBuffer)
        m_theParcelBuffer = Nothing
        theRI_MallaForm = Nothing
    End Sub

    ''' <summary>
    ''' Picks the plot under pPoint and draws its outline shrunk by the margin. No plot there:
    ''' nothing is drawn and the laterals have no area.
    ''' </summary>
    Public Sub CreateParcelMarginPoligon2(ByVal pPoint As IPoint)
        m_pZona = Nothing
        lblParcela.Text = ""
        Dim pFClass As IFeatureClass = g_oGlobalsArcGis.oParFClass
        If pFClass Is Nothing Then pFClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Parcelas", False)
        If pFClass Is Nothing Then Exit Sub
        Dim pCursor As IFeatureCursor = SearchFeature(pFClass, pPoint, "")
        Dim pFeat As IFeature = pCursor.NextFeature
        If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)
        If pFeat Is Nothing Then
            lblParcela.Text = "Sin parcela en el punto"
            Exit Sub
        End If
        m_sRed = GetFieldText(pFeat, "RED")
        lblParcela.Text = "Parcela " & GetFieldText(pFeat, "ID_PAR") & " (" & m_sRed & ")"
        Dim dMargen As Double = LeeNumero(txtMargen, 0)
        Dim pZona As IGeometry = pFeat.Shape
        If dMargen > 0 Then pZona = CType(pFeat.Shape, ITopologicalOperator).Buffer(-dMargen)
        m_pZona = TryCast(pZona, IPolygon)
        If m_pZona Is Nothing OrElse m_pZona.IsEmpty Then
            m_pZona = Nothing
            lblParcela.Text &= ": margen mayor que la parcela"
            Exit Sub
        End If
        AddGraphicToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, m_pZona, System.Drawing.Color.Green, System.Drawing.Color.Empty, m_theParcelBuffer, "", Nothing, True, 2, 2)
    End Sub

    ''' <summary>
    ''' Draws the laterals: lines at angle dAlpha (radians, from the X axis) through pPoint and every
    ''' "Separación" metres beside it, cut to the shrunk plot. The laterals drawn before are replaced.
    ''' </summary>
    Public Sub PintaMallaGraphicos(ByVal pPoint As IPoint, ByVal dAlpha As Double)
        BorraMalla()
        If m_pZona Is Nothing OrElse pPoint Is Nothing Then Exit Sub
        Dim dSep As Double = LeeNumero(txtSeparacion, 1)
        If dSep <= 0 Then Exit Sub
        Dim oEnv As IEnvelope = m_pZona.Envelope
        ' Lines long enough to cross the whole plot from any point inside its envelope.
        Dim dR As Double = Math.Sqrt(oEnv.Width ^ 2 + oEnv.Height ^ 2) + Math.Abs(pPoint.X - (oEnv.XMin + oEnv.XMax) / 2) + Math.Abs(pPoint.Y - (oEnv.YMin + oEnv.YMax) / 2)
        Dim dx As Double = Math.Cos(dAlpha), dy As Double = Math.Sin(dAlpha)
        Dim nx As Double = -dy, ny As Double = dx
        Dim n As Integer = CInt(Math.Ceiling(dR / dSep))
        For k As Integer = -n To n
            Dim cx As Double = pPoint.X + nx * k * dSep, cy As Double = pPoint.Y + ny * k * dSep
            Dim pLine As IPolyline = New Polyline
            Dim p1 As IPoint = New PointClass, p2 As IPoint = New PointClass
            p1.PutCoords(cx - dx * dR, cy - dy * dR)
            p2.PutCoords(cx + dx * dR, cy + dy * dR)
            CType(pLine, IPointCollection).AddPoint(p1)
            CType(pLine, IPointCollection).AddPoint(p2)
            Dim pCut As IGeometry = CType(m_pZona, ITopologicalOperator).Intersect(pLine, esriGeometryDimension.esriGeometry1Dimension)
            If pCut Is Nothing OrElse pCut.IsEmpty Then Continue For
            ' A concave plot can cut a line in several pieces: each is a lateral.
            Dim pParts As IGeometryCollection = TryCast(pCut, IGeometryCollection)
            If pParts Is Nothing OrElse pParts.GeometryCount <= 1 Then
                AddLateral(CType(pCut, IPolyline))
            Else
                For i As Integer = 0 To pParts.GeometryCount - 1
                    Dim pPart As IGeometryCollection = New Polyline
                    pPart.AddGeometry(pParts.Geometry(i))
                    AddLateral(CType(pPart, IPolyline))
                Next
            End If
        Next
        g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
    End Sub

    Private Sub AddLateral(ByVal pLateral As IPolyline)
        If pLateral Is Nothing OrElse pLateral.IsEmpty OrElse pLateral.Length < 0.001 Then Exit Sub
        Dim oElement As IElement = Nothing
        AddGraphicToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, pLateral, System.Drawing.Color.Blue, System.Drawing.Color.Blue, oElement, "", Nothing, False, 1)
        m_lLaterales.Add(pLateral)
        If oElement IsNot Nothing Then m_lElementos.Add(oElement)
    End Sub

    ''' <summary>Removes an element from the map's graphics (nothing for Nothing).</summary>
    Public Sub RemoveGraphicFromMap(ByVal pMap As IMap, ByVal oElement As IElement)
        If pMap Is Nothing Or oElement Is Nothing Then Exit Sub
        Try
            CType(pMap, IGraphicsContainer).DeleteElement(oElement)
            g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "frmRI_Malla.RemoveGraphicFromMap")
        End Try
    End Sub

    Private Sub BorraMalla()
        For Each oElement As IElement In m_lElementos
            RemoveGraphicFromMap(g_oGlobalsArcGis.oMxDoc.FocusMap, oElement)
        Next
        m_lElementos.Clear()
        m_lLaterales.Clear()
    End Sub

    Private Sub cmdRedibujar_Click(sender As Object, e As EventArgs) Handles cmdRedibujar.Click
        Dim pPoint As IPoint = New PointClass
        pPoint.PutCoords(LeeNumero(txtX, 0), LeeNumero(txtY, 0))
        PintaMallaGraphicos(pPoint, Math.PI * LeeNumero(txtslope, 0) / 180)
    End Sub

    Private Sub cmdBorrar_Click(sender As Object, e As EventArgs) Handles cmdBorrar.Click
        BorraMalla()
    End Sub

    Private Shared Function LeeNumero(ByVal oText As TextBox, ByVal dDefecto As Double) As Double
        Dim d As Double
        If Double.TryParse(oText.Text, d) Then Return d
        If Double.TryParse(oText.Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return d
        Return dDefecto
    End Function

End Class
