' Writes in-memory lists of point elements (macizos, ventosas, generic elements and desagues) into
' same-named feature classes of the geodatabase at g_oGlobals.sGeoPath, scoped to one network name
' (RED) and one ramal. The Save methods walk the stored features of that RED and ramal with an
' update cursor and match each by OID against the list's Objectid. Matched features are rewritten
' and their item's AddToPlanta is cleared; unmatched features are deleted through SQL on
' g_oGlobalsArcGis.oWorkspace. Only the items still flagged AddToPlanta are then passed to the
' matching create method, which adds them through a buffered insert cursor, so the update pass
' must run first or stored rows would be inserted again. Overloads that take a list of ramals
' split the elements by IDRamal and call the single-ramal overload once per ramal.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem


Partial Public Class cGlobalsArcMap

    ''' <summary>
    ''' Inserts one new MacizosV point feature per list item, tagged with the ramal's ID and name
    ''' and the given RED. It never updates or removes stored rows, and it has no error handler, so
    ''' any failure propagates to the caller.
    ''' </summary>
    Public Sub createMacizoV(ByVal lMacizosV As List(Of cMacizosV), ByVal aRed As String, ByVal oTabRamal As cTab_Ramals)
        Dim pFC As IFeatureClass = GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "MacizosV", True)
        Dim pFCursor As IFeatureCursor
        Dim pFeatureBuffer As IFeatureBuffer
        ' Insert(True) opens a buffered insert cursor: rows may be held in memory until Flush,
        ' which is why Flush follows the loop.
        pFCursor = pFC.Insert(True)
        For Each oMacizo As cMacizosV In lMacizosV
            ' A new point is built for each item so that each buffer gets its own geometry; only X
            ' and Y go into the shape, while Z is stored only as an attribute.
            Dim pPoint As IPoint = New PointClass
            pPoint.X = oMacizo.X
            pPoint.Y = oMacizo.Y
            ' The buffer is recreated for each item, so no value carries over from the previous
            ' item.
            pFeatureBuffer = pFC.CreateFeatureBuffer
            pFeatureBuffer.Shape = pPoint
            ' Each field is found by name. If the feature class lacks one of these fields,
            ' FindField gives -1 and the assignment raises an error, which ends the whole insert.
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("IDRamal")) = oTabRamal.IDRamal
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("Ramal")) = oTabRamal.NomRamal
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("X")) = oMacizo.X
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("Y")) = oMacizo.Y
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("Z")) = oMacizo.Z
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("pk")) = oMacizo.pK
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("RED")) = aRed
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("ID_PerfilPT")) = oMacizo.ID_PerfilPT
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("TipoMacizo")) = oMacizo.TipoMacizo
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("Vol")) = oMacizo.Vol
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("F")) = oMacizo.F
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("IDArc")) = oMacizo.IDArc
            pFCursor.InsertFeature(pFeatureBuffer)
        Next
        ' Writes any rows still held by the buffered cursor; an empty list reaches this point with
        ' nothing to write.
        pFCursor.Flush()
        ' Releases the COM cursor at once instead of waiting for garbage collection, so the
        ' feature class is not left held by an open cursor.
        If Marshal.IsComObject(pFCursor) Then Marshal.FinalReleaseComObject(pFCursor)
    End Sub


    ''' <summary>
    ''' Inserts one Ventosas point per list item for the given RED and ramal; SaveVentosas calls it
    ''' with only the items still flagged AddToPlanta. bUpdateAtributes decides how DN is filled.
    ''' Errors are shown in a message box and are not rethrown, so the caller cannot tell whether
    ''' every row was written.
    ''' </summary>
    Public Sub CreateVentosas(ByVal lVentosas As List(Of cVentosas), ByVal aRed As String, ByVal oTabRamal As cTab_Ramals, ByVal bUpdateAtributes As Boolean)
        Try
            Dim pFC As IFeatureClass = GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Ventosas", True)
            Dim pFCursor As IFeatureCursor
            Dim pFeatureBuffer As IFeatureBuffer
            ' Buffered insert as in createMacizoV; the Flush after the loop writes the held rows.
            pFCursor = pFC.Insert(True)
            For Each oVentosa As cVentosas In lVentosas
                pFeatureBuffer = pFC.CreateFeatureBuffer
                Dim pPoint As IPoint = New PointClass
                pPoint.X = oVentosa.X
                pPoint.Y = oVentosa.Y
                pFeatureBuffer.Shape = pPoint
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("IDRamal")) = oTabRamal.IDRamal
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("Ramal")) = oTabRamal.NomRamal
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("X")) = oVentosa.X
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("Y")) = oVentosa.Y
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("Z")) = oVentosa.Z
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("pk")) = oVentosa.pK
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("m2")) = oVentosa.m2
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("m1")) = oVentosa.m1
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("RED")) = aRed

                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("IDArc")) = oVentosa.IDArc
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("TUB_HW")) = oVentosa.Tub_HW
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("TUB_Dint")) = oVentosa.Tub_Dint
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("mMAx")) = oVentosa.mMax
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("Qls")) = oVentosa.Qls
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("Qm3h")) = oVentosa.Qm3h
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("F")) = oVentosa.F
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("ID_PerfilPT")) = oVentosa.ID_PerfilPT
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("Obs")) = oVentosa.Obs
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("BH")) = oVentosa.BH
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("TAG")) = oVentosa.Tag
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("TAG_obra")) = oVentosa.Tag_Obra
                pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("PN")) = oVentosa.PN
                ' With bUpdateAtributes set, DN is rebuilt from the selected ventosa entries when
                ' the selection list exists, or trimmed from the item's DN when it does not;
                ' otherwise the item's DN is stored unchanged.
                If bUpdateAtributes Then
                    If oVentosa.lSelVentosas Is Nothing Then
                        ' Right keeps at most the last 10 characters: a 14-character DN such as
                        ' 'Ventosa DN 150' is stored as 'osa DN 150', while a DN of 10 characters
                        ' or fewer is kept whole.
                        pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("DN")) = Microsoft.VisualBasic.Right(oVentosa.DN, 10)
                    Else
                        ' Joins the DVentosa of each selected entry, each followed by '+': entries
                        ' 50 and 80 give '50+80+' before the trailing '+' is cut.
                        Dim sCadena As String = ""
                        For Each oV As cTab_ventosas In oVentosa.lSelVentosas
                            sCadena = sCadena & oV.DVentosa & "+"
                        Next
                        ' Cuts the last character, the trailing '+', giving '50+80'. This assumes
                        ' lSelVentosas holds at least one entry, since an empty list would ask Mid
                        ' for a length of -1.
                        sCadena = Mid(sCadena, 1, Len(sCadena) - 1)
                        pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("DN")) = sCadena
                    End If
                Else
                    pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("DN")) = oVentosa.DN
                End If
                pFCursor.InsertFeature(pFeatureBuffer)
            Next
            pFCursor.Flush()
            If Marshal.IsComObject(pFCursor) Then Marshal.FinalReleaseComObject(pFCursor)

        Catch ex As Exception
            ' Shows the message and stack trace and then returns normally, so the caller carries
            ' on as if the call had finished.
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Brings the Ventosas rows of one RED and ramal in line with lVentosas. Stored rows whose OID
    ''' matches an item's Objectid are rewritten from that item, and stored rows with no match are
    ''' deleted. Items still flagged AddToPlanta afterwards are inserted as new rows, so an item
    ''' that matches no stored row is inserted only if its flag was already set when it arrived.
    ''' </summary>
    Public Sub SaveVentosas(ByVal lVentosas As List(Of cVentosas), ByVal aRed As String, ByVal oTabRamal As cTab_Ramals, ByVal bUpdateAtributes As Boolean)
        Dim pFC As IFeatureClass
        Dim pQF As IQueryFilter
        Dim pFCursor As IFeatureCursor
        Dim pFeature As IFeature

        Try
            pFC = GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Ventosas", True)
            pQF = New QueryFilter
            ' Single quotes in the RED name are doubled so the value stays inside the SQL literal,
            ' e.g. O'Sur becomes RED='O''Sur'; IDRamal is appended unquoted as a number.
            pQF.WhereClause = "RED='" & Replace(aRed, "'", "''") & "' and IDRamal=" & oTabRamal.IDRamal
            ' The update cursor covers only rows of this RED and ramal, so rows of other ramals
            ' are neither rewritten nor deleted. False asks for a non-recycling cursor, which
            ' gives a separate feature object for each row.
            pFCursor = pFC.Update(pQF, False)
            pFeature = pFCursor.NextFeature
            Do While Not pFeature Is Nothing
                Dim ObjectID As Integer = pFeature.OID
                ' Linear search for each stored feature. With duplicate Objectid values in the
                ' list, only the first item is matched; the others keep their AddToPlanta flag.
                Dim oVen As cVentosas = lVentosas.Find(Function(ob As cVentosas)
                                                           Return ob.Objectid = ObjectID
                                                       End Function)

                If oVen Is Nothing Then
                    ' Stored rows missing from the list are removed by an SQL DELETE on the
                    ' workspace, keyed by OBJECTID, rather than through the cursor.
                    g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Delete * from ventosas where OBJECTID =" & ObjectID)
                Else
                    ' Clearing the flag marks the item as already stored, so the CreateVentosas
                    ' call after the loop does not insert it again.
                    oVen.AddToPlanta = False
                    Dim pPoint As IPoint = New PointClass
                    pPoint.X = oVen.X
                    pPoint.Y = oVen.Y
                    pFeature.Shape = pPoint
                    pFeature.Value(pFeature.Fields.FindField("IDRamal")) = oTabRamal.IDRamal
                    pFeature.Value(pFeature.Fields.FindField("Ramal")) = oTabRamal.NomRamal
                    pFeature.Value(pFeature.Fields.FindField("X")) = oVen.X
                    pFeature.Value(pFeature.Fields.FindField("Y")) = oVen.Y
                    pFeature.Value(pFeature.Fields.FindField("Z")) = oVen.Z
                    pFeature.Value(pFeature.Fields.FindField("pk")) = oVen.pK
                    pFeature.Value(pFeature.Fields.FindField("m2")) = oVen.m2
                    pFeature.Value(pFeature.Fields.FindField("m1")) = oVen.m1
                    pFeature.Value(pFeature.Fields.FindField("RED")) = aRed
                    pFeature.Value(pFeature.Fields.FindField("IDArc")) = oVen.IDArc

                    pFeature.Value(pFeature.Fields.FindField("TUB_HW")) = oVen.Tub_HW
                    pFeature.Value(pFeature.Fields.FindField("TUB_Dint")) = oVen.Tub_Dint
                    pFeature.Value(pFeature.Fields.FindField("mMAx")) = oVen.mMax
                    pFeature.Value(pFeature.Fields.FindField("Qls")) = oVen.Qls
                    pFeature.Value(pFeature.Fields.FindField("Qm3h")) = oVen.Qm3h
                    pFeature.Value(pFeature.Fields.FindField("F")) = oVen.F
                    pFeature.Value(pFeature.Fields.FindField("Obs")) = oVen.Obs
                    pFeature.Value(pFeature.Fields.FindField("BH")) = oVen.BH
                    pFeature.Value(pFeature.Fields.FindField("TAG")) = oVen.Tag
                    pFeature.Value(pFeature.Fields.FindField("TAG_OBRA")) = oVen.Tag_Obra
                    pFeature.Value(pFeature.Fields.FindField("PN")) = oVen.PN
                    pFeature.Value(pFeature.Fields.FindField("ID_PerfilPT")) = oVen.ID_PerfilPT
                    ' The update path also writes IDEstacion, which CreateVentosas does not set on
                    ' new rows.
                    pFeature.Value(pFeature.Fields.FindField("IDEstacion")) = oVen.IdEstacion
                    If bUpdateAtributes Then
                        If oVen.lSelVentosas Is Nothing Then
                            ' Same DN rules as in CreateVentosas: the last 10 characters when
                            ' there is no selection list, otherwise the selected DVentosa values
                            ' joined with '+'.
                            pFeature.Value(pFeature.Fields.FindField("DN")) = Microsoft.VisualBasic.Right(oVen.DN, 10)
                        Else
                            Dim sCadena As String = ""
                            For Each oV As cTab_ventosas In oVen.lSelVentosas
                                sCadena = sCadena & oV.DVentosa & "+"
                            Next
                            sCadena = Mid(sCadena, 1, Len(sCadena) - 1)
                            pFeature.Value(pFeature.Fields.FindField("DN")) = sCadena
                        End If
                    Else
                        pFeature.Value(pFeature.Fields.FindField("DN")) = oVen.DN
                    End If

                    ' Writes the changed shape and values back to the stored row.
                    pFCursor.UpdateFeature(pFeature)
                End If
                pFeature = pFCursor.NextFeature
            Loop
            ' The update cursor is released before CreateVentosas opens its own insert cursor on
            ' the same feature class.
            If Marshal.IsComObject(pFCursor) Then Marshal.FinalReleaseComObject(pFCursor)
            ' Passes only the items still flagged AddToPlanta, that is, those no stored row
            ' matched during the loop. Errors inside CreateVentosas are handled there and do not
            ' reach the Catch below.
            CreateVentosas(lVentosas.FindAll(Function(v)
                                                 Return v.AddToPlanta
                                             End Function), aRed, oTabRamal, bUpdateAtributes)

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Splits lEG by IDRamal and saves each part with the single-ramal overload. Elements whose
    ''' IDRamal matches no ramal in lTabTabRamal are not written. Each listed ramal is processed
    ''' even when it has no elements, and in that case all of its stored rows for this RED are
    ''' deleted.
    ''' </summary>
    Public Sub saveElementosGenericos(ByVal lEG As List(Of cElementosGenericos), ByVal aRed As String, ByVal lTabTabRamal As List(Of cTab_Ramals), ByVal bUpdateAtributes As Boolean)
        For Each oRamal As cTab_Ramals In lTabTabRamal
            Dim llEG As List(Of cElementosGenericos)
            llEG = lEG.FindAll(Function(o)
                                   Return o.IDRamal = oRamal.IDRamal
                               End Function)
            ' Overload resolution picks the cTab_Ramals version because oRamal is a single ramal,
            ' so this is not a recursive call.
            saveElementosGenericos(llEG, aRed, oRamal, bUpdateAtributes)
        Next
    End Sub

    ''' <summary>
    ''' Brings the ElementosGenericos rows of one RED and ramal in line with lEG, using the same
    ''' update, delete and insert steps as SaveVentosas.
    ''' </summary>
    Public Sub saveElementosGenericos(ByVal lEG As List(Of cElementosGenericos), ByVal aRed As String, ByVal oTabRamal As cTab_Ramals, ByVal bUpdateAtributes As Boolean)

        Try
            Dim pFC As IFeatureClass = GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "ElementosGenericos", True)
            Dim pQF As IQueryFilter = New QueryFilter
            pQF.WhereClause = "RED='" & Replace(aRed, "'", "''") & "' and IDRamal=" & oTabRamal.IDRamal
            Dim pFCursor As IFeatureCursor = pFC.Update(pQF, False)
            Dim pFeature As IFeature = pFCursor.NextFeature
            Do While Not pFeature Is Nothing
                ' The OID is held as Object, so the comparison with Objectid inside the lambda is
                ' resolved at run time.
                Dim ObjectID As Object = pFeature.OID
                Dim oEG As cElementosGenericos = lEG.Find(Function(ob As cElementosGenericos)
                                                              Return ob.Objectid = ObjectID
                                                          End Function)
                If oEG Is Nothing Then
                    g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Delete * from ElementosGenericos where ObjectID=" & ObjectID)
                Else
                    oEG.AddToPlanta = False
                    Dim pPoint As IPoint = New PointClass
                    pPoint.X = oEG.X
                    pPoint.Y = oEG.Y
                    pFeature.Shape = pPoint
                    pFeature.Value(pFeature.Fields.FindField("IDRamal")) = oTabRamal.IDRamal
                    pFeature.Value(pFeature.Fields.FindField("Ramal")) = oTabRamal.NomRamal
                    pFeature.Value(pFeature.Fields.FindField("X")) = oEG.X
                    pFeature.Value(pFeature.Fields.FindField("Y")) = oEG.Y
                    pFeature.Value(pFeature.Fields.FindField("Z")) = oEG.Z
                    pFeature.Value(pFeature.Fields.FindField("pk")) = oEG.pK
                    pFeature.Value(pFeature.Fields.FindField("RED")) = aRed
                    pFeature.Value(pFeature.Fields.FindField("ID_PerfilPT")) = oEG.ID_PerfilPT
                    pFeature.Value(pFeature.Fields.FindField("TAG")) = oEG.Tag
                    pFeature.Value(pFeature.Fields.FindField("TAG_Obra")) = oEG.Tag_Obra
                    pFeature.Value(pFeature.Fields.FindField("OBS")) = oEG.Obs
                    pFeature.Value(pFeature.Fields.FindField("IDArc")) = oEG.IDArc
                    pFeature.Value(pFeature.Fields.FindField("IDEstacion")) = oEG.IdEstacion
                    ' PROP1 to PROP4 are copied from dicProps only when bUpdateAtributes is set.
                    ' Otherwise the stored PROP values are left as they are, whereas
                    ' createElementosGenericos always writes them on new rows.
                    If bUpdateAtributes Then
                        pFeature.Value(pFeature.Fields.FindField("PROP1")) = oEG.dicProps("PROP1")
                        pFeature.Value(pFeature.Fields.FindField("PROP2")) = oEG.dicProps("PROP2")
                        pFeature.Value(pFeature.Fields.FindField("PROP3")) = oEG.dicProps("PROP3")
                        pFeature.Value(pFeature.Fields.FindField("PROP4")) = oEG.dicProps("PROP4")
                    Else

                    End If
                    pFCursor.UpdateFeature(pFeature)
                End If
                pFeature = pFCursor.NextFeature
            Loop
            If Marshal.IsComObject(pFCursor) Then Marshal.FinalReleaseComObject(pFCursor)
            ' Inserts only the elements still flagged AddToPlanta. createElementosGenericos has no
            ' handler of its own, so its errors land in the Catch below.
            createElementosGenericos(lEG.FindAll(Function(o) o.AddToPlanta), aRed, oTabRamal)

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts one ElementosGenericos point per item for the given RED and ramal. It writes PROP1
    ''' to PROP4 from dicProps but not IDEstacion, which only the update path sets. Errors propagate
    ''' to the caller.
    ''' </summary>
    Public Sub createElementosGenericos(ByVal lEG As List(Of cElementosGenericos), ByVal aRed As String, ByVal oTabRamal As cTab_Ramals)
        Dim pFC As IFeatureClass = GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "ElementosGenericos", True)
        Dim pFCursor As IFeatureCursor
        Dim pFeatureBuffer As IFeatureBuffer
        pFCursor = pFC.Insert(True)
        For Each oEG As cElementosGenericos In lEG
            Dim pPoint As IPoint = New PointClass
            pPoint.X = oEG.X
            pPoint.Y = oEG.Y
            pFeatureBuffer = pFC.CreateFeatureBuffer
            pFeatureBuffer.Shape = pPoint
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("IDRamal")) = oTabRamal.IDRamal
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("Ramal")) = oTabRamal.NomRamal
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("X")) = oEG.X
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("Y")) = oEG.Y
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("Z")) = oEG.Z
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("pk")) = oEG.pK
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("RED")) = aRed
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("ID_PerfilPT")) = oEG.ID_PerfilPT
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("PROP1")) = oEG.dicProps("PROP1")
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("PROP2")) = oEG.dicProps("PROP2")
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("PROP3")) = oEG.dicProps("PROP3")
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("PROP4")) = oEG.dicProps("PROP4")
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("OBS")) = oEG.Obs
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("IDArc")) = oEG.IDArc
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("TAG")) = oEG.Tag
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("TAG_Obra")) = oEG.Tag_Obra
            pFCursor.InsertFeature(pFeatureBuffer)
        Next
        pFCursor.Flush()
        If Marshal.IsComObject(pFCursor) Then Marshal.FinalReleaseComObject(pFCursor)
    End Sub

    ''' <summary>
    ''' Brings the Desagues rows of one RED and ramal in line with lDesagues, using the same steps
    ''' as SaveVentosas. New rows come from createDesagues, and any error is shown in a message box
    ''' and not rethrown.
    ''' </summary>
    Public Sub SaveDesagues(ByVal lDesagues As List(Of cDesagues), ByVal aRed As String, ByVal oTabRamal As cTab_Ramals, ByVal bUpdateAtributes As Boolean)
        Dim pFC As IFeatureClass
        Dim pQF As IQueryFilter
        Dim pFCursor As IFeatureCursor
        Dim pFeature As IFeature
        Try
            pFC = GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Desagues", True)
            pQF = New QueryFilter
            pQF.WhereClause = "RED='" & Replace(aRed, "'", "''") & "' and IDRamal=" & oTabRamal.IDRamal
            pFCursor = pFC.Update(pQF, False)
            pFeature = pFCursor.NextFeature
            Do While Not pFeature Is Nothing
                ' The OID is held as Object here too, so the match inside the lambda is resolved
                ' at run time.
                Dim ObjectID As Object = pFeature.OID
                Dim oDesagues As cDesagues = lDesagues.Find(Function(ob As cDesagues)
                                                                Return ob.Objectid = ObjectID
                                                            End Function)
                If oDesagues Is Nothing Then
                    g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Delete * from desagues where ObjectID=" & ObjectID)
                Else
                    oDesagues.AddToPlanta = False
                    Dim pPoint As IPoint = New PointClass
                    pPoint.X = oDesagues.X
                    pPoint.Y = oDesagues.Y
                    pFeature.Shape = pPoint
                    pFeature.Value(pFeature.Fields.FindField("IDRamal")) = oTabRamal.IDRamal
                    pFeature.Value(pFeature.Fields.FindField("Ramal")) = oTabRamal.NomRamal
                    pFeature.Value(pFeature.Fields.FindField("X")) = oDesagues.X
                    pFeature.Value(pFeature.Fields.FindField("Y")) = oDesagues.Y
                    pFeature.Value(pFeature.Fields.FindField("Z")) = oDesagues.Z
                    pFeature.Value(pFeature.Fields.FindField("pk")) = oDesagues.pK
                    pFeature.Value(pFeature.Fields.FindField("RED")) = aRed
                    pFeature.Value(pFeature.Fields.FindField("ID_PerfilPT")) = oDesagues.ID_PerfilPT
                    pFeature.Value(pFeature.Fields.FindField("TIPO")) = oDesagues.Tipo
                    pFeature.Value(pFeature.Fields.FindField("TAG")) = oDesagues.Tag
                    pFeature.Value(pFeature.Fields.FindField("TAG_Obra")) = oDesagues.Tag_Obra
                    pFeature.Value(pFeature.Fields.FindField("OBS")) = oDesagues.Obs
                    pFeature.Value(pFeature.Fields.FindField("IDArc")) = oDesagues.IDArc
                    pFeature.Value(pFeature.Fields.FindField("IDEstacion")) = oDesagues.IdEstacion

                    ' DN and PN are rewritten only when bUpdateAtributes is set. Otherwise the
                    ' stored values stay, while createDesagues always writes both on new rows.
                    If bUpdateAtributes Then
                        pFeature.Value(pFeature.Fields.FindField("DN")) = oDesagues.DN
                        pFeature.Value(pFeature.Fields.FindField("PN")) = oDesagues.PN
                    Else

                    End If


                    pFCursor.UpdateFeature(pFeature)
                End If
                pFeature = pFCursor.NextFeature
            Loop
            If Marshal.IsComObject(pFCursor) Then Marshal.FinalReleaseComObject(pFCursor)
            ' Inserts the items that no stored row matched; createDesagues has no handler of its
            ' own, so its errors land in the Catch below.
            createDesagues(lDesagues.FindAll(Function(o) o.AddToPlanta), aRed, oTabRamal)
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts one Desagues point per item for the given RED and ramal. It fills DN, PN and TIPO
    ''' along with the common position, ramal and tag fields, but does not write IDEstacion. Errors
    ''' propagate to the caller.
    ''' </summary>
    Public Sub createDesagues(ByVal lDesagues As List(Of cDesagues), ByVal aRed As String, ByVal oTabRamal As cTab_Ramals)

        Dim pFC As IFeatureClass = GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Desagues", True)
        Dim pFCursor As IFeatureCursor
        Dim pFeatureBuffer As IFeatureBuffer
        pFCursor = pFC.Insert(True)
        For Each oDesagues As cDesagues In lDesagues
            Dim pPoint As IPoint = New PointClass
            pPoint.X = oDesagues.X
            pPoint.Y = oDesagues.Y
            pFeatureBuffer = pFC.CreateFeatureBuffer
            pFeatureBuffer.Shape = pPoint
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("IDRamal")) = oTabRamal.IDRamal
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("Ramal")) = oTabRamal.NomRamal
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("X")) = oDesagues.X
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("Y")) = oDesagues.Y
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("Z")) = oDesagues.Z
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("pk")) = oDesagues.pK
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("RED")) = aRed
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("ID_PerfilPT")) = oDesagues.ID_PerfilPT
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("DN")) = oDesagues.DN
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("PN")) = oDesagues.PN
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("TIPO")) = oDesagues.Tipo
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("TAG")) = oDesagues.Tag
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("TAG_Obra")) = oDesagues.Tag_Obra
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("OBS")) = oDesagues.Obs
            pFeatureBuffer.Value(pFeatureBuffer.Fields.FindField("IDArc")) = oDesagues.IDArc
            pFCursor.InsertFeature(pFeatureBuffer)
        Next
        pFCursor.Flush()
        If Marshal.IsComObject(pFCursor) Then Marshal.FinalReleaseComObject(pFCursor)
    End Sub

    ''' <summary>
    ''' Splits lSec by IDRamal and calls the single-ramal SaveSeccionamentos overload for each ramal
    ''' in lTabTabRamal, including ramals with no matching elements. Elements whose IDRamal matches
    ''' none of the listed ramals are not passed on.
    ''' </summary>
    Public Sub SaveSeccionamentos(ByVal lSec As List(Of cSeccionament), ByVal aRed As String, ByVal lTabTabRamal As List(Of cTab_Ramals), ByVal bUpdateAtributes As Boolean)
        For Each oRamal As cTab_Ramals In lTabTabRamal
            Dim llEG As List(Of cSeccionament)
            llEG = lSec.FindAll(Function(o)
                                    Return o.IDRamal = oRamal.IDRamal
                                End Function)
            SaveSeccionamentos(llEG, aRed, oRamal, bUpdateAtributes)
        Next
    End Sub


End Class
