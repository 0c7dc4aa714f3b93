' Builds and maintains per-ramal GIS data in the project geodatabase from the ArcMap side of the
' program. It draws chainage tick lines along each ramal, snaps point elements onto the nearest
' ramal arc and recomputes their chainage, registers missing ramal records, saves thrust blocks
' per ramal, exports one network to a new simulation folder, and zooms the map to a feature.
' Layers and tables come from the geodatabase at oGlobals.sGeoPath, and old rows are often cleared
' first with SQL deletes on oWorkspace. Filters pair RED with IDRamal and double any single quote
' in the network name. Option Compare Text makes string tests such as TIPUS = "D" or "RES" ignore
' case.
Option Compare Text
Imports System.IO
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Location
Imports System.Data
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geoprocessor


Partial Public Class cGlobalsArcMap

    ''' <summary>
    ''' Rebuilds the "pk" tick layer for each ramal whose IDRamal is not -1. For each one it deletes
    ''' the old ticks of that network and ramal, then inserts a tick every dTick1 units starting at
    ''' pkini. It stops once the chainage falls outside every arc of the ramal or no vertex is
    ''' found. All inserts share one insert cursor inside one transaction.
    ''' refreshArcosVerticesdegments first has GetArcosVerticesSegments rebuild the ramal's
    ''' geometry.
    ''' </summary>
    Friend Function CrearCapaPk(oProj As cProjecte, aRed As String, lTabRamals As List(Of cTab_Ramals), dTick1 As Integer, dTick2 As Integer, LT1 As Integer, LT2 As Integer, refreshArcosVerticesdegments As Boolean) As Boolean
        Me.oTransaction.StartTransaction()

        Dim oFClass As IFeatureClass = GetFClassFromGeoDataBase(Me.oGlobals.sGeoPath, "pk", True)

        Dim oLinFeatBuf As IFeatureBuffer
        Dim oFWCursor As IFeatureCursor = oFClass.Insert(True)
        For Each oTabRamal As cTab_Ramals In lTabRamals.FindAll(Function(w) w.IDRamal <> -1)
            Dim iIDRamal = oTabRamal.IDRamal
            ' Deleting before inserting lets a rerun replace the ramal's ticks instead of
            ' duplicating them.
            Me.oWorkspace.ExecuteSQL("Delete * from pk where Red='" & Replace(aRed, "'", "''") & "' And IDRamal=" & CStr(iIDRamal))

            If refreshArcosVerticesdegments Then
                ModVar.g_oGlobalsArcGis.GetArcosVerticesSegments(oProj, Nothing, "", CStr(iIDRamal), False)
            End If

            Dim iPk As Integer = oTabRamal.pkini
            Dim oArco As cArcos
            Dim lArcosIDRamal As List(Of cArcos)
            Dim oVertice As cArcosVertices
            Do
                ' The arc is the one whose range PkIniRamal..getPkFinRamal() holds iPk, inclusive
                ' at both ends, so at a shared boundary the first matching arc in list order is
                ' used.
                lArcosIDRamal = oProj.lArcos.FindAll(Function(w) w.iRamalId = iIDRamal)
                oArco = lArcosIDRamal.Find(Function(w) iPk >= w.PkIniRamal And iPk <= w.getPkFinRamal())

                ' No arc covering iPk is the normal end of a ramal, reached once the chainage
                ' passes its last arc.
                If oArco Is Nothing Then Exit Do

                'loop that calculates the coordenates of the vertice for pk 

                oVertice = oProj.GetPointFromRamalPK(oArco.lVertices, iPk)

                If oVertice Is Nothing Then Exit Do

                Dim alpha As Double = oVertice.Rumbo1Rad

                ' Adding pi/2 to the bearing gives the direction perpendicular to the ramal, so
                ' the tick crosses the pipe.
                Dim Rag As Object = alpha + (System.Math.PI / 2)
                Dim oBorder As New PointClass
                Dim sPointType As String = "MinTick"
                Dim dLongTicks As Integer = LT1
                ' Major tick test: iPk=200 with dTick2=100 gives 2-2=0, so it is MajorTick with
                ' length LT2; iPk=250 gives 2-2.5, so it stays MinTick with LT1.
                If Math.Truncate(iPk / dTick2) - iPk / dTick2 = 0 Then dLongTicks = LT2 : sPointType = "MajorTick"
                ' The two ends lie dLongTicks on either side of the vertex along the perpendicular
                ' (the second rotated by pi). A tick is therefore 2*dLongTicks long and centred on
                ' the ramal, e.g. LT1=5 gives a 10-unit minor tick.
                Dim x As Object = oVertice.X + dLongTicks * Math.Cos(Rag)
                Dim y As Object = oVertice.Y + dLongTicks * Math.Sin(Rag)
                Dim xB As Object = oVertice.X + dLongTicks * Math.Cos(Rag + Math.PI)
                Dim yB As Object = oVertice.Y + dLongTicks * Math.Sin(Rag + Math.PI)
                Dim oP As New PointClass
                oP.PutCoords(x, y)
                Dim oPB As New PointClass
                oPB.PutCoords(xB, yB)
                Dim oPline As New Polyline
                oPline.AddPoint(oP)
                oPline.AddPoint(oPB)

                oLinFeatBuf = oFClass.CreateFeatureBuffer
                oLinFeatBuf.Shape = oPline
                oLinFeatBuf.Value(oLinFeatBuf.Fields.FindField("RED")) = oTabRamal.Red
                oLinFeatBuf.Value(oLinFeatBuf.Fields.FindField("IDRamal")) = oTabRamal.IDRamal
                oLinFeatBuf.Value(oLinFeatBuf.Fields.FindField("Tipus")) = sPointType
                oLinFeatBuf.Value(oLinFeatBuf.Fields.FindField("pk")) = iPk
                Dim strlabel As String
                ' The label is in kilometre+metre form with the metres padded to three digits: 50
                ' gives "0+050", and 12345 gives k=12 and "12+345".
                If iPk < 1000 Then
                    strlabel = "0+" & Right("000" & CStr(iPk), 3)
                Else
                    Dim k As Integer = Math.Truncate(iPk / 1000.0R)
                    strlabel = k & "+" & Right("000" & CStr(iPk - k * 1000), 3)
                End If
                oLinFeatBuf.Value(oLinFeatBuf.Fields.FindField("label")) = strlabel
                oLinFeatBuf.Value(oLinFeatBuf.Fields.FindField("Ramal")) = oTabRamal.NomRamal
                oLinFeatBuf.Value(oLinFeatBuf.Fields.FindField("contratista")) = oTabRamal.contratista
                oFWCursor.InsertFeature(oLinFeatBuf)

                ' The loop condition is always true here, because a missing vertex already left
                ' the loop, so it only ends through Exit Do.
                iPk = iPk + dTick1
            Loop While oVertice IsNot Nothing

        Next

        ' One commit covers the deletes and inserts of every ramal in the list.
        Me.oTransaction.CommitTransaction()
        If System.Runtime.InteropServices.Marshal.IsComObject(oFWCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFWCursor)

    End Function

    ''' <summary>
    ''' Copies one network into a new simulation folder chosen by the user. It exports the network's
    ''' feature classes and related tables into that folder's geo.mdb, then renumbers its OIDs.
    ''' </summary>
    Public Sub ExportToGeoFromSDE(ByVal aRed As String)
        If aRed Is Nothing Then Exit Sub

        Dim sFolder As String = InputBox(g_oRegional.GetRegionalText("spmsg137", "", "", "", ""), "SIGOPRAM")
        ' An empty name, which is also what a cancelled InputBox returns, ends the export.
        If sFolder = "" Then Exit Sub
        Dim sFolderCompleto = Me.oGlobals.sSimulPath & "\" & sFolder

        ' An existing folder is refused with a warning, so an earlier export is never overwritten.
        If Directory.Exists(sFolderCompleto) Then MsgBox(g_oRegional.GetRegionalText("spmsg144", "", "", "", ""), MsgBoxStyle.Exclamation, "SIGOPRAM") : Exit Sub
        ' CopyDefSimul runs first on the new folder; AddSDEFieldsToGeo then prepares its geo.mdb,
        ' and every later step writes into that file.
        CopyDefSimul(sFolderCompleto)

        AddSDEFieldsToGeo(sFolderCompleto & "\geo.mdb")

        ' Each feature class is copied with only the rows whose RED is this network.
        ExportFCtoFC(Me.oNodFClass, sFolderCompleto & "\geo.mdb", "Nodos", "RED='" & Replace(aRed, "'", "''") & "'")
        ExportFCtoFC(Me.oArcFClass, sFolderCompleto & "\geo.mdb", "Arcos", "RED='" & Replace(aRed, "'", "''") & "'")
        ExportFCtoFC(Me.oParFClass, sFolderCompleto & "\geo.mdb", "Parcelas", "RED='" & Replace(aRed, "'", "''") & "'")
        ExportFCtoFC(Me.opZFClass, sFolderCompleto & "\geo.mdb", "Puntos_Z", "RED='" & Replace(aRed, "'", "''") & "'")
        ExportFCtoFC(Me.oHidFClass, sFolderCompleto & "\geo.mdb", "Hidrantes", "RED='" & Replace(aRed, "'", "''") & "'")
        ExportFCtoFC(Me.oTomFclass, sFolderCompleto & "\geo.mdb", "Tomas_lin", "RED='" & Replace(aRed, "'", "''") & "'")
        ' Reads the Parcelas just written into the new geo.mdb, so it must stay after the Parcelas
        ' export.
        ExportIncultivables(sFolderCompleto & "\geo.mdb\GEO\Parcelas", sFolderCompleto & "\geo.mdb", "Incultivables")

        ' Only Meta (by nomred) and TAB_GS (by RED) are filtered to this network; the other tables
        ' are copied whole.
        ExportTabtoTab(GetTableFromGeoDataBase(Me.oGlobals.sGeoPath, "Meta"), sFolderCompleto & "\geo.mdb", "Meta", "nomred='" & Replace(aRed, "'", "''") & "'", False)
        ExportTabtoTab(GetTableFromGeoDataBase(Me.oGlobals.sGeoPath, "MetaGeneral"), sFolderCompleto & "\geo.mdb", "MetaGeneral", "", True)
        ExportTabtoTab(GetTableFromGeoDataBase(Me.oGlobals.sGeoPath, "Patrones_Reg"), sFolderCompleto & "\geo.mdb", "Patrones_Reg", "", True)
        ExportTabtoTab(GetTableFromGeoDataBase(Me.oGlobals.sGeoPath, "TAB_CURVAS"), sFolderCompleto & "\geo.mdb", "TAB_CURVAS", "", False)
        ExportTabtoTab(GetTableFromGeoDataBase(Me.oGlobals.sGeoPath, "TAB_CURVAS_XY"), sFolderCompleto & "\geo.mdb", "TAB_CURVAS_XY", "", False)
        ExportTabtoTab(GetTableFromGeoDataBase(Me.oGlobals.sGeoPath, "TAB_GS"), sFolderCompleto & "\geo.mdb", "TAB_GS", "RED='" & Replace(aRed, "'", "''") & "'", False)
        ExportTabtoTab(GetTableFromGeoDataBase(Me.oGlobals.sGeoPath, "TAB_HIDRANTES"), sFolderCompleto & "\geo.mdb", "TAB_HIDRANTES", "", True)
        ExportTabtoTab(GetTableFromGeoDataBase(Me.oGlobals.sGeoPath, "TAB_TOMAS"), sFolderCompleto & "\geo.mdb", "TAB_TOMAS", "", True)
        ExportTabtoTab(GetTableFromGeoDataBase(Me.oGlobals.sGeoPath, "TAB_TUBERIAS"), sFolderCompleto & "\geo.mdb", "TAB_TUBERIAS", "", True)
        ExportTabtoTab(GetTableFromGeoDataBase(Me.oGlobals.sGeoPath, "Nodos_Red"), sFolderCompleto & "\geo.mdb", "Nodos_Red", "", True)
        ExportTabtoTab(GetTableFromGeoDataBase(Me.oGlobals.sGeoPath, "TAB_NOD_EQUIPS"), sFolderCompleto & "\geo.mdb", "TAB_NOD_EQUIPS", "", True)

        ' OIDs are recoded in the new database as the last step, once all data is in it.
        Recodifica_OIDs(sFolderCompleto & "\geo.mdb", False, 0L, 0L, 0L)
    End Sub

    ''' <summary>
    ''' With asRatio False the envelope grows by Expand on every side. A 100x50 envelope with Expand
    ''' 10 becomes 120x70, and a point feature becomes a 20x20 square around it.
    ''' </summary>
    Friend Sub ZoomToFeature(pF As ESRI.ArcGIS.Geodatabase.IFeature, Expand As Double)
        Dim oGeometry As ESRI.ArcGIS.Geometry.IGeometry = pF.Shape
        Dim oEn As ESRI.ArcGIS.Geometry.IEnvelope = oGeometry.Envelope
        oEn.Expand(Expand, Expand, False)
        g_oGlobalsArcGis.oMxDoc.ActiveView.Extent = oEn
        g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
    End Sub

    ''' <summary>
    ''' Appends one TAB_Ramals row per list item through a buffered insert cursor in one
    ''' transaction, without checking for existing rows. Any exception aborts the transaction, so
    ''' none of the batch is committed, and the error is shown. An empty list commits nothing.
    ''' </summary>
    Public Sub Insert_Tab_Ramals(lTabRamal As List(Of cTab_Ramals))
        Try
            Me.oTransaction.StartTransaction()
            Dim oTable = GetTableFromGeoDataBase(Me.oGlobals.sGeoPath, "TAB_Ramals")
            Dim oRowSet As ICursor = oTable.Insert(True)

            Dim oTableBuffer As IRowBuffer


            For Each oTabRamal As cTab_Ramals In lTabRamal
                oTableBuffer = oTable.CreateRowBuffer()
                oTableBuffer.Value(oTableBuffer.Fields.FindField("RED")) = oTabRamal.Red
                oTableBuffer.Value(oTableBuffer.Fields.FindField("IDRamal")) = oTabRamal.IDRamal
                oTableBuffer.Value(oTableBuffer.Fields.FindField("Ramal")) = oTabRamal.NomRamal
                oTableBuffer.Value(oTableBuffer.Fields.FindField("clave_obra")) = oTabRamal.clave_obra
                oTableBuffer.Value(oTableBuffer.Fields.FindField("pkini")) = oTabRamal.pkini
                oTableBuffer.Value(oTableBuffer.Fields.FindField("contratista")) = oTabRamal.contratista
                oTableBuffer.Value(oTableBuffer.Fields.FindField("Ramal_Explota")) = oTabRamal.NomRamal_Explota
                oTableBuffer.Value(oTableBuffer.Fields.FindField("Ramal_obra")) = oTabRamal.NomRamal_obra
                oTableBuffer.Value(oTableBuffer.Fields.FindField("Projecte")) = oTabRamal.Projecte
                oTableBuffer.Value(oTableBuffer.Fields.FindField("Obra")) = oTabRamal.Obra
                Call oRowSet.InsertRow(oTableBuffer)
            Next

            Me.oTransaction.CommitTransaction()

            If System.Runtime.InteropServices.Marshal.IsComObject(oRowSet) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oRowSet)
        Catch ex As Exception
            Me.oTransaction.AbortTransaction()

            MsgBox(ex.Message & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Moves each point of layer FClassName in this network and ramal onto the nearest arc of the
    ''' same ramal. It writes X, Y, Z from the DEM when the layer has a Z field, and PK. Elements
    ''' with no candidate arc are appended to strErr, which is ByRef, so a caller can gather errors
    ''' across several layers and show them once.
    ''' </summary>
    Public Sub SnapElementosToPlanta(oProjecte As cProjecte, aRed As String, FClassName As String, aTabRamal As cTab_Ramals, ByRef strErr As String, Optional bShowErrMsg As Boolean = False)
        Try
            Dim iIDRamal As Integer = aTabRamal.IDRamal
            Dim bIsRamal3ria As Boolean = aTabRamal.bIsRamal3ria
            Dim oFClass As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, FClassName, True)
            Dim pQfDes As IQueryFilter = New QueryFilterClass
            pQfDes.WhereClause = "Red='" & Replace(aRed, "'", "''") & "' and IDRamal=" & CStr(iIDRamal)
            Dim pFCursorDes As IFeatureCursor = oFClass.Update(pQfDes, False)

            Dim pFDes As IFeature = pFCursorDes.NextFeature()
            Do Until pFDes Is Nothing

                Dim ptsource As IPoint = pFDes.Shape

                Dim pscot As IProximityOperator


                Dim pqfSource As IQueryFilter = New QueryFilterClass
                ' Tertiary ramals snap only to arcs of TIPUS 'T'; other ramals snap to arcs of
                ' TIPUS 'R' or 'D'.
                If bIsRamal3ria Then
                    pqfSource.WhereClause = "Red='" & Replace(aRed, "'", "''") & "' and IDRamal=" & CStr(iIDRamal) & " And TIPUS ='T'"
                Else
                    pqfSource.WhereClause = "Red='" & Replace(aRed, "'", "''") & "' and IDRamal=" & CStr(iIDRamal) & " And (TIPUS ='R' OR TIPUS='D')"
                End If
                Dim pFCursorSource As IFeatureCursor = g_oGlobalsArcGis.oArcFClass.Search(pqfSource, False)

                Dim pFSource As IFeature = pFCursorSource.NextFeature()
                ' Starting minimum: an arc farther than this is never chosen. Because the test is
                ' <=, among arcs at the same minimum distance the last one read wins. oid and
                ' objectID (the IDArc value) always refer to that same arc.
                Dim index As Double = 9999999
                Dim oid As Integer, objectID As Integer
                Dim lOIDS As New List(Of Integer)

                Do Until pFSource Is Nothing
                    pscot = pFSource.Shape
                    Dim dist As Double = pscot.ReturnDistance(pFDes.Shape)

                    If dist <= index Then
                        oid = pFSource.Value(pFSource.Fields.FindField("OBJECTID"))
                        objectID = pFSource.Value(pFSource.Fields.FindField("IDArc"))
                        index = dist
                        lOIDS.Add(oid)
                        If dist < index Then lOIDS.Clear() : lOIDS.Add(oid)
                    End If
                    pFSource = pFCursorSource.NextFeature()
                Loop

                ' The arc cursor is opened and released once per element.
                If System.Runtime.InteropServices.Marshal.IsComObject(pFCursorSource) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFCursorSource)

                If lOIDS.Count > 0 Then
                    Dim geomFrom As IGeometry = g_oGlobalsArcGis.oArcFClass.GetFeature(oid).ShapeCopy
                    pscot = geomFrom
                    ' With no segment extension, the snapped point stays on the arc between its
                    ' ends.
                    Dim ptres As IPoint = pscot.ReturnNearestPoint(ptsource, ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension)

                    pFDes.Shape = ptres
                    'modifica atributos del punto
                    pFDes.Value(pFDes.Fields.FindField("X")) = ptres.X
                    pFDes.Value(pFDes.Fields.FindField("Y")) = ptres.Y
                    Dim iZ As Integer = pFDes.Fields.FindField("Z")
                    If iZ <> -1 Then
                        pFDes.Value(iZ) = GetPixelValue(g_oGlobalsArcGis.oMDT, ptres, g_oGlobalsArcGis.oSRVector)
                    End If
                    Dim oArc As cArcos = oProjecte.GetArco2(objectID)
                    ' The chainage comes from the project arc with this IDArc. For a TIPUS "D" arc
                    ' it is replaced by the chainage of the arc's first node.
                    Dim Pk As Double = oArc.GetPk(ptres.X, ptres.Y)
                    If oArc.TIPUS = "D" Then
                        Pk = oArc.lNodesArc(0).pK
                    End If
                    pFDes.Value(pFDes.Fields.FindField("PK")) = Pk
                    ' A PK of -1 is reported, but the element is still saved with it.
                    If Pk = -1 Then
                        MsgBox("Error clculando pk de un elemento de" & FClassName & " sobre arco " & oArc.IDArc, MsgBoxStyle.Exclamation, "SIGOPRAM")
                    End If
                    pFCursorDes.UpdateFeature(pFDes)

                Else
                    strErr = strErr & "Elemento de OID:" & CStr(pFDes.OID) & " de la capa " & FClassName & " sobre ramalID=" & CStr(iIDRamal) & vbCrLf
                End If

                pFDes = pFCursorDes.NextFeature()
            Loop

            If System.Runtime.InteropServices.Marshal.IsComObject(pFCursorDes) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFCursorDes)

            ' The message also includes errors left in strErr by earlier calls, since the text is
            ' only appended to.
            If bShowErrMsg Then
                If Len(strErr) > 0 Then oProjecte.oValidador.ShowCustomMessage("Error ubicando elmentos en planta sobre arcos:", strErr)
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' For each node of TIPUS "RES", gathers the distinct IDRamal values of the arcs on that node's
    ''' network. Any (Red, IDRamal) pair missing from TAB_Ramals gets a new record with the
    ''' placeholder name "Ramal ID = n" and the tertiary flag from the project. Existing records are
    ''' not changed.
    ''' </summary>
    Public Sub ActualizaTab_Ramales(oProjecte As cProjecte)
        Dim oTab_Ramales As New cTab_Ramals(oProjecte.sConStringGeo)
        Dim lRamales = oTab_Ramales.GetListOfRamlas("")
        Call lRamales.ForEach(Sub(w) w.Projecte = oProjecte.ProjectName)

        ' The reader is disposed once the list is loaded; later lookups use only the in-memory
        ' list.
        oTab_Ramales.Dispose()

        Dim lTabRamalToUpdate As New List(Of cTab_Ramals)

        For Each oNod In oProjecte.lNodes.FindAll(Function(w) w.TIPUS = "RES")
            Dim lIDRamals As List(Of Integer) = oProjecte.lArcos.FindAll(Function(w) w.RED = oNod.RED).Select(Function(x) x.iRamalId).Distinct().ToList
            For Each IDRamal In lIDRamals
                Dim oTabRamal As cTab_Ramals = lRamales.Find(Function(w) w.Red = oNod.RED AndAlso w.IDRamal = IDRamal)
                If oTabRamal Is Nothing Then
                    Dim oTabRamalNew As New cTab_Ramals

                    oTabRamalNew.Red = oNod.RED
                    oTabRamalNew.IDRamal = IDRamal
                    oTabRamalNew.NomRamal = "Ramal ID = " & CStr(IDRamal)
                    oTabRamalNew.bIsRamal3ria = oProjecte.isRamal3ria(oTabRamalNew.IDRamal)
                    lTabRamalToUpdate.Add(oTabRamalNew)
                End If
            Next
        Next
        Call g_oGlobalsArcGis.Insert_Tab_Ramals(lTabRamalToUpdate)
    End Sub

    ''' <summary>
    ''' Splits the list by IDRamal and saves each ramal's part. Items whose IDRamal belongs to none
    ''' of the given ramals are not saved. SaveDesagues and SaveMacizosV below follow the same
    ''' pattern.
    ''' </summary>
    Public Sub SaveVentosas(lVentosas As List(Of cVentosas), aRed As String, lTabTabRamal As List(Of cTab_Ramals), bUpdateAtributes As Boolean)
        For Each oTabRamal In lTabTabRamal
            Dim lVentosasTabRamal As List(Of cVentosas) = lVentosas.FindAll(Function(w) w.IDRamal = oTabRamal.IDRamal)

            Call SaveVentosas(lVentosasTabRamal, aRed, oTabRamal, bUpdateAtributes)
        Next
    End Sub
    Public Sub SaveDesagues(ldesagues As List(Of cDesagues), aRed As String, lTabTabRamal As List(Of cTab_Ramals), bUpdateAtributes As Boolean)
        For Each oTabRamal In lTabTabRamal
            Dim lDesaguesTabRamal As List(Of cDesagues) = ldesagues.FindAll(Function(w) w.IDRamal = oTabRamal.IDRamal)

            Call SaveDesagues(lDesaguesTabRamal, aRed, oTabRamal, bUpdateAtributes)
        Next
    End Sub

    Public Sub SaveMacizosV(lMacizosV As List(Of cMacizosV), aRed As String, lTabTabRamal As List(Of cTab_Ramals), bUpdateAtributes As Boolean)
        For Each oTabRamal In lTabTabRamal
            Dim lMacizosVTabRamal As List(Of cMacizosV) = lMacizosV.FindAll(Function(w) w.IDRamal = oTabRamal.IDRamal)

            Call SaveMacizosV(lMacizosVTabRamal, aRed, oTabRamal, bUpdateAtributes)
        Next
    End Sub
    ''' <summary>
    ''' Syncs the MacizosV layer for one network and ramal with the list. Stored features whose OID
    ''' matches no list item are deleted, and matched ones are rewritten from their item. Items
    ''' still flagged AddToPlanta afterwards are created by createMacizoV.
    ''' </summary>
    Public Sub SaveMacizosV(lMacizosV As List(Of cMacizosV), aRed As String, oTabRamal As cTab_Ramals, bUpdateAtributes As Boolean)
        Try
            Dim oFClass As IFeatureClass = GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "MacizosV", True)
            Dim pQfDes As IQueryFilter = New QueryFilterClass
            pQfDes.WhereClause = "RED='" & Replace(aRed, "'", "''") & "' and IDRamal=" & CStr(oTabRamal.IDRamal)
            Dim pFCursorDes As IFeatureCursor = oFClass.Update(pQfDes, False) 'Feature cursor para capa de destino.
            Dim pFDes As IFeature = pFCursorDes.NextFeature()

            Do Until pFDes Is Nothing

                Dim oID As Object = pFDes.OID

                ' A stored block is matched to the list by its OID.
                Dim oMacizos As cMacizosV = lMacizosV.Find(Function(w) w.OBJECTID = oID)
                If oMacizos Is Nothing Then
                    ' The delete runs as SQL on the workspace while the update cursor is still
                    ' open.
                    g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Delete * from MacizosV where ObjectID=" & oID)

                Else

                    ' Clearing the flag marks the item as already stored, so createMacizoV below
                    ' does not add a second copy.
                    oMacizos.AddToPlanta = False

                    Dim ptsource As IPoint = New PointClass
                    ptsource.X = oMacizos.X
                    ptsource.Y = oMacizos.Y
                    ' The geometry is rebuilt from the item's X and Y, so a moved block moves in
                    ' the layer too.
                    pFDes.Shape = ptsource

                    pFDes.Value(pFDes.Fields.FindField("IDRamal")) = oTabRamal.IDRamal
                    pFDes.Value(pFDes.Fields.FindField("Ramal")) = oTabRamal.NomRamal
                    pFDes.Value(pFDes.Fields.FindField("X")) = oMacizos.X
                    pFDes.Value(pFDes.Fields.FindField("Y")) = oMacizos.Y
                    pFDes.Value(pFDes.Fields.FindField("Z")) = oMacizos.Z
                    pFDes.Value(pFDes.Fields.FindField("pk")) = oMacizos.pK
                    pFDes.Value(pFDes.Fields.FindField("RED")) = aRed
                    pFDes.Value(pFDes.Fields.FindField("ID_PerfilPT")) = oMacizos.ID_PerfilPT
                    pFDes.Value(pFDes.Fields.FindField("OBS")) = oMacizos.Obs
                    pFDes.Value(pFDes.Fields.FindField("IDArc")) = oMacizos.IDArc

                    ' Calculated fields are written only when bUpdateAtributes is set; otherwise
                    ' their stored values are kept.
                    If bUpdateAtributes Then
                        pFDes.Value(pFDes.Fields.FindField("TipoMacizo")) = oMacizos.TipoMacizo
                        pFDes.Value(pFDes.Fields.FindField("Vol")) = oMacizos.Vol
                        pFDes.Value(pFDes.Fields.FindField("F")) = oMacizos.F
                        pFDes.Value(pFDes.Fields.FindField("Tub_Ref")) = oMacizos.TubRef
                        pFDes.Value(pFDes.Fields.FindField("P")) = oMacizos.P
                        pFDes.Value(pFDes.Fields.FindField("m1")) = oMacizos.m1
                        pFDes.Value(pFDes.Fields.FindField("m2")) = oMacizos.m2
                        pFDes.Value(pFDes.Fields.FindField("mMax")) = oMacizos.mMax
                        pFDes.Value(pFDes.Fields.FindField("ang1")) = oMacizos.ang1
                        pFDes.Value(pFDes.Fields.FindField("ang2")) = oMacizos.ang2
                        pFDes.Value(pFDes.Fields.FindField("angMax")) = oMacizos.angMax
                    Else

                    End If


                    pFCursorDes.UpdateFeature(pFDes)

                End If

                pFDes = pFCursorDes.NextFeature()
            Loop

            If System.Runtime.InteropServices.Marshal.IsComObject(pFCursorDes) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFCursorDes)

            ' Runs after the update cursor is released, creating features for the items not
            ' matched to any stored OID.
            createMacizoV(lMacizosV.FindAll(Function(w) w.AddToPlanta), aRed, oTabRamal)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)

        End Try

    End Sub

End Class
