Option Compare Text

Imports System.IO
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Grids of the available-pressure study (plots grid, piezometric and available-pressure grids) and
''' the critical points it marks in Puntos_Z.
''' </summary>
Partial Public Class cGlobalsArcMap

    ''' <summary>The grid sName (an ASCII grid, ".asc" when it has no extension) of the folder, or Nothing.</summary>
    Public Function GetGRIDRaster(ByVal sFolder As String, ByVal sName As String) As IRaster2
        Dim oRDS As IRasterDataset = MODGIS_F.GetRasterDataset(sFolder, System.IO.Path.GetFileNameWithoutExtension(sName), System.IO.Path.GetExtension(sName))
        If oRDS Is Nothing Then Return Nothing
        Return oRDS.CreateDefaultRaster
    End Function

    ''' <summary>
    ''' Adds the point to the class (Puntos_Z: the critical point of a plot); with bBorrar the points
    ''' of the class at that place are deleted instead. bRefresh redraws the map.
    ''' </summary>
    Public Sub EditPuntosLZ(ByVal oPoint As IPoint, ByVal oFClass As IFeatureClass, ByVal bBorrar As Boolean, ByVal bRefresh As Boolean)
        If oPoint Is Nothing Or oFClass Is Nothing Then Exit Sub
        If bBorrar Then
            Dim oCursor As IFeatureCursor = MODGIS_F.SearchUpdateFeature(oFClass, oPoint)
            Do While Not oCursor.NextFeature Is Nothing
                oCursor.DeleteFeature()
            Loop
        Else
            Dim oFeature As IFeature = oFClass.CreateFeature
            oFeature.Shape = oPoint
            Dim iX As Integer = oFeature.Fields.FindField("X"), iY As Integer = oFeature.Fields.FindField("Y")
            If iX >= 0 Then oFeature.Value(iX) = oPoint.X
            If iY >= 0 Then oFeature.Value(iY) = oPoint.Y
            oFeature.Store()
        End If
        If bRefresh Then oMxDoc.ActiveView.Refresh()
    End Sub

    ''' <summary>
    ''' The symbology of a layer file (.lyr) for the layer sLayerName: layer files hold the host's
    ''' symbology, which is not read here; the status bar says so and the layer keeps its drawing.
    ''' </summary>
    Public Sub ApplySymbology(ByVal sLayerName As String, ByVal sLyrFile As String)
        If Not oStatusBar Is Nothing Then oStatusBar.Message(0) = sLayerName & ": no se aplica la simbología de " & sLyrFile
    End Sub

    ''' <summary>
    ''' From the available pressure of each cell (sPDispTxt, an ASCII grid) writes the available-pressure
    ''' grid (sPDispGrid) and the piezometric grid (sPiezoGrid: terrain of sMDTPath under the cell centre
    ''' plus the available pressure), both ASCII grids (".asc"); cells without data stay without data.
    ''' </summary>
    Public Sub ZREGOutputs(ByVal sPDispTxt As String, ByVal sMDTPath As String, ByVal sPiezoGrid As String, ByVal sPDispGrid As String)
        Dim lLines As String() = File.ReadAllLines(RutaLocal(sPDispTxt))
        Dim dicHeader As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
        For i As Integer = 0 To 5
            Dim sParts As String() = lLines(i).Split(New Char() {" "c, vbTab}, StringSplitOptions.RemoveEmptyEntries)
            dicHeader(sParts(0)) = Double.Parse(sParts(1), Globalization.CultureInfo.InvariantCulture)
        Next
        Dim nCols As Integer = CInt(dicHeader("ncols")), nRows As Integer = CInt(dicHeader("nrows"))
        Dim dX0 As Double = dicHeader("xllcorner"), dY0 As Double = dicHeader("yllcorner"), dCell As Double = dicHeader("cellsize")
        Dim dNoData As Double = dicHeader("NODATA_value")
        Dim oMDT As IRaster2 = Nothing
        Dim oMDTDS As IRasterDataset = GetRasterDataset(sMDTPath)
        If Not oMDTDS Is Nothing Then oMDT = oMDTDS.CreateDefaultRaster

        Dim sbPDisp As New System.Text.StringBuilder, sbPiezo As New System.Text.StringBuilder
        For i As Integer = 0 To 5
            sbPDisp.AppendLine(lLines(i))
            sbPiezo.AppendLine(lLines(i))
        Next
        For r As Integer = 0 To nRows - 1
            Dim sCells As String() = lLines(6 + r).Split(New Char() {" "c, vbTab}, StringSplitOptions.RemoveEmptyEntries)
            Dim lPDisp As New List(Of String), lPiezo As New List(Of String)
            For c As Integer = 0 To nCols - 1
                Dim d As Double = Double.Parse(sCells(c), Globalization.CultureInfo.InvariantCulture)
                lPDisp.Add(d.ToString(Globalization.CultureInfo.InvariantCulture))
                Dim dPiezo As Double = dNoData
                If d <> dNoData AndAlso Not oMDT Is Nothing Then
                    Dim oPt As IPoint = New Point
                    oPt.PutCoords(dX0 + (c + 0.5) * dCell, dY0 + (nRows - r - 0.5) * dCell)
                    Dim dZ As Double = MODGIS_F.GetPixelValue(oMDT, oPt, Nothing)
                    If dZ <> -9999 Then dPiezo = dZ + d
                End If
                lPiezo.Add(dPiezo.ToString(Globalization.CultureInfo.InvariantCulture))
            Next
            sbPDisp.AppendLine(String.Join(" ", lPDisp))
            sbPiezo.AppendLine(String.Join(" ", lPiezo))
        Next
        File.WriteAllText(ConExtensionAsc(sPDispGrid), sbPDisp.ToString)
        File.WriteAllText(ConExtensionAsc(sPiezoGrid), sbPiezo.ToString)
    End Sub

    Private Shared Function ConExtensionAsc(ByVal sPath As String) As String
        sPath = RutaLocal(sPath)
        If System.IO.Path.HasExtension(sPath) Then Return sPath
        Return sPath & ".asc"
    End Function

End Class
