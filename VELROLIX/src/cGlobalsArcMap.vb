' Adds network-geometry helpers to cGlobalsArcMap. They build Z- and M-aware axis polylines and
' insert them into axis feature classes, copy station tags into equipment tables through workspace
' SQL, refresh coded-value domains from table values, and give zero Z values a placeholder. The
' branch-based overload first reads which branch ids already have an axis, then collects arc
' polylines for the other branches, merges each group into one path and inserts it with attributes
' from the branch table. Every insert cursor is buffered, so it is flushed before its COM object
' is released. Option Compare Text makes this file's string comparisons case-insensitive.
Option Compare Text

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Partial Public Class cGlobalsArcMap

    ''' <summary>
    ''' Builds one single-path polyline from the given points, in list order, and inserts it as a
    ''' new feature with no attribute values into the Ejes_ZM class of the geodatabase at
    ''' oGlobals.sGeoPath.
    ''' </summary>
    Public Sub CreateMissingEjesZM(listaPuntos As List(Of IPoint))

        ' Passing Type.Missing for the before and after arguments appends each point, and then the
        ' path, at the end of its collection.
        Dim ObjectOrMissing = Type.Missing

        Dim iPath As IPath
        iPath = New PathClass
        Dim iPtColl As IPointCollection = iPath
        For Each pto In listaPuntos
            iPtColl.AddPoint(pto, ObjectOrMissing, ObjectOrMissing)
        Next
        Dim iPoll As IPolyline
        iPoll = New PolylineClass
        Dim iGeomColl As IGeometryCollection
        Dim iGeom As IGeometry
        iGeomColl = iPoll
        iGeomColl.AddGeometry(iPath, ObjectOrMissing, ObjectOrMissing)
        ' iGeom, iGeomColl and iPoll all refer to the same polyline, so the Z and M awareness set
        ' below also applies to the shape written into the buffer.
        iGeom = iGeomColl
        Dim iZA As IZAware
        iZA = iPoll
        iZA.ZAware = True
        Dim iMA As IMAware
        iMA = iPoll
        iMA.MAware = True

        Dim oClase As IFeatureClass
        oClase = GetFClassFromGeoDataBase(oGlobals.sGeoPath, "Ejes_ZM", True)

        Dim oFBuff As IFeatureBuffer
        oFBuff = oClase.CreateFeatureBuffer
        oFBuff.Shape = iGeom

        Dim oFCursor As IFeatureCursor
        ' Insert(True) buffers inserts, so Flush is what writes the feature; releasing the cursor
        ' then frees the COM object without waiting for garbage collection.
        oFCursor = oClase.Insert(True)
        oFCursor.InsertFeature(oFBuff)
        oFCursor.Flush()
        If System.Runtime.InteropServices.Marshal.IsComObject(oFCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oFCursor)

    End Sub

    ''' <summary>
    ''' Creates axis features in oEjesMFClass for each branch of network aRed that has arcs of type
    ''' R in oArcFClass but no axis yet, then reports the result in a message box.
    ''' </summary>
    Public Sub CreateMissingEjesZM(aRed As String)
        Dim sRamalesCB As New HashSet(Of Integer)
        ' Doubles single quotes so the name fits inside an SQL literal, e.g. A'B becomes A''B.
        Dim sRedSql As String = Replace(aRed, "'", "''")

        Dim qf As New QueryFilter
        qf.WhereClause = "Red='" & sRedSql & "'"
        ' First pass: collects the ids of branches that already have an axis, so the second pass
        ' can leave them out.
        Dim fc As IFeatureCursor = Me.oEjesMFClass.Search(qf, False)
        Dim feat As IFeature = fc.NextFeature
        Try
            Dim idramal As Integer
            While Not feat Is Nothing

                idramal = CInt(feat.Value(feat.Fields.FindField("idRamal")))
                sRamalesCB.Add(idramal)
                feat = fc.NextFeature

            End While
            If System.Runtime.InteropServices.Marshal.IsComObject(fc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(fc)

            Dim sInstruccion As String

            Dim dicEjesRamales As New Dictionary(Of Integer, List(Of IPolyline))

            sInstruccion = "Red='" & sRedSql & "' and Tipus = 'R' and idramal<>-1"

            Dim qf2 As New QueryFilter
            qf2.WhereClause = sInstruccion
            ' A non-recycling cursor (False) gives each row its own feature object, which matters
            ' because shapes stay in the dictionary after the cursor moves on.
            fc = Me.oArcFClass.Search(qf2, False)

            feat = fc.NextFeature
            While Not feat Is Nothing
                Dim id As Integer = CInt(feat.Value(feat.Fields.FindField("idRamal")))
                ' Ids already in sRamalesCB are skipped, and the others group their polylines by
                ' id, e.g. new arcs with ids 3, 3 and 7 give two lists.
                If Not sRamalesCB.Contains(id) Then
                    'ho tractem
                    Dim poll As IPolyline = TryCast(feat.Shape, IPolyline)
                    If Not poll Is Nothing Then
                        If Not dicEjesRamales.ContainsKey(id) Then
                            dicEjesRamales(id) = New List(Of IPolyline)
                        End If
                        dicEjesRamales(id).Add(poll)
                    End If
                End If
                feat = fc.NextFeature
            End While
            If System.Runtime.InteropServices.Marshal.IsComObject(fc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(fc)

            ' timgs starts as Nothing, and VB string comparison treats Nothing as equal to "", so
            ' when nothing is inserted the exclamation message is shown.
            Dim timgs As String
            If dicEjesRamales.Count > 0 Then
                ' Each branch gets a fresh buffer, so no field keeps the value written for the
                ' previous branch.
                Dim iFBuffer2 As IFeatureBuffer = Me.oEjesMFClass.CreateFeatureBuffer
                Dim iFCursor2 As IFeatureCursor = Me.oEjesMFClass.Insert(True) 'ATENCIÓN ESRIGEOMETRYPOLYLINE
                For Each elem In dicEjesRamales
                    Dim nRamal As Integer = elem.Key

                    ' A key of -1 is skipped, and the query already excludes idramal -1.
                    If nRamal = -1 Then

                    Else
                        'sacamos toda la geoemtria del ramal
                        Dim LineList As List(Of IPolyline)
                        LineList = elem.Value
                        Dim esp = LineList(0).SpatialReference
                        Dim gmeCol As New List(Of IGeometry)
                        For Each li In LineList
                            gmeCol.Add(li)
                        Next

                        Dim unionPolyline As IGeometry

                        unionPolyline = Me.MergeGeometries(gmeCol) 'Aquí tenemos que el poliline es "MultuPart"

                        'nos aseguramos que no tenemos multipart
                        Dim iParts As IPointCollection4 = CType(unionPolyline, IPointCollection)

                        Dim pl_depu As IPolyline
                        Dim pp As IPointCollection4 = New ESRI.ArcGIS.Geometry.Polyline

                        ' Copies every vertex of the merged geometry into one new polyline point
                        ' collection, so all parts end up in a single path, with the last vertex
                        ' of one part joined to the first of the next, and Z and M reset to 0.
                        For j = 0 To iParts.PointCount - 1

                            Dim p As IPoint = New ESRI.ArcGIS.Geometry.Point
                            iParts.QueryPoint(j, p)
                            p.Z = 0
                            p.M = 0
                            pp.AddPoint(p, , )
                        Next
                        pl_depu = pp

                        Dim IZAwareTramo As IZAware = pl_depu
                        ' The new path is made Z- and M-aware, and each of its vertices carries Z
                        ' 0 and M 0 from the copy loop.
                        IZAwareTramo.ZAware = True
                        Dim IMAwareTramo As IMAware = pl_depu
                        IMAwareTramo.MAware = True

                        iFBuffer2 = Me.oEjesMFClass.CreateFeatureBuffer
                        iFBuffer2.Shape = pl_depu
                        iFBuffer2.Value(iFBuffer2.Fields.FindField("Red")) = aRed
                        iFBuffer2.Value(iFBuffer2.Fields.FindField("IDRamal")) = nRamal

                        ' The branch list for aRed is read from the database for each branch. The
                        ' matching row supplies clave_obra, Ramal, Contratista, Obra and Projecte,
                        ' and when no row matches, only Red and IDRamal are set.
                        Dim oTabRamal As New cTab_Ramals(oGlobals.sConnString)
                        Dim listRamales As List(Of cTab_Ramals) = oTabRamal.GetListOfRamlas(aRed)
                        oTabRamal.Dispose()

                        Dim oRamal As cTab_Ramals = listRamales.Find(Function(m) m.IDRamal = nRamal)

                        If Not oRamal Is Nothing Then
                            iFBuffer2.Value(iFBuffer2.Fields.FindField("clave_obra")) = oRamal.clave_obra
                            iFBuffer2.Value(iFBuffer2.Fields.FindField("Ramal")) = oRamal.NomRamal
                            iFBuffer2.Value(iFBuffer2.Fields.FindField("Contratista")) = oRamal.contratista
                            iFBuffer2.Value(iFBuffer2.Fields.FindField("Obra")) = oRamal.Obra
                            iFBuffer2.Value(iFBuffer2.Fields.FindField("Projecte")) = oRamal.Projecte
                        End If
                        iFCursor2.InsertFeature(iFBuffer2)
                        timgs += vbCrLf & "Idramal: " & nRamal
                    End If

                Next

                iFCursor2.Flush()
                If System.Runtime.InteropServices.Marshal.IsComObject(iFCursor2) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(iFCursor2)
            End If
            If timgs <> "" Then
                MsgBox("Creados los ejes_ZM de los ramales: " & timgs, vbInformation, "SIGOPRAM")
            Else
                MsgBox("No se ha creado ningún Eje_ZM", vbExclamation, "SIGOPRAM")
            End If
        Catch ex As Exception
            ' Any exception shows its stack trace and ends the method, so no summary of created
            ' branches appears in that case.
            MsgBox(ex.StackTrace, vbCritical)
        End Try

    End Sub

    ''' <summary>
    ''' Saves a single section by wrapping it in a one-item list and passing it, with the same
    ''' arguments, to SaveSeccionamentos.
    ''' </summary>
    Friend Sub SaveSeccionamento(ByVal oVsec2 As cSeccionament, ByVal red As String, ByVal oTabRamal As cTab_Ramals, bUpdateAtributes As Boolean)
        Dim l As List(Of cSeccionament) = New List(Of cSeccionament)
        l.Add(oVsec2)
        SaveSeccionamentos(l, red, oTabRamal, bUpdateAtributes)
    End Sub
    ''' <summary>
    ''' Copies TAG or TAG_OBRA from Estaciones into each of the four equipment tables, for rows
    ''' whose IDEstacion points to a station of network aRed. Any other campoTag value changes
    ''' nothing.
    ''' </summary>
    Friend Sub UpdateEquiposTAG(aRed As String, campoTag As String)
        Dim listEquipos As New List(Of String) From {"VENTOSAS", "DESAGUES", "SECCIONAMIENTOS", "ELEMENTOSGENERICOS"}
        Dim sRedSql As String = Replace(aRed, "'", "''")
        For Each item In listEquipos
            ' Under Option Compare Text this test matches campoTag regardless of case, e.g. "tag"
            ' selects the TAG branch.
            If UCase(campoTag = "TAG") Then
                ' Local database workspaces get the UPDATE ... INNER JOIN ... SET form and other
                ' workspaces the UPDATE ... SET ... FROM form, since the two SQL dialects write
                ' joined updates differently.
                If g_oGlobalsArcGis.oWorkspace.Type = esriWorkspaceType.esriLocalDatabaseWorkspace Then
                    g_oGlobalsArcGis.oWorkspace.ExecuteSQL("UPDATE " & item & " INNER JOIN Estaciones ON " & item & ".IDEstacion = Estaciones.ID SET " & item & ".TAG = Estaciones.TAG Where Estaciones.RED='" & sRedSql & "';")
                Else
                    g_oGlobalsArcGis.oWorkspace.ExecuteSQL("UPDATE " & item & " SET " & item & ".TAG = [Estaciones].[TAG] From " & item & ", Estaciones Where " & item & ".IDEstacion = Estaciones.ID and Estaciones.Red='" & sRedSql & "'")
                End If
            ElseIf UCase(campoTag = "TAG_OBRA") Then
                If g_oGlobalsArcGis.oWorkspace.Type = esriWorkspaceType.esriLocalDatabaseWorkspace Then
                    g_oGlobalsArcGis.oWorkspace.ExecuteSQL("UPDATE " & item & " INNER JOIN Estaciones ON " & item & ".IDEstacion = Estaciones.ID SET " & item & ".TAG_OBRA = Estaciones.TAG_OBRA Where Estaciones.RED='" & sRedSql & "';")
                Else
                    g_oGlobalsArcGis.oWorkspace.ExecuteSQL("UPDATE " & item & " SET " & item & ".TAG_OBRA = [Estaciones].[TAG_OBRA] From " & item & ", Estaciones Where " & item & ".IDEstacion = Estaciones.ID and Estaciones.Red='" & sRedSql & "'")
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds domain DOM_DN_FCP from the distinct sDNCuello values in the hydrant table, each
    ''' value serving as both code and description, then assigns the domain to field DN_CUELLO of
    ''' oHidFClass.
    ''' </summary>
    Friend Sub ActualizaDominio_DN_CUELLO()
        Dim oTabHID As New cTab_Hidrantes(oGlobals.sConnString)
        Dim listtoma As List(Of cTab_Hidrantes) = oTabHID.GetListOfTab_Hidrantes()
        oTabHID.Dispose()
        Dim dicCamp As New Dictionary(Of String, String)
        Dim clvalue As String
        For Each hid In listtoma
            clvalue = hid.sDNCuello
            ' Dictionary keys use the default case-sensitive comparer, which Option Compare Text
            ' does not affect, so values differing only in case become separate domain entries.
            If Not dicCamp.ContainsKey(clvalue) Then
                dicCamp.Add(clvalue, clvalue)
            End If
        Next

        UpdateDomain(g_oGlobalsArcGis.oWorkspace, "DOM_DN_FCP", dicCamp, 1)
        AssignDomainToField(g_oGlobalsArcGis.oHidFClass, "DOM_DN_FCP", "DN_CUELLO")

    End Sub
    ''' <summary>
    ''' Works like the hydrant routine, but reads DToma values from cTab_Tomas opened on
    ''' oGlobals.sGeoPath and assigns DOM_DN_TOMA to field DTOMA of oTomFclass.
    ''' </summary>
    Friend Sub ActualizaDominio_DN_TOMA()
        Dim oTabTomas As New cTab_Tomas(oGlobals.sGeoPath)
        Dim listtoma As List(Of cTab_Tomas) = oTabTomas.GetListOfTomas()
        Dim dicCamp As New Dictionary(Of String, String)
        Dim clvalue As String
        For Each toma In listtoma
            clvalue = toma.DToma
            If Not dicCamp.ContainsKey(clvalue) Then
                dicCamp.Add(clvalue, clvalue)
            End If
        Next
        UpdateDomain(g_oGlobalsArcGis.oWorkspace, "DOM_DN_TOMA", dicCamp, 1)
        AssignDomainToField(g_oGlobalsArcGis.oTomFclass, "DOM_DN_TOMA", "DTOMA")

    End Sub
    ''' <summary>
    ''' Gives zero Z values the placeholder 1 on Z-aware point-collection geometries. The input
    ''' object itself is changed and returned, and geometries that are null, not Z-aware or not
    ''' point collections come back untouched.
    ''' </summary>
    Public Function EnsureZValues(ByRef Ingeometry As IGeometry) As IGeometry
        If Ingeometry Is Nothing Then Return Ingeometry

        Dim outGeometry As IGeometry
        outGeometry = Ingeometry

        'Check if the geometry is ZAware and assign a simplified Z value when Z values are zero. 
        'Note: this logic should be consistent with where 2D to 2.5D editing tools are used. 
        'If a 2.5D workflow doesn't use the 2D to 2.5D editing tools (i.e. only the construction tools)
        'then Zs will be zero and no rendering benefits will be got. 
        If TypeOf outGeometry Is IZAware Then
            Dim zAware As IZAware
            zAware = outGeometry
            If Not zAware.ZAware Then Return outGeometry
            If TypeOf (outGeometry) Is IPointCollection Then
                Dim pointColl As IPointCollection
                pointColl = outGeometry
                Dim pointIndex As Integer
                For pointIndex = 0 To pointColl.PointCount - 1
                    Dim p As IPoint
                    ' UpdatePoint writes each changed point back into the collection, e.g. Z
                    ' values 0, 5, 0 become 1, 5, 1.
                    p = pointColl.Point(pointIndex)
                    'Assign an arbitrary Z value if Z is zero (an intermediate step in a data conversion process).
                    If p.Z = 0 Then
                        p.Z = 1
                        pointColl.UpdatePoint(pointIndex, p)
                    End If
                Next
            End If

        End If

        Return outGeometry
    End Function


End Class
