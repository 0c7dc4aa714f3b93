' Builds the stations of one network by gathering its sectioning, generic elements, drains and air
' valves and grouping them by shared tag or by distance. Each group gets a new ID above the
' existing maximum, and the new station features are inserted sorted by branch and pk before the
' four equipment lists are saved with their new station IDs. The remaining routines search the
' focus map's layers, including the children of group layers, to filter, fetch or test for a layer
' by name. One of them turns the mouse position on the profile view into a branch ID and pk.
' Option Compare Text makes string comparisons written with = and <> in this file
' case-insensitive, so tags and function codes match whatever their case.
Option Compare Text
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB


Partial Public Class cGlobalsArcMap

#Region "Capa Estaciones"

    ''' <summary>
    ''' t chooses the grouping (TAG or Distancia), and radioBusqueda is the distance in map
    ''' coordinates used for untagged or distance-based grouping. deleteExisting rebuilds all of the
    ''' network's stations instead of only adding stations for unassigned equipment.
    ''' </summary>
    Public Sub CrearCapaEstaciones(aRed As String, t As tipoAgregaEstacion, radioBusqueda As Double, deleteExisting As Boolean)

        Dim lEstaciones As New List(Of cEstaciones)

        ' The project supplies the branch table, keyed by branch ID as a string, and is later used
        ' to place a station on its branch at a given pk.
        Dim oProjecte As New cProjecte(oGlobals.sConnString, aRed, oGlobals, 2, True, False, False, True, False, Nothing, False, False)
        Dim lTab_Ramals As Dictionary(Of String, cTab_Ramals) = New Dictionary(Of String, cTab_Ramals)
        oProjecte.Get_ListaTab_Ramals(aRed, lTab_Ramals)

        Dim clsSec As New cSeccionament
        Dim lSecciones As List(Of cSeccionament) = clsSec.GetListOfSeccionaments(aRed)

        Dim clsElm As New cElementosGenericos
        ' The element reader returns every network, so the list is filtered to aRed here; the
        ' other three readers take the network directly.
        Dim lElements As List(Of cElementosGenericos) = clsElm.GetListOfElements().FindAll(Function(w) w.Red = aRed)


        Dim clsDes As New cDesagues(oGlobals.sGeoPath)
        Dim lDesagues As List(Of cDesagues) = clsDes.GetListOfDesagues(aRed)

        Dim clsVen As New cVentosas(oGlobals.sGeoPath)
        Dim lVentosas As List(Of cVentosas) = clsVen.GetListOfVentosas(aRed)

        ' With deleteExisting the stations deleted below are not read, so they do not count
        ' towards MaxEstacionID.
        Dim lEstacionesExist As New List(Of cEstaciones)
        Dim clsEst As New cEstaciones(oGlobals.sConnString)
        If Not deleteExisting Then lEstacionesExist = clsEst.GetListOfEstaciones(aRed)


        Try

            ' The four lists are merged as Object, so all access below is late-bound: each item
            ' must expose idEstacion, tag_obra, X, Y, idRamal, pk, IDFuncion and red, and a
            ' missing member only fails at run time, inside this Try.
            Dim lEstacionesRaw As New List(Of Object)
            lEstacionesRaw.AddRange(lSecciones)
            lEstacionesRaw.AddRange(lElements)
            lEstacionesRaw.AddRange(lDesagues)
            lEstacionesRaw.AddRange(lVentosas)

            'Remove existing EstacionesE
            If deleteExisting Then lEstacionesRaw.ForEach(Sub(w) w.idEstacion = -1)


            ' New IDs continue from the highest existing one; with stations 1 to 12 already
            ' stored, the first new station gets 13.
            Dim MaxEstacionID As Integer

            If lEstacionesExist.Count > 0 Then
                MaxEstacionID = lEstacionesExist.Max(Function(e) e.ID)
            Else
                MaxEstacionID = 0
            End If


            Dim msg As String = ""

            ' Equipment whose tag matches no existing station is marked -1 so the grouping loop
            ' picks it up, while equipment that matches keeps its current station ID. With
            ' deleteExisting the existing list is empty, so every item is marked.
            For Each item In lEstacionesRaw
                Dim currItem = item
                Dim currItemObra As String = currItem.tag_obra

                Dim currItemEquip = lEstacionesExist.Find(Function(e) e.tag_obra = currItemObra)

                If currItemEquip Is Nothing Then
                    'em falta capturar les estacions ambigues amb dos IDEstacion per un mateix Tag_obra
                    'IdEstacion a -1 indicará que l'equip Tag_obra és ambigú.
                    currItem.idEstacion = -1
                Else
                    If currItemEquip.tag_obra <> currItem.tag_obra Then
                        msg = msg & "Equipo con TAG_OBRA/IDEstacion ambíguos (" & currItem.TAG_OBRA & "/" & currItem.IdEstacion & ")" & vbCrLf
                    End If
                End If

            Next

            ' Any ambiguity stops the run before anything is written or deleted.
            If msg <> "" Then
                MsgBox(msg, MsgBoxStyle.Exclamation, "SIGOPRAM")
                Exit Sub
            End If

            Dim currEstacio As Object

            'Find first estacio: no es row buffer, es un objecte de tipus secció o Element o Desagüe o Ventosa
            currEstacio = lEstacionesRaw.Find(Function(w) w.idEstacion <= 0)
            ' Each pass takes the first item still at -1 or 0 as the seed, opens a station with
            ' the next ID and assigns its members. The seed always receives a positive ID, so
            ' every pass removes at least one item and the loop ends when none are left
            ' unassigned.
            Do While Not currEstacio Is Nothing

                MaxEstacionID = MaxEstacionID + 1
                currEstacio.idEstacion = MaxEstacionID

                Dim lEstacioID As List(Of Object)
                If t = tipoAgregaEstacion.TAG Then
                    If currEstacio.tag_obra <> "" Then
                        'Atenció: només agrega les estacions amb alguns objectes en ella 
                        'Si no li trobara objectes, es deixaria el tag_obra = "" i l'IDEstacio = 0, s'eliminaria 
                        'en la segona passada.
                        lEstacioID = lEstacionesRaw.FindAll(Function(w) w.tag_obra = currEstacio.tag_obra)
                        lEstacioID.ForEach(Sub(w) w.idestacion = MaxEstacionID)
                    Else
                        ' Equipment without a tag joins only the untagged equipment not yet in a station
                        ' within radioBusqueda of it, as in Distancia mode.
                        lEstacioID = lEstacionesRaw.FindAll(Function(w) w.idEstacion <= 0 AndAlso w.tag_obra = currEstacio.tag_obra AndAlso Math.Sqrt((w.X - currEstacio.X) ^ 2 + (w.Y - currEstacio.Y) ^ 2) <= radioBusqueda)
                        lEstacioID.ForEach(Sub(w) w.idestacion = MaxEstacionID)
                        ' The search above only takes items still unassigned, which excludes the
                        ' seed now that it has an ID, so it is added explicitly to count it and
                        ' use it for branch, pk and function.
                        lEstacioID.Add(currEstacio)
                    End If

                ElseIf t = tipoAgregaEstacion.Distancia Then
                    ' The equipment not yet in a station that lies within radioBusqueda of this one joins it.
                    lEstacioID = lEstacionesRaw.FindAll(Function(w) w.idEstacion <= 0 AndAlso Math.Sqrt((w.X - currEstacio.X) ^ 2 + (w.Y - currEstacio.Y) ^ 2) <= radioBusqueda)
                    lEstacioID.ForEach(Sub(w) w.idestacion = MaxEstacionID)
                    ' Added for the same reason as in the untagged TAG case: the seed already has
                    ' its positive ID and was not matched by the search.
                    lEstacioID.Add(currEstacio)
                End If


                ' The station's branch is the lowest branch ID among its members, and the pk is
                ' the average, after CInt rounding, of the members on that branch only. For
                ' example, members with pk 100.4 and 120.6 on branch 3 plus one on branch 5 give
                ' branch 3 and pk (100 + 121) / 2 = 110.5.
                Dim mRamal As Integer = lEstacioID.Min(Function(w) w.idRamal)

                Dim auxEst = New cEstaciones
                ' "-1" marks a station without a usable tag: every station in Distancia mode, and
                ' TAG-mode stations seeded by untagged equipment. It is replaced by a numbered
                ' placeholder when written.
                auxEst.tag_obra = If(t = tipoAgregaEstacion.TAG And currEstacio.tag_obra <> "", currEstacio.tag_obra, "-1")

                auxEst.IDRamal = mRamal

                auxEst.pk = lEstacioID.FindAll(Function(w) w.idRamal = mRamal).Sum(Function(w) CInt(w.pk)) / lEstacioID.FindAll(Function(w) w.idRamal = mRamal).Count

                Dim auxRamal As cTab_Ramals
                ' TryGetValue leaves auxRamal as Nothing when the branch ID is not a key of the
                ' table.
                lTab_Ramals.TryGetValue(CStr(auxEst.IDRamal), auxRamal)
                Dim aNomRamal As String
                If auxRamal Is Nothing Then
                    'No existeix l'input per al Ramal_Id = auxEst.IDRamal
                    aNomRamal = "Ramal ID=" & CStr(auxEst.IDRamal)
                    MsgBox("Faltya información en la tabla de Ramales. No se encontra Ramal_ID=" & CStr(auxEst.IDRamal), MsgBoxStyle.Critical, "SIGOPRAM")
                    ' A missing branch aborts the whole run before any station is deleted or
                    ' written. Past this point, auxRamal is never Nothing.
                    Exit Sub
                Else
                    aNomRamal = auxRamal.NomRamal
                End If
                auxEst.Ramal = aNomRamal
                auxEst.Red = currEstacio.red

                ' Work code and contractor are taken from the station's branch row, not from its
                ' members.
                auxEst.clave_obra = auxRamal.clave_obra
                auxEst.contratista = auxRamal.contratista

                auxEst.ID = MaxEstacionID
                auxEst.NEquips = lEstacioID.Count
                ' A multi-member station is placed on its branch at the averaged pk; if no point
                ' comes back, it falls back to the seed's coordinates. A single-member station
                ' keeps the equipment's own position.
                If lEstacioID.Count > 1 Then
                    'És punt triat pel Max (l'objectiu esta damunt a la xarxa)
                    Dim newPoint As IPoint
                    newPoint = New PointClass
                    newPoint = GetPointFromRamalPK(auxEst.IDRamal, auxEst.pk, oProjecte, "R")
                    If newPoint Is Nothing Then
                        'Caldria un Warning....
                        newPoint = New PointClass
                        newPoint.PutCoords(currEstacio.X, currEstacio.Y)
                    End If
                    auxEst.Shape = newPoint
                    auxEst.X = newPoint.X
                    auxEst.Y = newPoint.Y
                Else
                    Dim newPoint2 As IPoint
                    newPoint2 = New PointClass
                    newPoint2.PutCoords(currEstacio.X, currEstacio.Y)
                    auxEst.Shape = newPoint2
                    auxEst.X = newPoint2.X
                    auxEst.Y = newPoint2.Y
                End If


                'Funció
                If lEstacioID.FindAll(Function(w) w.IDFuncion = "SEC").Count > 0 Then
                    auxEst.IDFuncion = "SEC"
                Else
                    If lEstacioID.FindAll(Function(w) w.IDFuncion = "VEN").Count > 0 Then
                        auxEst.IDFuncion = "VEN"
                    Else
                        If lEstacioID.FindAll(Function(w) w.IDFuncion = "DES").Count > 0 Then
                            auxEst.IDFuncion = "DES"
                        Else
                            auxEst.IDFuncion = "GEN"
                        End If
                    End If
                End If
                'insert auxEst into Estaciones

                If Not lEstacionesExist.Any(Function(e) e.ID = auxEst.ID) Then
                    ' Only IDs not already stored are queued, so existing stations are never
                    ' inserted again; new IDs start above the existing maximum, so every new
                    ' station passes this check.
                    lEstaciones.Add(auxEst)
                End If


                'Next item
                currEstacio = lEstacionesRaw.Find(Function(w) w.idEstacion <= 0)

            Loop

        Catch ex As Exception
            ' Any failure during grouping reports the error and stops before the delete and before
            ' any writing.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            Exit Sub
        End Try

        If deleteExisting Then
            ' Only this network's rows are deleted, and only once the new stations are built. Quotes
            ' in the name are doubled for the SQL literal.
            oWorkspace.ExecuteSQL("DELETE * FROM Estaciones Where Red='" & Replace(aRed, "'", "''") & "'")
        End If

        'Write Estacions Table

        Dim fCEst As IFeatureClass = Nothing
        Dim fBuffer As IFeatureBuffer
        Dim featureCursor As IFeatureCursor = Nothing

        Try

            fCEst = GetFClassFromGeoDataBase(oGlobals.sGeoPath, "Estaciones", True)

            fBuffer = fCEst.CreateFeatureBuffer()
            ' Insert(True) opens a buffered insert cursor, so rows are only guaranteed to reach
            ' the table after the Flush below.
            featureCursor = fCEst.Insert(True)

            ' Sorting by branch name and then pk orders stations along the network, and the
            ' running counter i becomes both the Orden value and the number in placeholder tags.
            Dim lE = lEstaciones.OrderBy(Function(w) w.Ramal).ThenBy(Function(w) w.pk).ToList

            Dim i As Integer = 0

            For Each item In lE

                i = i + 1

                Dim currentItem = item

                fBuffer.Shape = currentItem.Shape
                fBuffer.Value(fBuffer.Fields.FindField("id")) = currentItem.ID
                fBuffer.Value(fBuffer.Fields.FindField("idramal")) = currentItem.IDRamal
                fBuffer.Value(fBuffer.Fields.FindField("ramal")) = currentItem.Ramal
                fBuffer.Value(fBuffer.Fields.FindField("red")) = currentItem.Red
                fBuffer.Value(fBuffer.Fields.FindField("pk")) = currentItem.pk
                fBuffer.Value(fBuffer.Fields.FindField("NEquips")) = currentItem.NEquips
                fBuffer.Value(fBuffer.Fields.FindField("x")) = currentItem.X
                fBuffer.Value(fBuffer.Fields.FindField("y")) = currentItem.Y
                ' Untagged stations get "000?" plus the last three digits of i: i = 7 gives
                ' "000?007", and i = 1234 gives "000?234".
                Dim auxTag_obra As String = If(currentItem.tag_obra = "-1", "000?" & Right("000" & CStr(i), 3), currentItem.tag_obra)
                fBuffer.Value(fBuffer.Fields.FindField("tag_obra")) = auxTag_obra
                Dim auxOrden As Integer = i
                fBuffer.Value(fBuffer.Fields.FindField("Orden")) = auxOrden
                fBuffer.Value(fBuffer.Fields.FindField("IDFuncion")) = currentItem.IDFuncion
                ' The direct lookup relies on the grouping loop having exited whenever a branch
                ' was missing, so each station's branch key is present here.
                Dim auxRamal As cTab_Ramals = lTab_Ramals(CStr(currentItem.IDRamal))
                fBuffer.Value(fBuffer.Fields.FindField("contratista")) = auxRamal.contratista

                featureCursor.InsertFeature(fBuffer)

            Next

            ' Pushes the buffered inserts into the table before the COM references are released.
            featureCursor.Flush()

            'Release COM objects.
            If fCEst IsNot Nothing Then
                If Marshal.IsComObject(fCEst) Then Marshal.FinalReleaseComObject(fCEst)
            End If

            If featureCursor IsNot Nothing Then
                If Marshal.IsComObject(featureCursor) Then Marshal.FinalReleaseComObject(featureCursor)
            End If

            ' The four equipment lists, whose idEstacion values were changed by the grouping, are
            ' passed to their save routines so the equipment records point to the new stations.
            SaveVentosas(lVentosas, aRed, oProjecte.lTab_Ramals, True)
            SaveDesagues(lDesagues, aRed, oProjecte.lTab_Ramals, True)
            SaveSeccionamentos(lSecciones, aRed, oProjecte.lTab_Ramals, True)
            saveElementosGenericos(lElements, aRed, oProjecte.lTab_Ramals, True)

        Catch ex As Exception
            ' On failure, the feature class and cursor are still released so their COM references
            ' are not left open.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            If fCEst IsNot Nothing Then
                If Marshal.IsComObject(fCEst) Then Marshal.FinalReleaseComObject(fCEst)
            End If

            If featureCursor IsNot Nothing Then
                If Marshal.IsComObject(featureCursor) Then Marshal.FinalReleaseComObject(featureCursor)
            End If
        End Try



    End Sub

#End Region

    ''' <summary>
    ''' FiltraLayer is applied to every top-level feature layer and to each child of group layers,
    ''' and the view is refreshed once at the end. On Error Resume Next lets the loop carry on past
    ''' a layer that raises an error.
    ''' </summary>
    Public Sub FiltraRed2(ByVal FieldName As String, ByVal aValue As String, ByVal bAppend As Boolean)
        Dim lyrFeatureLayer As ILayer
        Dim aFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim i As Integer
        Dim mp As IMap = g_oGlobalsArcGis.oMxDoc.FocusMap
        On Error Resume Next
        For i = 0 To mp.LayerCount - 0
            lyrFeatureLayer = mp.Layer(i)
            If TypeOf lyrFeatureLayer Is IDataLayer And TypeOf lyrFeatureLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                aFeatureLayer = lyrFeatureLayer
                FiltraLayer(aFeatureLayer, FieldName, aValue, bAppend)
            ElseIf TypeOf lyrFeatureLayer Is ESRI.ArcGIS.Carto.ICompositeLayer Then
                Dim compositeLayer As ESRI.ArcGIS.Carto.ICompositeLayer
                compositeLayer = lyrFeatureLayer
                For j = 0 To compositeLayer.Count
                    lyrFeatureLayer = compositeLayer.Layer(j)
                    aFeatureLayer = lyrFeatureLayer
                    FiltraLayer(aFeatureLayer, FieldName, aValue, bAppend)
                Next
            End If
        Next
        g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
    End Sub

    ''' <summary>
    ''' Returns the first feature layer, at top level or inside a group layer, whose name matches
    ''' ignoring case. The group layer's own name is not compared, and Nothing is returned when no
    ''' layer matches.
    ''' </summary>
    Public Function GetLayer(ByVal theLayerName As String) As ILayer
        Dim lyrFeatureLayer As ILayer
        Dim i As Integer
        Dim mp As IMap = g_oGlobalsArcGis.oMxDoc.FocusMap
        On Error Resume Next
        For i = 0 To mp.LayerCount - 0
            lyrFeatureLayer = mp.Layer(i)
            If TypeOf lyrFeatureLayer Is IDataLayer And TypeOf lyrFeatureLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                If UCase(lyrFeatureLayer.Name) = UCase(theLayerName) Then
                    GetLayer = lyrFeatureLayer
                    Exit Function
                End If
            ElseIf TypeOf lyrFeatureLayer Is ESRI.ArcGIS.Carto.ICompositeLayer Then
                Dim compositeLayer As ESRI.ArcGIS.Carto.ICompositeLayer
                compositeLayer = lyrFeatureLayer
                For j = 0 To compositeLayer.Count
                    lyrFeatureLayer = compositeLayer.Layer(j)
                    If UCase(lyrFeatureLayer.Name) = UCase(theLayerName) Then
                        GetLayer = lyrFeatureLayer
                        Exit Function
                    End If
                Next
            End If
        Next
    End Function

    ''' <summary>
    ''' Works in two passes over the profile lines of the network. The YAxis feature whose vertical
    ''' extent contains the mouse Y gives the branch ID, then the MDT features of that branch whose
    ''' horizontal extent contains the mouse X give the pk.
    ''' </summary>
    Public Sub GetPerfilRamalPKfromMapPoint(ByVal sRed As String, ByRef aRamlID As String, ByRef pk As Double, Optional ByVal ZoomToPeerfil As Boolean = False)

        Dim offset_x As Double
        Dim yMin As Double
        Dim yMax As Double
        Dim xMin As Double
        Dim xMax As Double

        Dim fCursor As IFeatureCursor
        'Init defaults values
        pk = -1
        ' These defaults are what the caller gets back when no profile line contains the mouse
        ' point.
        aRamlID = "X"
        'Set query
        Dim queryFilter As IQueryFilter
        queryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilterClass
        queryFilter.WhereClause = "Layer='YAxis' and Red='" & Replace(sRed, "'", "''") & "'"
        'Set Cursor
        fCursor = g_oGlobalsArcGis.oPerfilLin.Search(queryFilter, False)
        Dim aFpk As IFeature
        'Search Ramal
        aFpk = fCursor.NextFeature
        Do While Not aFpk Is Nothing
            Dim aGeoms As IGeometry
            aGeoms = aFpk.Shape
            yMin = aGeoms.Envelope.YMin
            yMax = aGeoms.Envelope.YMax
            ' Strict comparisons mean a point exactly on an envelope edge matches nothing; the
            ' first containing feature wins.
            If g_MousePoint.Y > yMin And g_MousePoint.Y < yMax Then
                aRamlID = CStr(aFpk.Value(aFpk.Fields.FindField("IDRamal")))
                Exit Do
            End If
            aFpk = fCursor.NextFeature
        Loop
        'NO Existeix "Perfil" del punt
        If Marshal.IsComObject(fCursor) Then Marshal.FinalReleaseComObject(fCursor)
        ' The branch ID is appended without quotes, so IDRamal is compared as a number.
        queryFilter.WhereClause = "Layer='MDT' and Red='" & Replace(sRed, "'", "''") & "' and IDRamal=" & aRamlID
        fCursor = g_oGlobalsArcGis.oPerfilLin.Search(queryFilter, False)
        'Search pk
        aFpk = fCursor.NextFeature
        Do While Not aFpk Is Nothing
            Dim aGeoms As IGeometry
            aGeoms = aFpk.Shape
            xMin = aGeoms.Envelope.XMin
            xMax = aGeoms.Envelope.XMax
            If g_MousePoint.X > xMin And g_MousePoint.X < xMax Then
                offset_x = aFpk.Value(aFpk.Fields.FindField("OffSetXPK"))
                ' pk is the mouse X minus the profile's X offset: mouse X 1520 with OffSetXPK 1000
                ' gives pk 520. There is no Exit Do, so a later matching feature overwrites an
                ' earlier one.
                pk = g_MousePoint.X - offset_x
            End If
            aFpk = fCursor.NextFeature
        Loop
        If Marshal.IsComObject(fCursor) Then Marshal.FinalReleaseComObject(fCursor)
    End Sub

    ''' <summary>
    ''' Same search as GetLayer, but a group layer whose own name matches also counts. It returns
    ''' False, the Boolean default, when nothing matches.
    ''' </summary>
    Public Function ExistsLayer(ByVal theLayerName As String) As Boolean
        Dim lyrFeatureLayer As ILayer
        Dim i As Integer
        Dim mp As IMap = g_oGlobalsArcGis.oMxDoc.FocusMap
        On Error Resume Next
        For i = 0 To mp.LayerCount - 0
            lyrFeatureLayer = mp.Layer(i)
            If TypeOf lyrFeatureLayer Is IDataLayer And TypeOf lyrFeatureLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                If UCase(lyrFeatureLayer.Name) = UCase(theLayerName) Then
                    ExistsLayer = True
                    Exit Function
                End If
            ElseIf TypeOf lyrFeatureLayer Is ESRI.ArcGIS.Carto.ICompositeLayer Then
                Dim compositeLayer As ESRI.ArcGIS.Carto.ICompositeLayer
                compositeLayer = lyrFeatureLayer
                If UCase(lyrFeatureLayer.Name) = UCase(theLayerName) Then
                    ExistsLayer = True
                    Exit Function
                End If
                For j = 0 To compositeLayer.Count
                    lyrFeatureLayer = compositeLayer.Layer(j)
                    If UCase(lyrFeatureLayer.Name) = UCase(theLayerName) Then
                        ExistsLayer = True
                        Exit Function
                    End If
                Next
            End If
        Next
    End Function

End Class
