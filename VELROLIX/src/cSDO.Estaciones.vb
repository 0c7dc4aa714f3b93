' Copies the project's stations into the Estaciones_SDO feature class of the workspace oSDOFWS,
' then builds drainage (DES), generic (GEN) and ventosa records from those stations and writes
' them to Desagues_SDO, Genericas_SDO and Ventosas_SDO. Each region pairs a builder, which turns
' in-memory objects into cSdo_* records, with an appender, which writes those records through a
' buffered ArcObjects insert cursor. The station builder stores its result in the shared field
' lSdo_Estaciones, and the drainage, generic and ventosa exports read that field, so the station
' export must run first. The station, drainage and generic builders keep only records whose
' tag_obra is in lSelectedTAGs_Obra, or every record when that selection is empty. Option Compare
' Text makes the string comparisons with = below case-insensitive, including the "SI", "DES" and
' "GEN" checks.
Option Compare Text
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Partial Public Class cSDO

#Region "SDO STATIONS"
    ''' <summary>
    ''' Entry point for the station export: it optionally assigns GUIDs, builds the station records
    ''' (which also fills lSdo_Estaciones for the later exports) and appends them to Estaciones_SDO.
    ''' The call below passes a List, so overload resolution picks the list-writing
    ''' appendFClass_Estaciones_SDO rather than this Boolean one.
    ''' </summary>
    Private Sub appendFClass_Estaciones_SDO(asignaGUIDS As Boolean)
        If asignaGUIDS Then g_oGlobalsArcGis.asignaGUIDs("Estaciones", Red)        'forcem el creado de GUID per a les estacions del projecte seleccionat
        Dim lSdoEstaciones As List(Of cSdo_Estaciones) = createList_SDO_Estaciones()

        ' The message appears only when the builder returns Nothing. An empty list still goes to
        ' the appender, which then opens the class and flushes no rows.
        If lSdoEstaciones Is Nothing Then
            MsgBox("Error creando PPIs de Arquetas de Distribución", MsgBoxStyle.Critical, "SIGOPRAM")
        Else
            ' lSdo_Estaciones is already set by this point, so the drainage, generic and ventosa
            ' exports have their input even if this write fails.
            appendFClass_Estaciones_SDO(lSdoEstaciones)
        End If
    End Sub

    ''' <summary>
    ''' Reloads the stations for network oProjecte.sRED and maps each selected one to a
    ''' cSdo_Estaciones record. It both returns the list and stores it in lSdo_Estaciones.
    ''' clave_obra and Ramal_explotacio come from helpers keyed by IDRamal, publicar comes from
    ''' SetPublica, and the other fields are copied as they are.
    ''' </summary>
    Private Function createList_SDO_Estaciones() As List(Of cSdo_Estaciones)
        ' The result of this call is not used directly; its side effect fills
        ' oProjecte.lEstaciones, which the next line reads. Without this call the loop would read
        ' whatever that list held before.
        oProjecte.Get_ListaEstaciones(oProjecte.sRED)
        Dim lEstaciones As List(Of cEstaciones) = oProjecte.lEstaciones
        Dim lSdoEstaciones As New List(Of cSdo_Estaciones)
        Dim sdoEstacion As cSdo_Estaciones = Nothing

        For Each cEstacio As cEstaciones In lEstaciones
            sdoEstacion = Nothing
            ' Selection rule: when lSelectedTAGs_Obra is empty every station passes; otherwise
            ' only stations whose tag_obra is in it pass. Example: with a selection of {"T1"}, a
            ' station tagged T1 is kept and one tagged T2 is dropped. Count is read on both sides
            ' of the Or, so lSelectedTAGs_Obra must not be Nothing.
            If (lSelectedTAGs_Obra.Count > 0 AndAlso lSelectedTAGs_Obra.Contains(cEstacio.tag_obra)) Or lSelectedTAGs_Obra.Count = 0 Then
                sdoEstacion = New cSdo_Estaciones
                sdoEstacion.shape = cEstacio.Shape
                sdoEstacion.sguidestacio = cEstacio.sguid
                sdoEstacion.ID = cEstacio.ID
                sdoEstacion.tag = cEstacio.tag
                sdoEstacion.tag_obra = cEstacio.tag_obra
                sdoEstacion.clave_obra = getClave_Obra(cEstacio.IDRamal)
                sdoEstacion.IDRamal = cEstacio.IDRamal
                sdoEstacion.pk = cEstacio.pk
                sdoEstacion.red = cEstacio.Red
                sdoEstacion.Ramal = cEstacio.Ramal
                ' Only the element at index 1 of GetNomRamal's result for this branch is kept.
                sdoEstacion.Ramal_explotacio = GetNomRamal(cEstacio.IDRamal)(1)
                sdoEstacion.IDFuncion = cEstacio.IDFuncion
                sdoEstacion.NEquips = cEstacio.NEquips
                ' publicar is computed here from the branch, the chainage and
                ' TipoSDOElement.Estaciones. The drainage and generic builders copy it from this
                ' record and do not recompute it.
                sdoEstacion.publicar = SetPublica(sdoEstacion.IDRamal, sdoEstacion.pk, TipoSDOElement.Estaciones)
                sdoEstacion.contratista = cEstacio.contratista
                sdoEstacion.projecte = cEstacio.projecte
                sdoEstacion.obra = cEstacio.obra
                ' executat is always SI or NO. Under Option Compare Text an obra of "si" or "SI"
                ' gives SI, while Nothing, an empty string or any other text gives NO.
                sdoEstacion.executat = If(cEstacio.obra = "SI", "SI", "NO")
                lSdoEstaciones.Add(sdoEstacion)
            End If
        Next

        ' Kept in the shared field so the drainage, generic and ventosa exports build from the
        ' same filtered stations without reloading them.
        lSdo_Estaciones = lSdoEstaciones
        Return lSdoEstaciones
    End Function

    ''' <summary>
    ''' Writes each record as one new feature of Estaciones_SDO, in list order. Any exception is
    ''' shown in a message box and not rethrown, so the caller cannot tell a failed or partial write
    ''' from a successful one.
    ''' </summary>
    Sub appendFClass_Estaciones_SDO(lsdoEstaciones As List(Of cSdo_Estaciones))
        Dim oSDOFC As IFeatureClass = Nothing
        Dim oSDOFB As IFeatureBuffer
        Dim oSDOFCur As IFeatureCursor = Nothing
        Dim sdoEstacion As cSdo_Estaciones = Nothing
        Try
            ' Opened by name from oSDOFWS, which must already hold an open workspace. A missing
            ' class or a workspace of Nothing raises an exception that ends in the Catch.
            oSDOFC = oSDOFWS.OpenFeatureClass("Estaciones_SDO")
            ' The name-to-index map is built once per class and reused for every field lookup on
            ' every row.
            Dim fIxDic = GetFieldIndexDictionary(oSDOFC, "*", True)
            ' A single feature buffer is reused for all rows. Each pass overwrites the shape and
            ' every field the loop sets, so a field assigned only for some rows would carry the
            ' previous row's value into the next.
            oSDOFB = oSDOFC.CreateFeatureBuffer
            ' Insert(True) asks for a buffered insert cursor, so inserted rows can stay in memory
            ' until the Flush after the loop.
            oSDOFCur = oSDOFC.Insert(True)

            For Each sdoEstacion In lsdoEstaciones
                oSDOFB.Shape = sdoEstacion.shape

                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "sguidestacio", "")) = sdoEstacion.sguidestacio
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "id", "")) = sdoEstacion.ID
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "ramal", "")) = sdoEstacion.Ramal
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "ramal_explotacio", "")) = sdoEstacion.Ramal_explotacio
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "idramal", "")) = sdoEstacion.IDRamal
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "red", "")) = sdoEstacion.red
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "clave_obra", "")) = sdoEstacion.clave_obra
                ' pk is rounded to three decimals before it is stored, using .NET's default
                ' to-even rule at exact midpoints; for example, 1234.56789 becomes 1234.568. The
                ' in-memory records keep the unrounded value, and the drainage lookup matches on
                ' that unrounded value.
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "pk", "")) = Math.Round(sdoEstacion.pk, 3)
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "tag", "")) = sdoEstacion.tag
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "tag_Obra", "")) = sdoEstacion.tag_obra
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "IDFuncion", "")) = sdoEstacion.IDFuncion
                ' fecha_import is the local time at which each row is buffered, so rows from one
                ' run can differ by however long the loop takes.
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "fecha_import", "")) = Now
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "publicar", "")) = sdoEstacion.publicar
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "NEquips", "")) = sdoEstacion.NEquips
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "contratista", "")) = sdoEstacion.contratista
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "projecte", "")) = sdoEstacion.projecte
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "obra", "")) = sdoEstacion.obra

                ' These three phase fields get fixed values on every station row. None of the
                ' drainage, generic or ventosa appenders sets them.
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "fase", "")) = 0
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "fase123", "")) = 1
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "fase_obra", "")) = 0

                ' Copies the buffer's current values into a new feature; the buffer stays ready to
                ' be refilled for the next record.
                oSDOFCur.InsertFeature(oSDOFB)
            Next
            ' Flush writes any rows the buffered cursor still holds. It is reached only when the
            ' whole loop finishes without an exception.
            oSDOFCur.Flush()

            ' Releases the feature class and the cursor once writing is done. The Catch repeats
            ' the same two guarded releases, so they run on both the success path and the failure
            ' path.
            If oSDOFC IsNot Nothing AndAlso Marshal.IsComObject(oSDOFC) Then Marshal.FinalReleaseComObject(oSDOFC)
            If oSDOFCur IsNot Nothing AndAlso Marshal.IsComObject(oSDOFCur) Then Marshal.FinalReleaseComObject(oSDOFCur)
        Catch ex As Exception
            ' Shows the error text and stack trace, then releases the same COM objects. Nothing is
            ' rethrown, and no value signals the failure to the caller.
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
            If oSDOFC IsNot Nothing AndAlso Marshal.IsComObject(oSDOFC) Then Marshal.FinalReleaseComObject(oSDOFC)
            If oSDOFCur IsNot Nothing AndAlso Marshal.IsComObject(oSDOFCur) Then Marshal.FinalReleaseComObject(oSDOFCur)
        End Try
    End Sub
#End Region

#Region "SDO DESAGUES"
    ''' <summary>
    ''' Builds drainage records from Me.lSdo_Estaciones and appends them to Desagues_SDO. That field
    ''' is filled only by the station builder, so the station export must run earlier on this same
    ''' object; if the field is still Nothing, the builder's For Each throws.
    ''' </summary>
    Private Sub appendFClass_Desagues_SDO()
        Dim lSdoDesagues As List(Of cSdo_Desagues) = createList_SDO_Desagues(Me.lSdo_Estaciones)
        If lSdoDesagues Is Nothing Then
            MsgBox("Error creando SDO As-Built Desagues!", MsgBoxStyle.Critical, "SIGOPRAM")
        Else
            appendFClass_Desagues_SDO(lSdoDesagues)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same buffered-insert pattern as the station appender, writing to Desagues_SDO. Each
    ''' row is tied to its station through sguidestacio and idEstacion, and no phase fields are
    ''' written.
    ''' </summary>
    Sub appendFClass_Desagues_SDO(lsdoDesagues As List(Of cSdo_Desagues))
        Dim oSDOFC As IFeatureClass = Nothing
        Dim oSDOFB As IFeatureBuffer
        Dim oSDOFCur As IFeatureCursor = Nothing
        Try
            oSDOFC = oSDOFWS.OpenFeatureClass("Desagues_SDO")
            Dim fIxDic = GetFieldIndexDictionary(oSDOFC, "*", True)
            oSDOFB = oSDOFC.CreateFeatureBuffer
            oSDOFCur = oSDOFC.Insert(True)

            For Each sdoDesague As cSdo_Desagues In lsdoDesagues
                oSDOFB.Shape = sdoDesague.shape

                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "ramal", "")) = sdoDesague.Ramal
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "ramal_explotacio", "")) = sdoDesague.Ramal_explotacio
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "idramal", "")) = sdoDesague.IDRamal
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "red", "")) = sdoDesague.red
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "clave_obra", "")) = sdoDesague.clave_obra
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "pk", "")) = Math.Round(sdoDesague.pk, 3)
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "tag", "")) = sdoDesague.tag
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "tag_Obra", "")) = sdoDesague.tag_obra
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "fecha_import", "")) = Now
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "publicar", "")) = sdoDesague.publicar
                ' In this appender, obs is the only value passed through LimpiarCadena, with 50 as
                ' its second argument; every other field is written as it is.
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "obs", "")) = LimpiarCadena(sdoDesague.obs, 50)
                ' For stations that had no match in GetEquipsDesagues, these equipment fields hold
                ' whatever a new cSdo_Desagues starts with.
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vc_fab", "")) = sdoDesague.vc_fab
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vc_dn", "")) = sdoDesague.vc_dn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vc_indica", "")) = sdoDesague.vc_indica
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vc_pn", "")) = sdoDesague.vc_pn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "car", "")) = sdoDesague.car
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "car_dn", "")) = sdoDesague.car_dn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "car_fab", "")) = sdoDesague.car_fab
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "rac", "")) = sdoDesague.rac
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "rac_dn", "")) = sdoDesague.rac_dn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "rac_fab", "")) = sdoDesague.rac_fab
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "contratista", "")) = sdoDesague.contratista
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "sguidestacio", "")) = sdoDesague.sguidestacio
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "idEstacion", "")) = sdoDesague.idEstacion

                oSDOFCur.InsertFeature(oSDOFB)
            Next
            oSDOFCur.Flush()

            If oSDOFC IsNot Nothing AndAlso Marshal.IsComObject(oSDOFC) Then Marshal.FinalReleaseComObject(oSDOFC)
            If oSDOFCur IsNot Nothing AndAlso Marshal.IsComObject(oSDOFCur) Then Marshal.FinalReleaseComObject(oSDOFCur)
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
            If oSDOFC IsNot Nothing AndAlso Marshal.IsComObject(oSDOFC) Then Marshal.FinalReleaseComObject(oSDOFC)
            If oSDOFCur IsNot Nothing AndAlso Marshal.IsComObject(oSDOFCur) Then Marshal.FinalReleaseComObject(oSDOFCur)
        End Try
    End Sub

    ''' <summary>
    ''' Turns each selected station whose IDFuncion is DES into a drainage record. The station's
    ''' attributes are copied, then equipment details are merged from GetEquipsDesagues by matching
    ''' network, branch, chainage and tag. Stations with any other function are skipped, and an
    ''' empty input gives an empty list.
    ''' </summary>
    Private Function createList_SDO_Desagues(lSdoEstaciones As List(Of cSdo_Estaciones)) As List(Of cSdo_Desagues)
        'para obtener los datos de arquetas de desague necesitamos los equipos
        Dim lSdoDesagues As New List(Of cSdo_Desagues)
        ' Loaded once, before the loop, so every station is matched against the same list. Its
        ' entries supply the equipment fields and obs_equip used in the merge.
        Dim lArjDesagues As List(Of cSdo_Desagues) = GetEquipsDesagues()
        Dim arjEstacion As cSdo_Desagues = Nothing
        For Each SdoEstacion As cSdo_Estaciones In lSdoEstaciones
            ' This is the same selection rule as in the station builder. The input already passed
            ' that rule when it was built, so this check only drops stations if lSelectedTAGs_Obra
            ' has changed since then.
            If (lSelectedTAGs_Obra.Count > 0 AndAlso lSelectedTAGs_Obra.Contains(SdoEstacion.tag_obra)) Or lSelectedTAGs_Obra.Count = 0 Then
                ' A new record is created for every selected station, but only DES stations are
                ' filled in and added to the result.
                arjEstacion = New cSdo_Desagues
                ' Under Option Compare Text, "des" and "Des" also match.
                If SdoEstacion.IDFuncion = "DES" Then
                    arjEstacion.shape = SdoEstacion.shape
                    arjEstacion.sguidestacio = SdoEstacion.sguidestacio
                    arjEstacion.tag = SdoEstacion.tag
                    arjEstacion.tag_obra = SdoEstacion.tag_obra
                    arjEstacion.clave_obra = SdoEstacion.clave_obra
                    arjEstacion.IDRamal = SdoEstacion.IDRamal
                    arjEstacion.pk = SdoEstacion.pk
                    arjEstacion.red = SdoEstacion.red
                    arjEstacion.Ramal = SdoEstacion.Ramal
                    arjEstacion.Ramal_explotacio = SdoEstacion.Ramal_explotacio
                    arjEstacion.IDFuncion = SdoEstacion.IDFuncion
                    arjEstacion.NEquips = SdoEstacion.NEquips
                    arjEstacion.publicar = SdoEstacion.publicar
                    arjEstacion.contratista = SdoEstacion.contratista
                    arjEstacion.projecte = SdoEstacion.projecte
                    arjEstacion.obra = SdoEstacion.obra

                    ' idEstacion carries the ID of the station this drainage record came from,
                    ' alongside its GUID in sguidestacio.
                    arjEstacion.idEstacion = SdoEstacion.ID

                    ' Find returns the first equipment entry that is equal on all four keys, or
                    ' Nothing if none is. pk is compared unrounded: a station at 1234.5678 does
                    ' not match equipment at 1234.568, even though both are stored as 1234.568. If
                    ' several entries share the same keys, only the first in list order is used.
                    Dim arjGet As cSdo_Desagues = lArjDesagues.Find(Function(k) k.red = arjEstacion.red AndAlso k.IDRamal = arjEstacion.IDRamal AndAlso k.pk = arjEstacion.pk AndAlso k.tag = arjEstacion.tag)
                    ' With no match, the equipment fields and obs keep the initial values of a new
                    ' cSdo_Desagues, and the record is still added.
                    If arjGet IsNot Nothing Then
                        arjEstacion.vc_fab = arjGet.vc_fab
                        arjEstacion.vc_dn = arjGet.vc_dn
                        arjEstacion.vc_pn = arjGet.vc_pn
                        arjEstacion.vc_indica = arjGet.vc_indica

                        arjEstacion.car = arjGet.car
                        arjEstacion.car_fab = arjGet.car_fab
                        arjEstacion.car_dn = arjGet.car_dn
                        arjEstacion.car_pn = arjGet.car_pn

                        arjEstacion.rac = arjGet.rac
                        arjEstacion.rac_fab = arjGet.rac_fab
                        arjEstacion.rac_dn = arjGet.rac_dn

                        arjEstacion.obs = arjGet.obs_equip
                    End If

                    ' Each DES station yields exactly one record, whether or not it had a matching
                    ' equipment entry.
                    lSdoDesagues.Add(arjEstacion)

                End If
            End If
        Next
        Return lSdoDesagues
    End Function
#End Region

#Region "SDO GENERICAS"
    ''' <summary>
    ''' Builds generic-station records from Me.lSdo_Estaciones and appends them to Genericas_SDO.
    ''' Like the drainage export, it depends on the station export having filled that field first.
    ''' </summary>
    Private Sub appendFClass_Genericas_SDO()
        Dim lSdoGenericas As List(Of cSdo_Genericas) = createList_SDO_Genericas(Me.lSdo_Estaciones)

        If lSdoGenericas Is Nothing Then
            MsgBox("Error creando SDO As-Built Genericas!", MsgBoxStyle.Critical, "SIGOPRAM")
        Else
            appendFClass_Genericas_SDO(lSdoGenericas)
        End If
    End Sub

    ''' <summary>
    ''' Inserts generic records into Genericas_SDO with the same single reused buffer, single Flush
    ''' and COM release on both paths as the other appenders.
    ''' </summary>
    Sub appendFClass_Genericas_SDO(lsdoGenericas As List(Of cSdo_Genericas))
        Dim oSDOFC As IFeatureClass = Nothing
        Dim oSDOFB As IFeatureBuffer
        Dim oSDOFCur As IFeatureCursor = Nothing
        Try
            oSDOFC = oSDOFWS.OpenFeatureClass("Genericas_SDO")
            Dim fIxDic = GetFieldIndexDictionary(oSDOFC, "*", True)
            oSDOFB = oSDOFC.CreateFeatureBuffer
            oSDOFCur = oSDOFC.Insert(True)

            For Each sdoGenerica As cSdo_Genericas In lsdoGenericas
                oSDOFB.Shape = sdoGenerica.shape

                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "ramal", "")) = sdoGenerica.Ramal
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "ramal_explotacio", "")) = sdoGenerica.Ramal_explotacio
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "idramal", "")) = sdoGenerica.IDRamal
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "red", "")) = sdoGenerica.red
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "clave_obra", "")) = sdoGenerica.clave_obra
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "pk", "")) = Math.Round(sdoGenerica.pk, 3)
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "tag", "")) = sdoGenerica.tag
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "tag_Obra", "")) = sdoGenerica.tag_obra
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "fecha_import", "")) = Now
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "publicar", "")) = sdoGenerica.publicar
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "obs", "")) = LimpiarCadena(sdoGenerica.obs, 50)
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "contratista", "")) = sdoGenerica.contratista
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "projecte", "")) = sdoGenerica.projecte
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "obra", "")) = sdoGenerica.obra
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "sguidestacio", "")) = sdoGenerica.sguidestacio
                ' createList_SDO_Genericas assigns none of vc, carr, vv, des, vrp, fil or obs, so
                ' for records from that builder these fields carry the initial values of
                ' cSdo_Genericas.
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vc", "")) = sdoGenerica.vc
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "carr", "")) = sdoGenerica.carr
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vv", "")) = sdoGenerica.vv
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "des", "")) = sdoGenerica.des
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vrp", "")) = sdoGenerica.vrp
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "fil", "")) = sdoGenerica.fil
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "idEstacion", "")) = sdoGenerica.idEstacion

                oSDOFCur.InsertFeature(oSDOFB)
            Next
            oSDOFCur.Flush()

            If oSDOFC IsNot Nothing AndAlso Marshal.IsComObject(oSDOFC) Then Marshal.FinalReleaseComObject(oSDOFC)
            If oSDOFCur IsNot Nothing AndAlso Marshal.IsComObject(oSDOFCur) Then Marshal.FinalReleaseComObject(oSDOFCur)
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
            If oSDOFC IsNot Nothing AndAlso Marshal.IsComObject(oSDOFC) Then Marshal.FinalReleaseComObject(oSDOFC)
            If oSDOFCur IsNot Nothing AndAlso Marshal.IsComObject(oSDOFCur) Then Marshal.FinalReleaseComObject(oSDOFCur)
        End Try
    End Sub

    ''' <summary>
    ''' Turns each selected station whose IDFuncion is GEN, compared case-insensitively, into a
    ''' generic record with the station's location, identifiers and publicar flag. Unlike the
    ''' drainage builder, it merges no equipment data and does not copy IDFuncion.
    ''' </summary>
    Private Function createList_SDO_Genericas(lSdoEstaciones As List(Of cSdo_Estaciones)) As List(Of cSdo_Genericas)
        Dim lSdoGenericas As New List(Of cSdo_Genericas)
        Dim arjEstacion As cSdo_Genericas = Nothing
        For Each SdoEstacion As cSdo_Estaciones In lSdoEstaciones
            ' Re-applies the tag_obra selection to stations that already passed it when
            ' lSdo_Estaciones was built.
            If (lSelectedTAGs_Obra.Count > 0 AndAlso lSelectedTAGs_Obra.Contains(SdoEstacion.tag_obra)) Or lSelectedTAGs_Obra.Count = 0 Then
                arjEstacion = New cSdo_Genericas
                If SdoEstacion.IDFuncion = "GEN" Then
                    arjEstacion.shape = SdoEstacion.shape
                    arjEstacion.sguidestacio = SdoEstacion.sguidestacio
                    arjEstacion.tag = SdoEstacion.tag
                    arjEstacion.tag_obra = SdoEstacion.tag_obra
                    arjEstacion.clave_obra = SdoEstacion.clave_obra
                    arjEstacion.IDRamal = SdoEstacion.IDRamal
                    arjEstacion.pk = SdoEstacion.pk
                    arjEstacion.red = SdoEstacion.red
                    arjEstacion.Ramal = SdoEstacion.Ramal
                    arjEstacion.Ramal_explotacio = SdoEstacion.Ramal_explotacio
                    arjEstacion.NEquips = SdoEstacion.NEquips
                    arjEstacion.publicar = SdoEstacion.publicar
                    arjEstacion.contratista = SdoEstacion.contratista
                    arjEstacion.projecte = SdoEstacion.projecte
                    arjEstacion.obra = SdoEstacion.obra

                    ' Stores the station ID so the generic row can be traced to its station as
                    ' well as through sguidestacio.
                    arjEstacion.idEstacion = SdoEstacion.ID
                    lSdoGenericas.Add(arjEstacion)
                End If
            End If
        Next
        Return lSdoGenericas
    End Function
#End Region

#Region "SDO VENTOSAS"
    ''' <summary>
    ''' Builds ventosa records from Me.lSdo_Estaciones through createList_SDO_Ventosas and appends
    ''' them to Ventosas_SDO. The station export must have run first so that this field is filled.
    ''' </summary>
    Private Sub appendFClass_Ventosas_SDO()
        Dim lSdosVentosas As List(Of cSdo_Ventosas) = createList_SDO_Ventosas(Me.lSdo_Estaciones)

        If lSdosVentosas Is Nothing Then
            MsgBox("Error creando SDO As-Built Desagues!", MsgBoxStyle.Critical, "SIGOPRAM")
        Else
            appendFClass_Ventosas_SDO(lSdosVentosas)
        End If
    End Sub

    ''' <summary>
    ''' Inserts ventosa records into Ventosas_SDO using the same buffered pattern as the other
    ''' appenders. Besides the shared location and station-link fields, each row carries groups of
    ''' fields for suffixes 1 to 3 and a set of des_ fields.
    ''' </summary>
    Sub appendFClass_Ventosas_SDO(lsdo As List(Of cSdo_Ventosas))
        Dim oSDOFC As IFeatureClass = Nothing
        Dim oSDOFB As IFeatureBuffer
        Dim oSDOFCur As IFeatureCursor = Nothing
        Try
            oSDOFC = oSDOFWS.OpenFeatureClass("Ventosas_SDO")
            Dim fIxDic = GetFieldIndexDictionary(oSDOFC, "*", True)
            oSDOFB = oSDOFC.CreateFeatureBuffer
            oSDOFCur = oSDOFC.Insert(True)

            For Each sdoVentosa As cSdo_Ventosas In lsdo
                oSDOFB.Shape = sdoVentosa.shape

                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "ramal", "")) = sdoVentosa.Ramal
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "ramal_explotacio", "")) = sdoVentosa.Ramal_explotacio
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "idramal", "")) = sdoVentosa.IDRamal
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "red", "")) = sdoVentosa.red
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "clave_obra", "")) = sdoVentosa.clave_obra
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "pk", "")) = Math.Round(sdoVentosa.pk, 3)
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "tag", "")) = sdoVentosa.tag
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "tag_Obra", "")) = sdoVentosa.tag_obra
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "fecha_import", "")) = Now
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "publicar", "")) = sdoVentosa.publicar
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "obs", "")) = LimpiarCadena(sdoVentosa.obs, 50)
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "contratista", "")) = sdoVentosa.contratista
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "projecte", "")) = sdoVentosa.projecte
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "obra", "")) = sdoVentosa.obra
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "sguidestacio", "")) = sdoVentosa.sguidestacio
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "idEstacion", "")) = sdoVentosa.idEstacion
                ' The groups for suffixes 1, 2 and 3 follow the same pattern. Any field added here
                ' must exist under exactly this name both in cSdo_Ventosas and in Ventosas_SDO's
                ' field map.
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vv1_fab", "")) = sdoVentosa.vv1_fab
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vv1_sp", "")) = sdoVentosa.vv1_sp
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vv1_dn", "")) = sdoVentosa.vv1_dn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vv1_pn", "")) = sdoVentosa.vv1_pn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vtall_tipo", "")) = sdoVentosa.vtall_tipo
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vtall_fab", "")) = sdoVentosa.vtall_fab
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vtall_dn", "")) = sdoVentosa.vtall_dn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vtall_pn", "")) = sdoVentosa.vtall_pn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vc_indica", "")) = sdoVentosa.vc_indica
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vv2", "")) = sdoVentosa.vv2
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vv2_fab", "")) = sdoVentosa.vv2_fab
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vv2_sp", "")) = sdoVentosa.vv2_sp
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vv2_dn", "")) = sdoVentosa.vv2_dn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vv2_pn", "")) = sdoVentosa.vv2_pn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vtall2_tipo", "")) = sdoVentosa.vtall2_tipo
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vtall2_fab", "")) = sdoVentosa.vtall2_fab
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vtall2_dn", "")) = sdoVentosa.vtall2_dn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vtall2_pn", "")) = sdoVentosa.vtall2_pn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vc2_indica", "")) = sdoVentosa.vc2_indica
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vv3", "")) = sdoVentosa.vv3
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vv3_fab", "")) = sdoVentosa.vv3_fab
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vv3_sp", "")) = sdoVentosa.vv3_sp
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vv3_dn", "")) = sdoVentosa.vv3_dn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vv3_pn", "")) = sdoVentosa.vv3_pn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vtall3_tipo", "")) = sdoVentosa.vtall3_tipo
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vtall3_fab", "")) = sdoVentosa.vtall3_fab
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vtall3_dn", "")) = sdoVentosa.vtall3_dn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vtall3_pn", "")) = sdoVentosa.vtall3_pn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "vc3_indica", "")) = sdoVentosa.vc3_indica
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "bh", "")) = sdoVentosa.bh
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "des", "")) = sdoVentosa.des
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "des_vc_fab", "")) = sdoVentosa.des_vc_fab
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "des_vc_dn", "")) = sdoVentosa.des_vc_dn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "des_vc_pn", "")) = sdoVentosa.des_vc_pn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "des_vc_indica", "")) = sdoVentosa.des_vc_indica
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "des_car", "")) = sdoVentosa.des_car
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "des_car_fab", "")) = sdoVentosa.des_car_fab
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "des_car_dn", "")) = sdoVentosa.des_car_dn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "des_car_pn", "")) = sdoVentosa.des_car_pn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "des_rac", "")) = sdoVentosa.des_rac
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "des_rac_fab", "")) = sdoVentosa.des_rac_fab
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "des_rac_dn", "")) = sdoVentosa.des_rac_dn
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "pcat", "")) = sdoVentosa.pcat
                oSDOFB.Value(GetFieldIndexOrThrow(fIxDic, "rconf", "")) = sdoVentosa.rconf

                oSDOFCur.InsertFeature(oSDOFB)
            Next
            ' Sends the buffered ventosa rows. This is skipped if any row raised, in which case
            ' the Catch releases the cursor instead.
            oSDOFCur.Flush()

            If oSDOFC IsNot Nothing AndAlso Marshal.IsComObject(oSDOFC) Then Marshal.FinalReleaseComObject(oSDOFC)
            If oSDOFCur IsNot Nothing AndAlso Marshal.IsComObject(oSDOFCur) Then Marshal.FinalReleaseComObject(oSDOFCur)
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
            If oSDOFC IsNot Nothing AndAlso Marshal.IsComObject(oSDOFC) Then Marshal.FinalReleaseComObject(oSDOFC)
            If oSDOFCur IsNot Nothing AndAlso Marshal.IsComObject(oSDOFCur) Then Marshal.FinalReleaseComObject(oSDOFCur)
        End Try
    End Sub


#End Region

End Class
