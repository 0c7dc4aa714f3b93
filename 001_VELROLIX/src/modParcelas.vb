Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

' Edits of the plots (Parcelas) made from the map tools: cutting a plot with a drawn line and the
' groupings left behind when plots are deleted.
Module modParcelas

    ''' <summary>
    ''' Cuts every plot the drawn line crosses: the plot keeps the first piece and each other piece
    ''' becomes a new plot with the same attributes. A line that does not split a plot leaves it as it is.
    ''' </summary>
    Public Sub CortarParcela(ByVal pGeom As IGeometry)
        If pGeom Is Nothing OrElse pGeom.IsEmpty Then Exit Sub
        Dim oParFClass As IFeatureClass = g_oGlobalsArcGis.oParFClass
        Dim pCorte As IGeometry = CType(pGeom, ITopologicalOperator).Buffer(0.001)
        Dim lPars As New List(Of IFeature)
        Dim oCur As IFeatureCursor = SearchFeature(oParFClass, pGeom)
        Dim oFeat As IFeature = oCur.NextFeature
        Do Until oFeat Is Nothing
            lPars.Add(oFeat)
            oFeat = oCur.NextFeature
        Loop
        For Each oPar As IFeature In lPars
            Dim pTrozos As IGeometryCollection = CType(CType(oPar.ShapeCopy, ITopologicalOperator).Difference(pCorte), IGeometryCollection)
            If pTrozos.GeometryCount < 2 Then Continue For
            For i As Integer = 0 To pTrozos.GeometryCount - 1
                Dim pTrozo As IGeometryCollection = New Polygon
                pTrozo.AddGeometry(pTrozos.Geometry(i))
                Dim oDest As IFeature = If(i = 0, oPar, oParFClass.CreateFeature())
                If i > 0 Then
                    For j As Integer = 0 To oPar.Fields.FieldCount - 1
                        Dim oField As IField = oPar.Fields.Field(j)
                        If oField.Type <> esriFieldType.esriFieldTypeOID AndAlso oField.Type <> esriFieldType.esriFieldTypeGeometry Then oDest.Value(j) = oPar.Value(j)
                    Next
                End If
                oDest.Shape = CType(pTrozo, IGeometry)
                oDest.Store()
            Next
        Next
    End Sub

    ''' <summary>
    ''' After plots were deleted: each grouping of lsAgrupaciones that no plot of lParcelas holds any
    ''' more is taken off the hydrants and nodes that named it.
    ''' </summary>
    Public Sub ActualizaAgrupacioesn2(ByVal lsAgrupaciones As List(Of String), ByVal lParcelas As List(Of cParcelas))
        For Each sAgrupacio As String In lsAgrupaciones
            If sAgrupacio = "" OrElse lParcelas.Exists(Function(p) p.AGRUPACIO = sAgrupacio) Then Continue For
            For Each sTabla As String In {"Hidrantes", "Nodos"}
                Dim oFC As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, sTabla, False)
                If oFC Is Nothing Then Continue For
                Dim oFilter As IQueryFilter = New QueryFilter
                oFilter.WhereClause = "AGRUPACIO = '" & Replace(sAgrupacio, "'", "''") & "'"
                Dim oCur As IFeatureCursor = oFC.Update(oFilter, False)
                Dim oFeat As IFeature = oCur.NextFeature
                Do Until oFeat Is Nothing
                    oFeat.Value(oFeat.Fields.FindField("AGRUPACIO")) = DBNull.Value
                    oCur.UpdateFeature(oFeat)
                    oFeat = oCur.NextFeature
                Loop
            Next
        Next
    End Sub

End Module
