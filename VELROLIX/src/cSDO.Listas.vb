' Builds the lists of SDO export records for one network from two sources: the EJES_ZM feature
' class read from a geodatabase, and the in-memory project collections on oProjecte (hydrants,
' linear tomas, parcels, ramals, nodes, arcs). Each function walks its source and copies the
' identification fields. It resolves ramal names and clave_obra through lookups shared with the
' rest of cSDO, then fills equipment fields from fixed values or from SDODefaultsManager according
' to diameter and flag rules. Option Compare Text makes every string "=" test here
' case-insensitive, so "si" passes as "SI". Where an exception is caught, it is shown in a message
' box and the function returns Nothing rather than a partial list.
Option Compare Text

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.Net.Http
Imports ESRI.ArcGIS.DataSourcesGDB
Imports Newtonsoft.Json


Partial Public Class cSDO

    ''' <summary>
    ''' Reads the EJES_ZM axes of the current network from the geodatabase at sGeoPath and returns
    ''' one record per feature that has a matching lSDO_publica entry. Null key fields do not stop
    ''' the loop: they set hasError and add a line to sErrorMsg, and the feature is still processed
    ''' with that field left unset.
    ''' </summary>
    Public Function GetEjesZM(ByVal sGeoPath As String) As List(Of cSDO_Ejes_ZM)

        Dim oSDOEjesZM As cSDO_Ejes_ZM

        Dim lEjesZM As New List(Of cSDO_Ejes_ZM)


        Dim oFilter As IQueryFilter = New QueryFilterClass
        ' Single quotes in Red are doubled so the value stays one SQL literal, e.g. O'Rio becomes
        ' 'O''Rio'. Only axes whose Clave_Obra is exactly four characters are read, which is the
        ' same length test the hydrant and toma lists apply.
        oFilter.WhereClause = "RED=" & "'" & Replace(Red, "'", "''") & "'" & " and Len(Clave_Obra) =4"

        Dim oFClass As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(sGeoPath, "EJES_ZM", True)
        ' Recycling is False, so each NextFeature returns its own feature object and the Shape
        ' stored on each record is not overwritten by the next row.
        Dim oFCurs As IFeatureCursor = oFClass.Search(oFilter, False)
        Dim oFeat As IFeature = oFCurs.NextFeature
        Try
            Do While Not oFeat Is Nothing
                oSDOEjesZM = New cSDO_Ejes_ZM

                oSDOEjesZM.Shape = oFeat.Shape
                oSDOEjesZM.OID = oFeat.OID

                ' obtenir l'ID del ramal a partir de la xarxa de distribuci? 
                If IsDBNull(oFeat.Value(oFeat.Fields.FindField("IDRamal"))) Then
                    ' The error text is appended, so several null fields across many features all
                    ' end up in sErrorMsg, one line each.
                    hasError = True
                    sErrorMsg = sErrorMsg & "Ejes_ZM, campo IDRamal con valores nulos" & vbCrLf
                Else
                    oSDOEjesZM.IDRamal = CInt(oFeat.Value(oFeat.Fields.FindField("IDRamal")))
                End If

                ' buscar el nombre de raml a la taula Ramals explotacio
                Dim oRamal As cTab_Ramals

                ' A Predicate passed to Find receives only the list item, so the ramal ID to match
                ' is placed in the shared field m_iIDRamalBuscado right before the search.
                m_iIDRamalBuscado = oSDOEjesZM.IDRamal
                oRamal = oProjecte.lTab_Ramals.Find(AddressOf BuscarxIDRamalText)

                If Not oRamal Is Nothing Then
                    oSDOEjesZM.Ramal = oRamal.NomRamal
                    oSDOEjesZM.pkIniRamal = oRamal.pkini
                    ' obtener el codigo del ramal Explotacion
                    oSDOEjesZM.Ramal_explotacio = CStr(oRamal.NomRamal_Explota)
                Else
                    ' With no matching ramal the record keeps "?" markers and a start pk of 0
                    ' instead of failing, so it can still be exported and spotted.
                    oSDOEjesZM.Ramal = "?"
                    oSDOEjesZM.Ramal_explotacio = "?"
                    oSDOEjesZM.pkIniRamal = 0
                End If
                If IsDBNull(oFeat.Value(oFeat.Fields.FindField("clave_obra"))) Then
                    hasError = True
                    sErrorMsg = sErrorMsg & "Ejes_ZM, campo Clave_obra con valores nulos" & vbCrLf
                Else
                    oSDOEjesZM.Clave_obra = CStr(oFeat.Value(oFeat.Fields.FindField("clave_obra")))
                End If

                If IsDBNull(oFeat.Value(oFeat.Fields.FindField("Red"))) Then
                    hasError = True
                    sErrorMsg = sErrorMsg & "Ejes_ZM, campo Red con valores nulos" & vbCrLf
                Else
                    oSDOEjesZM.red = CStr(oFeat.Value(oFeat.Fields.FindField("Red")))
                End If

                ' Unlike the key fields above, shape_length has no null check, and a null value
                ' makes CDbl throw and end the whole read in the Catch block.
                oSDOEjesZM.Shape_Length = CDbl(oFeat.Value(oFeat.Fields.FindField("shape_length")))
                oSDOEjesZM.publicar = "NO"

                ' obtenir el contratista
                ' ara la informaci? la traiem del camp script_tables.SDO_Ejes_ZM.Publicar
                Dim oSDO_Publica As cSDO_Publica
                ' publicar defaults to "NO" and becomes "SI" only when the matching lSDO_publica
                ' entry has its flag set.
                oSDO_Publica = lSDO_publica.Find(AddressOf BuscarxRamalint)
                If Not oSDO_Publica Is Nothing Then
                    Dim bPublicar As Boolean
                    bPublicar = oSDO_Publica.publicar
                    If bPublicar = True Then
                        oSDOEjesZM.publicar = "SI"

                    End If
                    ' contratista is assigned without conversion, while projecte and obra go
                    ' through CStr.
                    oSDOEjesZM.contratista = oFeat.Value(oFeat.Fields.FindField("contratista"))

                    oSDOEjesZM.projecte = CStr(oFeat.Value(oFeat.Fields.FindField("projecte")))
                    oSDOEjesZM.obra = CStr(oFeat.Value(oFeat.Fields.FindField("obra")))

                    lEjesZM.Add(oSDOEjesZM)
                Else
                    ' Axes with no publication entry are reported one message box at a time and
                    ' left out of the returned list.
                    MsgBox("ERROR! idRamal = " & oSDOEjesZM.IDRamal & " And w.clave_obra = " & oSDOEjesZM.Clave_obra)

                End If
                oFeat = oFCurs.NextFeature
            Loop
            ' The cursor is released explicitly on both the normal and the error path so the COM
            ' cursor does not stay open on the geodatabase.
            If Not oFCurs Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oFCurs) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFCurs)
        Catch ex As Exception
            If Not oFCurs Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oFCurs) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFCurs)
            ' On any exception the partly built list is discarded and the caller receives Nothing.
            oSDOEjesZM = Nothing
            lEjesZM = Nothing
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
        Return lEjesZM

    End Function
    ''' <summary>
    ''' Builds one SDO hydrant record per project hydrant in the selected groupings. An empty
    ''' lSelectedTAGs_Obra means every grouping is included. This function has no Try block, so its
    ''' exceptions reach the caller.
    ''' </summary>
    Public Function createList_SDO_Hidrantes() As List(Of cSdo_Hidrantes)
        Dim sTableName As String = "Hidrantes_SDO"

        Dim lHidrantes As List(Of cHidrantes) = oProjecte.lHidrantes

        Dim lTomasLinear As List(Of cTomas_Lin) = oProjecte.lTomas_lin

        Dim oSDOHidrante As cSdo_Hidrantes
        Dim lSDO_Hidrantes As New List(Of cSdo_Hidrantes)

        For Each oHidrante As cHidrantes In lHidrantes

            ' The first clause filters by the selection, and the second lets everything through
            ' when nothing is selected.
            If (lSelectedTAGs_Obra.Count > 0 AndAlso lSelectedTAGs_Obra.Contains(oHidrante.Agrupacio)) Or (lSelectedTAGs_Obra.Count = 0) Then

                oSDOHidrante = New cSdo_Hidrantes
                oSDOHidrante.oHidrante = oHidrante

                oSDOHidrante.shape = oHidrante.shape
                oSDOHidrante.sguidhidrante = oSDOHidrante.oHidrante.sguid
                oSDOHidrante.tag_obra = oHidrante.Agrupacio
                oSDOHidrante.tag_explotacio = oHidrante.TAG
                oSDOHidrante.num_salidas = oHidrante.NTomas
                ' getClave_Obra is resolved from the hydrant's ramal. Any result that is not four
                ' characters long skips the hydrant, matching the EJES_ZM filter.
                oSDOHidrante.clave_obra = getClave_Obra(oHidrante.idRamal)
                If Len(oSDOHidrante.clave_obra) <> 4 Then
                    'no fa fa = si no es una obra que no comenci amb la clau corresponent
                    Continue For
                End If
                oSDOHidrante.IDRamal = oHidrante.idRamal
                oSDOHidrante.red = oHidrante.Red

                oSDOHidrante.Ramal = oHidrante.Ramal
                ' GetNomRamal returns an indexable pair. Element 1 is used as the operating ramal
                ' name here, and the toma list also uses element 0 as the ramal name.
                oSDOHidrante.Ramal_explotacio = GetNomRamal(oHidrante.idRamal)(1)

                Dim lTomasHidrante As New List(Of cTomas_Lin)

                ' Counts the linear tomas attached to this hydrant by comparing each toma's
                ' codiHidrantFK with the hydrant TAG. The count gates the valve fields further
                ' down.
                lTomasHidrante = lTomasLinear.FindAll(
                         Function(w As cTomas_Lin) w.codiHidrantFK = oSDOHidrante.oHidrante.TAG)
                oSDOHidrante.num_tomas_col = lTomasHidrante.Count

                oSDOHidrante.tipo2 = oHidrante.Tipo2

                oSDOHidrante.Executat = oHidrante.Executat

                ' Equipment fields are filled only for executed hydrants. Other hydrants keep just
                ' the identification, observation and publication fields set after this block.
                If oSDOHidrante.Executat = "SI" Then

                    oSDOHidrante.vc_fab = SDODefaultsManager.GetValor(sTableName, "vc_fab")
                    Dim sPolgadas As String = oHidrante.DNCuello

                    ' The neck diameter is stored in inches and converted to millimetres. The same
                    ' value is reused for the fitting diameter fcp_dn below.
                    oSDOHidrante.vc_dn = PolegadasToValue(sPolgadas, TipoConversion.ToMM)

                    ' Pressure rating comes from the defaults table, with "16" supplied to
                    ' GetValor for this key and the result converted to Integer.
                    oSDOHidrante.vc_pn = CInt(SDODefaultsManager.GetValor(sTableName, "vc_pn", CStr(16)))

                    oSDOHidrante.vc_indica = SDODefaultsManager.GetValor(sTableName, "vc_indica", "NO")
                    If oSDOHidrante.Executat = "SI" Or bInformarTodosHidrantes Then

                        ' Fitting, valve and accessory fields are filled only when the hydrant has
                        ' at least one linear toma, unless bInformarTodosHidrantes is set.
                        If oSDOHidrante.num_tomas_col > 0 Or bInformarTodosHidrantes Then

                            oSDOHidrante.fcp_fab = SDODefaultsManager.GetValor(sTableName, "fcp_fab")
                            ' Type I-6 or I-8 hydrants get fitting type FCY, and every other type,
                            ' including an empty one, gets FCX.
                            If oSDOHidrante.tipo2 = "I-6" Or oSDOHidrante.tipo2 = "I-8" Then
                                oSDOHidrante.fcp_tipus = "FCY"
                            Else
                                oSDOHidrante.fcp_tipus = "FCX"
                            End If
                            oSDOHidrante.fcp_dn = PolegadasToValue(sPolgadas, TipoConversion.ToMM)
                            oSDOHidrante.fcp_pn = 16

                            oSDOHidrante.fcp_vb = "SI"
                            oSDOHidrante.fcp_vb_dn = 25
                            oSDOHidrante.fcp_vb_pn = 0

                            oSDOHidrante.vv = "SI"
                            oSDOHidrante.vv_fab = SDODefaultsManager.GetValor(sTableName, "vv_fab")
                            oSDOHidrante.vv_dn = 25
                            oSDOHidrante.vv_pn = 16
                            oSDOHidrante.vv_vb_dn = 25
                            oSDOHidrante.vv_vb_pn = 0

                            oSDOHidrante.vrp = oHidrante.reduct_P
                            If oSDOHidrante.vrp = "SI" Then
                                ' The VRP maker is taken from the defaults only for necks above
                                ' 100 mm. For example, vc_dn 150 gets a maker, while vc_dn 80
                                ' leaves vrp_fab unset but still copies the diameter.
                                If oSDOHidrante.vc_dn > 100 = True Then

                                    oSDOHidrante.vrp_fab = SDODefaultsManager.GetValor(sTableName, "vrp_fab")
                                End If
                                oSDOHidrante.vrp_dn = oSDOHidrante.vc_dn
                                oSDOHidrante.vrp_pn = 25

                            End If

                            oSDOHidrante.tp = oHidrante.Transd_P
                            If oSDOHidrante.tp = "SI" Then

                                oSDOHidrante.tp_fab = SDODefaultsManager.GetValor(sTableName, "tp_fab")

                                oSDOHidrante.tp_model = "Intruducir Modelo"

                                oSDOHidrante.tp_rang = 0
                                oSDOHidrante.tp_vb = "SI"
                                oSDOHidrante.tp_vb_dn = 15
                                oSDOHidrante.tp_vb_pn = 0

                            End If

                            oSDOHidrante.vall = oHidrante.Alivio_P

                            If oSDOHidrante.vall = "SI" Then


                                oSDOHidrante.vall_fab = SDODefaultsManager.GetValor(sTableName, "vall_fab")

                                ' Both the relief valve and its shut-off valve take their diameter
                                ' from Alivio_P_DN converted to millimetres.
                                oSDOHidrante.vall_dn = PolegadasToValue(oHidrante.Alivio_P_DN, TipoConversion.ToMM)


                                oSDOHidrante.vall_pn = 25
                                oSDOHidrante.vall_vt_tipus = "VB"
                                oSDOHidrante.vall_vt_fab = SDODefaultsManager.GetValor(sTableName, "vall_vt_fab")
                                oSDOHidrante.vall_vt_dn = PolegadasToValue(oHidrante.Alivio_P_DN, TipoConversion.ToMM)
                                oSDOHidrante.vall_vt_pn = 0

                            End If

                        End If

                    End If


                End If

                oSDOHidrante.obs = oHidrante.obs

                ' Publication is decided by SetPublica from the ramal and the hydrant pk. This
                ' happens for every included hydrant, executed or not.
                oSDOHidrante.publicar = SetPublica(oSDOHidrante.IDRamal, oSDOHidrante.oHidrante.pK, TipoSDOElement.Hidrantes) ''Utilizar info de Scripts_tables.SDO_Hidrantes

                oSDOHidrante.contratista = CStr(oHidrante.contratista)
                oSDOHidrante.projecte = oHidrante.Projecte
                oSDOHidrante.obra = oHidrante.Obra

                lSDO_Hidrantes.Add(oSDOHidrante)

            End If

        Next

        Return lSDO_Hidrantes

    End Function
    ' Create la llista dels objectes SDO_parcela a partir dels objectes cParcelas
    Public Function createList_SDO_Parcelas() As List(Of cSDO_Parcelas)
        Dim lParcelas As List(Of cParcelas) = oProjecte.lParceles

        Dim lParcelas_w_SDO_Contratista As List(Of cParcelas) = lParcelas.FindAll(Function(w As cParcelas) Len(w.SDO_Contratistas) > 0)

        Dim lStemp As New List(Of cSDO_Parcelas)
        ' Collects the clave_obra of every ramal in the project to build one sort key shared by
        ' all parcels.
        Dim lRamalsClaveObra As New List(Of String)

        Dim sClaveAux As String
        For Each oRamal As cTab_Ramals In oProjecte.lTab_Ramals
            lRamalsClaveObra.Add(oRamal.clave_obra)
        Next
        ' treure els duplicats ;
        lRamalsClaveObra = lRamalsClaveObra.Distinct.ToList
        ' montem la clau auxiliar  per ordenar la taula
        For Each s As String In lRamalsClaveObra
            ' Each distinct code is appended with a leading underscore. For example, codes A, B, A
            ' reduce to A, B and give "_A_B". With no ramals the key stays Nothing.
            sClaveAux = sClaveAux & "_" & s
        Next

        Try
            For Each oParcela As cParcelas In lParcelas_w_SDO_Contratista
                'ja estan totes dins de la llista amb contractista informat
                Dim oSDo_Parcelas As New cSDO_Parcelas
                oSDo_Parcelas.Shape = oParcela.Shape

                oSDo_Parcelas.Agrupacion = oParcela.AGRUPACIO
                oSDo_Parcelas.Explotacion = oParcela.EXPLOTACIO
                oSDo_Parcelas.red = oParcela.RED
                ' These markers stay on the record when the parcel's node or its ramal cannot be
                ' found: IDRamal -1, empty Ramal and Clave_obra "?".
                oSDo_Parcelas.IDRamal = -1
                oSDo_Parcelas.Ramal = ""
                oSDo_Parcelas.Clave_obra = "?"

                Dim sRamal As String

                ' The parcel is tied to the network through the node found by its ID_ARQUETA.
                ' Ramal, clave_obra and pk all come from that node.
                Dim oNodo = oProjecte.GetNodo(oParcela.ID_ARQUETA)

                If Not oNodo Is Nothing Then

                    Dim oRamal As cTab_Ramals = oProjecte.lTab_Ramals.Find(Function(w As cTab_Ramals) w.idRamal = oNodo.idRamal)

                    If Not oRamal Is Nothing Then
                        sRamal = oRamal.NomRamal

                        ' Clave_obra here is taken as returned, with no four-character check as in
                        ' the hydrant and toma lists.
                        oSDo_Parcelas.Clave_obra = getClave_Obra(oNodo.idRamal)
                        oSDo_Parcelas.IDRamal = oNodo.idRamal
                        oSDo_Parcelas.Ramal = sRamal

                        oSDo_Parcelas.pk = oNodo.pK
                    End If


                End If
                oSDo_Parcelas.area_neta = oParcela.AREA_NETA
                oSDo_Parcelas.SIT_ID = oParcela.SIT_ID

                oSDo_Parcelas.SIT_Link = oParcela.SIT_Link

                oSDo_Parcelas.SIT_Nom = oParcela.SIT_Nom


                oSDo_Parcelas.SIT_Rega = oParcela.SIT_rega
                oSDo_Parcelas.SIT_Tel = oParcela.SIT_Tel
                ' Every exported parcel is published, unlike hydrants and tomas, which go through
                ' SetPublica.
                oSDo_Parcelas.publicar = "SI"
                oSDo_Parcelas.Clave_aux = sClaveAux
                oSDo_Parcelas.contratista = oParcela.SDO_Contratistas
                ' en coso de que el camp projecte, obra siguin SI o NO els avacem automaticament
                ' si aquest camp ve informat amb un codi de projecte o obra aqest es guardar? per? no s'omplir? els autmatisme.
                ' aquests camps seran informats per tecnicos des d'ArcGis abans d'exportar el document de Z y M
                oSDo_Parcelas.Projecte = If(oParcela.projecte = "SI" Or oParcela.projecte = "NO", oParcela.projecte, "")
                ' Projecte and Obra are kept only when they hold SI or NO, in any letter case. Any
                ' other content, such as a code, is exported as an empty string.
                oSDo_Parcelas.Obra = If(oParcela.obra = "SI" Or oParcela.obra = "NO", oParcela.obra, "")

                lStemp.Add(oSDo_Parcelas)
            Next

            Return lStemp
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            ' Any failure discards the whole list and returns Nothing after the message.
            Return Nothing
        End Try

    End Function

    ' Create la llista dels objectes SDO_Tomas_Lin a partir dels objectes cTomasLin
    ' La lista es ordena dins la funci?  per idRamal i TAG_Nexplot dins del ramal considerant que hi ha tomas linials doblles, triples,...
    Public Function createList_SDO_TomasLin(ByVal shapeOption As cSdo_Tomas_Lin.optShape) As List(Of cSdo_Tomas_Lin)
        'Tomas_Lin_SDO

        '''dibuixar columna + toma

        Dim lTomas_Linials As List(Of cTomas_Lin) = oProjecte.lTomas_lin.OrderBy(Function(w As cTomas_Lin) w.AGRUPACIO).ThenBy(Function(w As cTomas_Lin) w.TAG_NExplot).ToList

        ' The toma list above is ordered by grouping and then by TAG_NExplot, so double and triple
        ' tomas of one hydrant come out together and in tag order.
        Dim lHidrantes As List(Of cHidrantes) = oProjecte.lHidrantes

        Dim sNomTaula As Object = "Tomas_Lin_SDO"

        Try

            Dim lSDO_tomas_lin As New List(Of cSdo_Tomas_Lin)

            ' Maps each hydrant by its Agrupacio so each toma can find its hydrant through the
            ' toma's AGRUPACIO.
            Dim dHidranteAgrupacio As New Dictionary(Of String, cHidrantes)
            For Each oHidrante As cHidrantes In lHidrantes
                ' Side effect: NTomas_Col is written back onto the shared project hydrants,
                ' counted over all tomas regardless of the selection.
                oHidrante.NTomas_Col = lTomas_Linials.FindAll(Function(w As cTomas_Lin) w.codiHidrantFK = oHidrante.TAG).Count
                ' Dictionary.Add throws on a repeated Agrupacio, which sends the function to the
                ' Catch block and returns Nothing. Keys are matched with the dictionary's default
                ' case-sensitive comparer, not Option Compare Text.
                dHidranteAgrupacio.Add(oHidrante.Agrupacio, oHidrante)
            Next


            For Each oToma_Lin As cTomas_Lin In lTomas_Linials
                If (lSelectedTAGs_Obra.Count > 0 AndAlso lSelectedTAGs_Obra.Contains(oToma_Lin.AGRUPACIO)) Or (lSelectedTAGs_Obra.Count = 0) Then
                    ' A toma whose AGRUPACIO has no hydrant raises KeyNotFoundException here and
                    ' ends the whole list with Nothing.
                    Dim oHidrante As cHidrantes = dHidranteAgrupacio(oToma_Lin.AGRUPACIO)

                    Dim oSDO_ToamsLin As New cSdo_Tomas_Lin

                    ' shapeOption picks the geometry: the toma's own shape, the shape of its arc
                    ' found by sGUID_Arco, or a new line built between two points. Any other
                    ' option leaves shape unset.
                    If shapeOption = cSdo_Tomas_Lin.optShape.Tomas_Lin_Shape Then
                        oSDO_ToamsLin.shape = oToma_Lin.Shape
                    ElseIf shapeOption = cSdo_Tomas_Lin.optShape.ArcoT_Shape Then
                        Dim oArco As cArcos
                        ' If no arc has that GUID, oArco is Nothing and reading its shape throws,
                        ' ending the list in the Catch block.
                        oArco = oProjecte.lArcos.Find(Function(w As cArcos) w.sGUID = oToma_Lin.sGUID_Arco)
                        oSDO_ToamsLin.shape = oArco.shape

                    ElseIf shapeOption = cSdo_Tomas_Lin.optShape.Tomas_lin_Centroid_Shape Then
                        ' Builds a two-point polyline from the hydrant's X, Y to the X, Y of the
                        ' toma's node found by sGUID_Nodo. A missing node throws the same way as a
                        ' missing arc.
                        Dim oHidranteCentroid As IPoint = New ESRI.ArcGIS.Geometry.PointClass
                        Dim oNodoFinal As IPoint = New ESRI.ArcGIS.Geometry.PointClass
                        oHidranteCentroid.PutCoords(oHidrante.X, oHidrante.Y)
                        Dim oNodo As cNodos
                        oNodo = oProjecte.lNodes.Find(Function(w As cNodos) w.sGUID = oToma_Lin.sGUID_Nodo)
                        oNodoFinal.PutCoords(oNodo.X, oNodo.Y)
                        Dim oPolyline As IPolyline = New ESRI.ArcGIS.Geometry.PolylineClass
                        oPolyline.FromPoint = oHidranteCentroid
                        oPolyline.ToPoint = oNodoFinal
                        oSDO_ToamsLin.shape = oPolyline
                    End If


                    ' The clave_obra comes from the hydrant's ramal, not the toma's. The
                    ' four-character test below drops the toma after its shape has already been
                    ' built.
                    oSDO_ToamsLin.clave_obra = getClave_Obra(oHidrante.idRamal)

                    If Len(oSDO_ToamsLin.clave_obra) <> 4 Then
                        'no fa fa = si no es una obra que no comenci amb la clau corresponent
                        Continue For
                    End If

                    ' Aquesta informaci? no la farem servir al final
                    ' l'omplim amb defautl perqu? l'exportaci? no troba aquest camp informat.
                    oSDO_ToamsLin.Rega = oToma_Lin.ColocaToma
                    oSDO_ToamsLin.explotacio = oToma_Lin.EXPLOTACIO
                    oSDO_ToamsLin.sguidhidrante = oHidrante.sguid
                    oSDO_ToamsLin.contratista = CStr(oHidrante.contratista)
                    oSDO_ToamsLin.Projecte = oHidrante.Projecte
                    oSDO_ToamsLin.Obra = oHidrante.Obra
                    oSDO_ToamsLin.terciaria = oToma_Lin.terciaria
                    oSDO_ToamsLin.per_vv = oToma_Lin.Perico_VV

                    oSDO_ToamsLin.pk = oHidrante.pK
                    oSDO_ToamsLin.sor_tipus = "R"
                    ' sor_num keeps the raw TAG_NExplot, while sor_tag pads both parts. For
                    ' example, hydrant TAG 1234 and TAG_NExplot 3 give 0001234VH03. A TAG longer
                    ' than seven characters keeps only its last seven.
                    oSDO_ToamsLin.sor_num = oToma_Lin.TAG_NExplot
                    ' El coso del TAG de la columna: --> es el NTome del hidrante +  el num de TAG ememin?scul de la columna
                    oSDO_ToamsLin.sor_tag = Right("0000000" & oHidrante.TAG, 7) & "VH" & Right("00" & oToma_Lin.TAG_NExplot, 2)
                    oSDO_ToamsLin.sor_instalada = oToma_Lin.Instalada
                    ' sor_dn is the toma diameter in millimetres as an Integer, and it drives
                    ' every diameter rule below.
                    oSDO_ToamsLin.sor_dn = CInt(oToma_Lin.DTomaMM)

                    oSDO_ToamsLin.IDRamal = oHidrante.idRamal
                    oSDO_ToamsLin.red = oHidrante.Red
                    ' Element 0 of GetNomRamal is the ramal name and element 1 the operating name.
                    oSDO_ToamsLin.Ramal = GetNomRamal(oSDO_ToamsLin.IDRamal)(0)
                    oSDO_ToamsLin.Ramal_explotacio = GetNomRamal(oSDO_ToamsLin.IDRamal)(1)
                    oSDO_ToamsLin.pk = oHidrante.pK

                    ' Valve and accessory fields are filled only for installed tomas. Uninstalled
                    ' ones are exported with identification and publication data only.
                    If oSDO_ToamsLin.sor_instalada = "SI" Then

                        ' inseri el VC extraordinari ( o ?nic ) a la taula pare
                        ' 1. Excepci?n para que se informe el VC con Q y P en cualqueir caso, 
                        ' sean los hidrantes que est?n o no en el Shape de Hidrantes ejecutados en la obra (solicitar  los datos de los hidrantes de toda la obra)

                        If oHidrante.NTomas > 4 Then
                            ' vc1 is SI when the hydrant has more than four outlets or the toma is
                            ' 32 mm or less. For example, 6 outlets with 50 mm gives SI, and 3
                            ' outlets with 50 mm gives NO.
                            oSDO_ToamsLin.vc1 = "SI"
                        ElseIf oSDO_ToamsLin.sor_dn <= 32 Then
                            oSDO_ToamsLin.vc1 = "SI"
                        Else
                            oSDO_ToamsLin.vc1 = "NO"
                        End If

                        If oSDO_ToamsLin.vc1 = "SI" Then
                            oSDO_ToamsLin.vc1_tipus = "VC"
                            oSDO_ToamsLin.vc1_fab = SDODefaultsManager.GetValor(sNomTaula, "vc1_fab")
                            oSDO_ToamsLin.vc1_dn = oSDO_ToamsLin.sor_dn
                            oSDO_ToamsLin.vc1_pn = CInt("16")
                            oSDO_ToamsLin.vc1_indica = "NO"
                        Else
                            ' When vc1 is NO its detail fields are cleared explicitly.
                            oSDO_ToamsLin.vc1_tipus = vbNullString
                            oSDO_ToamsLin.vc1_fab = vbNullString
                            oSDO_ToamsLin.vc1_dn = Nothing
                            oSDO_ToamsLin.vc1_pn = Nothing
                            oSDO_ToamsLin.vc1_indica = vbNullString
                        End If



                        ' inserir el VRP a la taula pare
                        If oSDO_ToamsLin.sor_dn <= 32 Then
                            ' Small tomas (32 mm or less) get a VRP with a fixed maker code and
                            ' the toma diameter. Larger tomas leave the VRP fields unset.
                            oSDO_ToamsLin.vrp_fab = "0002"
                            oSDO_ToamsLin.vrp_dn = oSDO_ToamsLin.sor_dn
                            oSDO_ToamsLin.vrp_pn = 25
                        End If

                        ' inserim el VHV
                        If oSDO_ToamsLin.sor_dn <= 32 Then
                            ' For small tomas the hydrant valve uses a fixed maker code and leaves
                            ' the needle and gate flags empty.
                            oSDO_ToamsLin.vhv_fab = "0002"
                            oSDO_ToamsLin.vhv_dn = oSDO_ToamsLin.sor_dn
                            oSDO_ToamsLin.vhv_pn = 16
                            oSDO_ToamsLin.vhv_nserie = "Informar"
                            oSDO_ToamsLin.vhv_vagulla = Nothing
                            oSDO_ToamsLin.vhv_vport = Nothing
                        Else
                            ' Larger tomas take the valve maker from the defaults table and copy
                            ' the needle and gate flags from the toma.
                            oSDO_ToamsLin.vhv_fab = SDODefaultsManager.GetValor(sNomTaula, "vhv_fab")
                            oSDO_ToamsLin.vhv_dn = oSDO_ToamsLin.sor_dn
                            oSDO_ToamsLin.vhv_pn = 16
                            oSDO_ToamsLin.vhv_nserie = "Informar"
                            ' The comparison gives a Boolean that passes through the text TRUE or
                            ' FALSE and back to Boolean, so the result is SI exactly when VAgulla
                            ' equals SI in any case. The next line applies the same rule to VPort.
                            oSDO_ToamsLin.vhv_vagulla = If(UCase(CStr(oToma_Lin.VAgulla = "SI")), CStr("SI"), CStr("NO"))
                            oSDO_ToamsLin.vhv_vport = If(UCase(CStr(oToma_Lin.VPort = "SI")), CStr("SI"), CStr("NO"))
                        End If

                        If oSDO_ToamsLin.sor_dn <= 32 Then

                            ' inserir el VL a la taula pare
                            oSDO_ToamsLin.vl_fab = SDODefaultsManager.GetValor(sNomTaula, "vl_fab")

                            ' Only 25 and 32 mm have a VL size: 25 stays 25, and 32 steps up to
                            ' 40. Other sizes up to 32, such as 20, get the maker but no diameter
                            ' or pressure.
                            If oSDO_ToamsLin.sor_dn = 25 Then
                                oSDO_ToamsLin.vl_dn = 25
                                oSDO_ToamsLin.vl_pn = 16
                            ElseIf oSDO_ToamsLin.sor_dn = 32 Then
                                oSDO_ToamsLin.vl_dn = 40
                                oSDO_ToamsLin.vl_pn = 16
                            End If
                        Else
                            oSDO_ToamsLin.vl_fab = vbNullString
                            oSDO_ToamsLin.vl_dn = Nothing
                            oSDO_ToamsLin.vl_pn = Nothing
                        End If

                        ' inserir el VC subByPaso a la taula pare
                        ''2. Si son tomas linales en las que se ha puesto una derivacion terciaria, 
                        ' quiere decir que por el lado derecho del paso subterr?neo hay VC ( que se supone que se conservan) y debemos informar el VC en el
                        ' lado izquierdo del paso subterr?neo, en la misma celda que la informaci?n de la toma de riego:
                        If oToma_Lin.terciaria = "SI" Then
                            ' A toma with a tertiary branch gets vc2 NO. Otherwise vc2 follows the
                            ' same more-than-four-outlets-or-up-to-32-mm rule as vc1.
                            oSDO_ToamsLin.vc2 = "NO"
                        Else
                            If oHidrante.NTomas > 4 Then
                                oSDO_ToamsLin.vc2 = "SI"
                            ElseIf oSDO_ToamsLin.sor_dn <= 32 Then
                                oSDO_ToamsLin.vc2 = "SI"
                            Else
                                oSDO_ToamsLin.vc2 = "NO"
                            End If
                        End If

                        If oSDO_ToamsLin.vc2 = "SI" Then
                            oSDO_ToamsLin.vc2_tipus = "VC"
                            oSDO_ToamsLin.vc2_fab = SDODefaultsManager.GetValor(sNomTaula, "vc2_fab")
                            ' As with the VL, a 32 mm toma gets a 40 mm valve, and every other
                            ' size keeps its own diameter.
                            If (oSDO_ToamsLin.sor_dn = 32) Then
                                oSDO_ToamsLin.vc2_dn = 40
                            Else
                                oSDO_ToamsLin.vc2_dn = oSDO_ToamsLin.sor_dn
                            End If

                            oSDO_ToamsLin.vc2_pn = 16
                            oSDO_ToamsLin.vc2_indica = "NO"
                        End If

                        'inserir el Carrete (CAR) de hormig? a la taula pare
                        If oSDO_ToamsLin.sor_dn >= 80 Then
                            ' Tomas of 80 mm or more also get a concrete spool of the same
                            ' diameter.
                            oSDO_ToamsLin.car = "SI"
                            oSDO_ToamsLin.car_fab = SDODefaultsManager.GetValor(sNomTaula, "car_fab")
                            oSDO_ToamsLin.car_dn = oSDO_ToamsLin.sor_dn
                        End If

                        ' inserim al PER_VTALL_VH, el VC que ja tenim a FV terciaria
                        oSDO_ToamsLin.per = oSDO_ToamsLin.terciaria
                        If oSDO_ToamsLin.per = "SI" Then
                            oSDO_ToamsLin.per_vtall_tipus = "VC"
                            ' The cut-off valve on the tertiary branch is never below 40 mm. For
                            ' example, a 25 mm toma gets 40, and a 50 mm toma keeps 50.
                            If oSDO_ToamsLin.sor_dn < 40 Then
                                oSDO_ToamsLin.per_vtall_dn = 40 ' segons email 20170206
                            Else
                                oSDO_ToamsLin.per_vtall_dn = oSDO_ToamsLin.sor_dn
                            End If

                            oSDO_ToamsLin.per_vtall_pn = 16
                            oSDO_ToamsLin.per_vtall_fab = SDODefaultsManager.GetValor(sNomTaula, "per_vtall_fab")
                        End If

                        'Pera le OP gravando VV 25-16 (Si para PER (VV)=SI): PER_VV_TALL_TIPUS, PER_VV_DN, PER_VV_PN
                        If oSDO_ToamsLin.per_vv = "SI" Then
                            ' The drain valve on the manhole, when present, always uses fixed
                            ' sizes, with only the maker taken from the defaults.
                            oSDO_ToamsLin.per_vv_dn = 25
                            oSDO_ToamsLin.per_vv_pn = 16
                            oSDO_ToamsLin.per_vv_fab = SDODefaultsManager.GetValor(sNomTaula, "per_vv_fab")
                            oSDO_ToamsLin.per_vv_vtall_tipus = "VB"
                            oSDO_ToamsLin.per_vv_vb_dn = 25
                            oSDO_ToamsLin.per_vv_vb_pn = 25
                        End If

                    End If


                    ' Toma publication uses the hydrant element type and the hydrant's pk, so
                    ' tomas of one hydrant share its publication decision.
                    oSDO_ToamsLin.publicar = SetPublica(oSDO_ToamsLin.IDRamal, oSDO_ToamsLin.pk, TipoSDOElement.Hidrantes) ''Utilizar info de Scripts_tables.SDO_Hidrantes

                    lSDO_tomas_lin.Add(oSDO_ToamsLin)
                End If
            Next

            Return lSDO_tomas_lin
        Catch ex As Exception
            ' Any failure in the lookups or shape building discards every toma and returns
            ' Nothing.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            Return Nothing
        End Try

    End Function


End Class
