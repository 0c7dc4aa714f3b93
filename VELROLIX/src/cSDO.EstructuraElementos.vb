' Brings four feature classes of the SDO geodatabase up to an expected set of attribute fields,
' and creates a class from a template copy when it cannot be opened. Each of the four private
' functions follows the same path. It opens the class by name through oSDOFWS, probes each
' expected field with FindField and adds only the missing ones through MODGIS_F.AddField, then
' releases the COM reference. When the open fails, the Catch block runs the
' FeatureClassToFeatureClass geoprocess through g_oGlobalsArcGis, reading the template under
' oProjecte.oGlobals.sDatosPath and writing into sPathSDOgdb. False comes back only when the class
' was opened and a later step threw; none of the functions calls another.
Imports ESRI.ArcGIS.Geodatabase

Partial Public Class cSDO
    ''' <summary>
    ''' Checks Genericas_SDO for six fields. There are three outcomes: every missing field is added
    ''' and True is returned; the class cannot be opened, so the template is copied and True is
    ''' returned; or the class opens but a later step throws, so it is released and False is
    ''' returned. Calling it again is harmless, because each field is added only when FindField does
    ''' not find it.
    ''' </summary>
    Private Function checkSDOStructureGenericas() As Boolean
        ' Stays Nothing until OpenFeatureClass returns. In the Catch block a Nothing value
        ' therefore marks a failed open, while a set value marks a failure that came after the
        ' open.
        Dim oFc As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        ' If OpenFeatureClass returns Nothing instead of throwing, the first FindField call throws
        ' a NullReferenceException. That lands in the same Catch with oFc still Nothing, so both
        ' kinds of open failure take the template-copy path.
        Try
            'Recuperamos la clase
            oFc = oSDOFWS.OpenFeatureClass("Genericas_SDO")
            ' FindField returns the field index, or -1 when no field has that name, so only the
            ' name is compared and an existing idEstacion of another type or length is left
            ' untouched. For example, a class that already has every field except tag_obra gets
            ' exactly one AddField call, and nothing else in it changes.
            If oFc.FindField("idEstacion") = -1 Then
                ' Numeric fields are given length 0; only the string fields below get a real
                ' length. esriFieldTypeInteger is a 32-bit integer, unlike the 16-bit
                ' esriFieldTypeSmallInteger used for most numeric fields in the other functions.
                MODGIS_F.AddField(oFc, "idEstacion", esriFieldType.esriFieldTypeInteger, 0, Nothing, Nothing) 'ID_ESTACION
            End If
            If oFc.FindField("tag") = -1 Then
                ' Adds a string field of up to 7 characters. Changing this number affects only
                ' classes that do not yet have the field, because an existing tag keeps its old
                ' length: the check above looks at the name alone.
                MODGIS_F.AddField(oFc, "tag", esriFieldType.esriFieldTypeString, 7, Nothing, Nothing) 'tag
            End If
            If oFc.FindField("tag_obra") = -1 Then
                ' Uses the same 7-character length as tag. The Hidrantes_SDO and Desagues_SDO
                ' checks also create tag_obra with this length.
                MODGIS_F.AddField(oFc, "tag_obra", esriFieldType.esriFieldTypeString, 7, Nothing, Nothing) 'tag_obra
            End If
            If oFc.FindField("projecte") = -1 Then
                ' projecte, obra and executat close the list in all four functions, each time as
                ' two-character strings. Each function declares them separately, so changing the
                ' definition here does not change it in the other three.
                MODGIS_F.AddField(oFc, "projecte", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If
            If oFc.FindField("obra") = -1 Then
                MODGIS_F.AddField(oFc, "obra", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If
            If oFc.FindField("executat") = -1 Then
                MODGIS_F.AddField(oFc, "executat", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If
        Catch
            ' Runs for an exception from any statement in the Try, whether it comes from the open,
            ' from a FindField or from an AddField.
            If Not oFc Is Nothing Then
                ' FinalReleaseComObject drops the runtime callable wrapper's reference count to
                ' zero at once instead of waiting for garbage collection. oFc must not be used
                ' after this, which is why the function returns straight away.
                If System.Runtime.InteropServices.Marshal.IsComObject(oFc) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFc)
                ' Fields added before the failing call are kept, since nothing here removes them.
                ' If the AddField for obra throws, any of idEstacion, tag, tag_obra and projecte
                ' that were missing already exist and executat is never checked; a later call adds
                ' whatever is still missing.
                Return False
            End If
            ' Any exception in the Try block lands here, not only a failed open. If AddField
            ' throws after the class was opened, it is released and False is returned. The
            ' string holds three pipe-separated parts: the template class under
            ' sDatosPath\SDO\SDO.gdb\GEO, the GEO dataset inside sPathSDOgdb as target, and
            ' the output name. The class name appears in both the source path and the output
            ' name, and it must match the name opened above.
            Dim sInputFeatures As String = oProjecte.oGlobals.sDatosPath & "\SDO\SDO.gdb\GEO\Genericas_SDO|" & sPathSDOgdb & "/GEO|Genericas_SDO"
            ' This call sits inside the Catch block, so an exception it raises is not handled by
            ' this function and goes to the caller. The copied class is not opened or inspected in
            ' this call, so its fields are whatever the template holds.
            g_oGlobalsArcGis.ExecuteGeoProcess("FeatureClassToFeatureClass", sInputFeatures)
        End Try
        ' On the normal path this releases the class opened in the Try. After a template copy oFc
        ' is Nothing, so the test skips the release.
        If Not oFc Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oFc) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFc)

        ' True here, so a caller cannot tell a schema update from a template copy or a
        ' failed copy.
        Return True
    End Function

    ''' <summary>
    ''' Applies the same open, check, add and release pattern to Tomas_Lin_SDO, which has the
    ''' longest field list of the four. Return values mean the same as in
    ''' checkSDOStructureGenericas: False only when the class opened and a later step threw, True
    ''' otherwise.
    ''' </summary>
    Private Function checkSDOStructureTomas_lin() As Boolean
        ' Stays Nothing until the open succeeds; the Catch relies on that to choose between
        ' releasing the class and copying the template.
        Dim oFc As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        ' Covers the open and every field check. The first exception skips all remaining checks,
        ' so fields listed after the failing one are not examined in that call.
        Try

            'Recuperamos la clase
            oFc = oSDOFWS.OpenFeatureClass("Tomas_Lin_SDO")
            'seguimos

            If oFc.FindField("sor_num") = -1 Then
                ' esriFieldTypeSmallInteger is a 16-bit integer, so this field and the other
                ' small-integer fields can only hold values from -32768 to 32767.
                MODGIS_F.AddField(oFc, "sor_num", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("explotacio") = -1 Then
                ' Adds an 11-character string, the same length later given to sor_tag.
                MODGIS_F.AddField(oFc, "explotacio", esriFieldType.esriFieldTypeString, 11, Nothing, Nothing)
            End If

            If oFc.FindField("agrupacio") = -1 Then
                MODGIS_F.AddField(oFc, "agrupacio", esriFieldType.esriFieldTypeString, 7, Nothing, Nothing)
            End If
            If oFc.FindField("rega") = -1 Then
                MODGIS_F.AddField(oFc, "rega", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If

            If oFc.FindField("sor_tag") = -1 Then
                MODGIS_F.AddField(oFc, "sor_tag", esriFieldType.esriFieldTypeString, 11, Nothing, Nothing)
            End If

            If oFc.FindField("sor_instalada") = -1 Then
                MODGIS_F.AddField(oFc, "sor_instalada", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If

            If oFc.FindField("sor_dn") = -1 Then
                MODGIS_F.AddField(oFc, "sor_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vc1") = -1 Then
                MODGIS_F.AddField(oFc, "vc1", esriFieldType.esriFieldTypeString, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vc1_tipus") = -1 Then
                MODGIS_F.AddField(oFc, "vc1_tipus", esriFieldType.esriFieldTypeString, 5, Nothing, Nothing)
            End If
            If oFc.FindField("vc1_fab") = -1 Then
                MODGIS_F.AddField(oFc, "vc1_fab", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vc1_dn") = -1 Then
                MODGIS_F.AddField(oFc, "vc1_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vc1_pn") = -1 Then
                MODGIS_F.AddField(oFc, "vc1_pn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If

            If oFc.FindField("vc1_indica") = -1 Then
                MODGIS_F.AddField(oFc, "vc1_indica", esriFieldType.esriFieldTypeString, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vrp_fab") = -1 Then
                MODGIS_F.AddField(oFc, "vrp_fab", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vrp_dn") = -1 Then
                MODGIS_F.AddField(oFc, "vrp_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vrp_pn") = -1 Then
                MODGIS_F.AddField(oFc, "vrp_pn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vhv_fab") = -1 Then
                MODGIS_F.AddField(oFc, "vhv_fab", esriFieldType.esriFieldTypeString, 5, Nothing, Nothing)
            End If
            If oFc.FindField("vhv_dn") = -1 Then
                MODGIS_F.AddField(oFc, "vhv_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vhv_pn") = -1 Then
                MODGIS_F.AddField(oFc, "vhv_pn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vhv_nserie") = -1 Then
                ' Unlike the other vhv fields, which are small integers or five-character strings,
                ' this one is a string of up to 50 characters.
                MODGIS_F.AddField(oFc, "vhv_nserie", esriFieldType.esriFieldTypeString, 50, Nothing, Nothing)
            End If
            If oFc.FindField("vhv_vagulla") = -1 Then
                MODGIS_F.AddField(oFc, "vhv_vagulla", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vhv_vport") = -1 Then
                MODGIS_F.AddField(oFc, "vhv_vport", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vl_fab") = -1 Then
                MODGIS_F.AddField(oFc, "vl_fab", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vl_dn") = -1 Then
                MODGIS_F.AddField(oFc, "vl_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vl_pn") = -1 Then
                MODGIS_F.AddField(oFc, "vl_pn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vc2") = -1 Then
                MODGIS_F.AddField(oFc, "vc2", esriFieldType.esriFieldTypeString, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vc2_tipus") = -1 Then
                MODGIS_F.AddField(oFc, "vc2_tipus", esriFieldType.esriFieldTypeString, 5, Nothing, Nothing)
            End If
            If oFc.FindField("vc2_fab") = -1 Then
                MODGIS_F.AddField(oFc, "vc2_fab", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vc2_dn") = -1 Then
                MODGIS_F.AddField(oFc, "vc2_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vc2_pn") = -1 Then
                MODGIS_F.AddField(oFc, "vc2_pn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vc2_indica") = -1 Then
                MODGIS_F.AddField(oFc, "vc2_indica", esriFieldType.esriFieldTypeString, 0, Nothing, Nothing)
            End If

            If oFc.FindField("car") = -1 Then
                ' In this class car is a small integer, while checkSDOStructureDesagues creates
                ' its car field as a two-character string. Each function sets its own definitions,
                ' and nothing ties the two together.
                MODGIS_F.AddField(oFc, "car", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("car_fab") = -1 Then
                MODGIS_F.AddField(oFc, "car_fab", esriFieldType.esriFieldTypeString, 5, Nothing, Nothing)
            End If
            If oFc.FindField("car_dn") = -1 Then
                MODGIS_F.AddField(oFc, "car_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If

            If oFc.FindField("per") = -1 Then
                MODGIS_F.AddField(oFc, "per", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("per_vtall_tipus") = -1 Then
                MODGIS_F.AddField(oFc, "per_vtall_tipus", esriFieldType.esriFieldTypeString, 5, Nothing, Nothing)
            End If
            If oFc.FindField("per_vtall_dn") = -1 Then
                MODGIS_F.AddField(oFc, "per_vtall_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("per_vtall_pn") = -1 Then
                MODGIS_F.AddField(oFc, "per_vtall_pn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("per_vtall_fab") = -1 Then
                MODGIS_F.AddField(oFc, "per_vtall_fab", esriFieldType.esriFieldTypeString, 5, Nothing, Nothing)
            End If
            If oFc.FindField("per_vv") = -1 Then
                MODGIS_F.AddField(oFc, "per_vv", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("per_vv_dn") = -1 Then
                MODGIS_F.AddField(oFc, "per_vv_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("per_vv_pn") = -1 Then
                MODGIS_F.AddField(oFc, "per_vv_pn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("per_vv_fab") = -1 Then
                MODGIS_F.AddField(oFc, "per_vv_fab", esriFieldType.esriFieldTypeString, 5, Nothing, Nothing)
            End If
            If oFc.FindField("per_vv_vtall_tipus") = -1 Then
                MODGIS_F.AddField(oFc, "per_vv_vtall_tipus", esriFieldType.esriFieldTypeString, 5, Nothing, Nothing)
            End If
            If oFc.FindField("per_vv_vb_dn") = -1 Then
                MODGIS_F.AddField(oFc, "per_vv_vb_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("per_vv_vb_pn") = -1 Then
                MODGIS_F.AddField(oFc, "per_vv_vb_pn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If

            If oFc.FindField("idRamal") = -1 Then
                ' Created as a 16-bit small integer, so identifiers above 32767 cannot be stored
                ' in it.
                MODGIS_F.AddField(oFc, "idRamal", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("ramal") = -1 Then
                MODGIS_F.AddField(oFc, "Ramal", esriFieldType.esriFieldTypeString, 50, Nothing, Nothing)
            End If

            If oFc.FindField("clave_obra") = -1 Then
                MODGIS_F.AddField(oFc, "clave_obra", esriFieldType.esriFieldTypeString, 20, Nothing, Nothing)
            End If

            If oFc.FindField("red") = -1 Then
                MODGIS_F.AddField(oFc, "red", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
            End If

            If oFc.FindField("publicar") = -1 Then
                MODGIS_F.AddField(oFc, "publicar", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If

            If oFc.FindField("rega") = -1 Then
                MODGIS_F.AddField(oFc, "rega", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If

            If oFc.FindField("pk") = -1 Then
                ' pk is the only double field in this class. Like the other non-string types it is
                ' passed length 0.
                MODGIS_F.AddField(oFc, "pk", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)
            End If

            If oFc.FindField("contratista") = -1 Then
                MODGIS_F.AddField(oFc, "contratista", esriFieldType.esriFieldTypeString, 30, Nothing, Nothing)
            End If

            If oFc.FindField("sguidhidrante") = -1 Then
                ' Allows 36 characters, which matches the length of a GUID written as hexadecimal
                ' digits in 8-4-4-4-12 groups with hyphens.
                MODGIS_F.AddField(oFc, "sguidhidrante", esriFieldType.esriFieldTypeString, 36, Nothing, Nothing)
            End If

            If oFc.FindField("sor_tipus") = -1 Then
                ' A single-character string, the shortest string field in this class.
                MODGIS_F.AddField(oFc, "sor_tipus", esriFieldType.esriFieldTypeString, 1, Nothing, Nothing)
            End If

            If oFc.FindField("projecte") = -1 Then
                MODGIS_F.AddField(oFc, "projecte", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If

            If oFc.FindField("obra") = -1 Then
                MODGIS_F.AddField(oFc, "obra", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If

            If oFc.FindField("executat") = -1 Then
                ' This is the last check. If every earlier AddField succeeded, all fields in the
                ' list now exist, whether or not they existed before the call.
                MODGIS_F.AddField(oFc, "executat", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If
        Catch
            ' Same branch logic as in checkSDOStructureGenericas: a non-Nothing oFc means the open
            ' succeeded and something after it threw.
            If Not oFc Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(oFc) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFc)
                ' Returns before the release that follows End Try, so the wrapper is freed only
                ' once on this path.
                Return False
            End If
            ' Reached on any exception in the Try above, including one from a later AddField.
            ' If the class was opened, it is released and False is returned. Otherwise it
            ' copies Tomas_Lin_SDO from the template into the GEO dataset of sPathSDOgdb
            ' under the same name.
            Dim sInputFeatures As String = oProjecte.oGlobals.sDatosPath & "\SDO\SDO.gdb\GEO\Tomas_Lin_SDO|" & sPathSDOgdb & "/GEO|Tomas_Lin_SDO"
            ' Not protected by any handler in this function. If the geoprocess throws, the
            ' exception reaches the caller instead of producing False.
            g_oGlobalsArcGis.ExecuteGeoProcess("FeatureClassToFeatureClass", sInputFeatures)
        End Try
        ' Skipped after a template copy, because oFc was never set.
        If Not oFc Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oFc) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFc)

        ' Reached both after a full field check and after a template copy, so True alone does not
        ' tell which of the two happened.
        Return True
    End Function

    ''' <summary>
    ''' Checks Hidrantes_SDO in the same way. It opens the class, adds only the names FindField does
    ''' not find, and copies the template when the open fails. False is returned only for a failure
    ''' after a successful open.
    ''' </summary>
    Private Function checkSDOStructureHidrantes() As Boolean
        ' Stays Nothing when the open fails, and the Catch below reads that as the signal to copy
        ' the template.
        Dim oFc As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Try
            'Recuperamos la clase
            oFc = oSDOFWS.OpenFeatureClass("Hidrantes_SDO")
            'seguimos

            If oFc.FindField("tag_obra") = -1 Then
                ' Has the same 7-character length as tag_obra in the Genericas_SDO and
                ' Desagues_SDO checks.
                MODGIS_F.AddField(oFc, "tag_obra", esriFieldType.esriFieldTypeString, 7, Nothing, Nothing)
            End If
            If oFc.FindField("tag_estacio") = -1 Then
                MODGIS_F.AddField(oFc, "tag_estacio", esriFieldType.esriFieldTypeString, 7, Nothing, Nothing)
            End If
            If oFc.FindField("tipo2") = -1 Then
                ' Allows up to 100 characters, the longest string in this class apart from obs.
                MODGIS_F.AddField(oFc, "tipo2", esriFieldType.esriFieldTypeString, 100, Nothing, Nothing)
            End If

            If oFc.FindField("executat") = -1 Then
                MODGIS_F.AddField(oFc, "executat", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If

            If oFc.FindField("num_salidas") = -1 Then
                ' A small-integer count, so it can hold at most 32767.
                MODGIS_F.AddField(oFc, "num_salidas", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If

            If oFc.FindField("num_tomas_Col") = -1 Then
                MODGIS_F.AddField(oFc, "num_tomas_Col", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vc_fab") = -1 Then
                ' Adds a five-character string. The _fab fields in this class all use this length,
                ' while in Tomas_Lin_SDO several _fab fields are small integers instead.
                MODGIS_F.AddField(oFc, "vc_fab", esriFieldType.esriFieldTypeString, 5, Nothing, Nothing)
            End If
            If oFc.FindField("vc_dn") = -1 Then
                MODGIS_F.AddField(oFc, "vc_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vc_pn") = -1 Then
                MODGIS_F.AddField(oFc, "vc_pn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vc_indica") = -1 Then
                MODGIS_F.AddField(oFc, "vc_indica", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If
            If oFc.FindField("fcp_fab") = -1 Then
                MODGIS_F.AddField(oFc, "fcp_fab", esriFieldType.esriFieldTypeString, 5, Nothing, Nothing)
            End If
            If oFc.FindField("fcp_tipus") = -1 Then
                MODGIS_F.AddField(oFc, "fcp_tipus", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If
            If oFc.FindField("fcp_dn") = -1 Then
                MODGIS_F.AddField(oFc, "fcp_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("fcp_pn") = -1 Then
                MODGIS_F.AddField(oFc, "fcp_pn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("fcp_vb") = -1 Then
                MODGIS_F.AddField(oFc, "fcp_vb", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If
            If oFc.FindField("fcp_vb_dn") = -1 Then
                MODGIS_F.AddField(oFc, "fcp_vb_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("fcp_vb_pn") = -1 Then
                MODGIS_F.AddField(oFc, "fcp_vb_pn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If

            If oFc.FindField("vv") = -1 Then
                MODGIS_F.AddField(oFc, "vv", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If
            If oFc.FindField("vv_fab") = -1 Then
                MODGIS_F.AddField(oFc, "vv_fab", esriFieldType.esriFieldTypeString, 5, Nothing, Nothing)
            End If
            If oFc.FindField("vv_dn") = -1 Then
                MODGIS_F.AddField(oFc, "vv_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vv_pn") = -1 Then
                MODGIS_F.AddField(oFc, "vv_pn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vv_vb_dn") = -1 Then
                MODGIS_F.AddField(oFc, "vv_vb_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vv_vb_pn") = -1 Then
                MODGIS_F.AddField(oFc, "vv_vb_pn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If


            If oFc.FindField("vrp") = -1 Then
                MODGIS_F.AddField(oFc, "vrp", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If
            If oFc.FindField("vrp_fab") = -1 Then
                MODGIS_F.AddField(oFc, "vrp_fab", esriFieldType.esriFieldTypeString, 5, Nothing, Nothing)
            End If
            If oFc.FindField("vrp_dn") = -1 Then
                MODGIS_F.AddField(oFc, "vrp_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vrp_pn") = -1 Then
                MODGIS_F.AddField(oFc, "vrp_pn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If

            If oFc.FindField("tp") = -1 Then
                MODGIS_F.AddField(oFc, "tp", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If
            If oFc.FindField("tp_fab") = -1 Then
                MODGIS_F.AddField(oFc, "tp_fab", esriFieldType.esriFieldTypeString, 5, Nothing, Nothing)
            End If
            If oFc.FindField("tp_model") = -1 Then
                MODGIS_F.AddField(oFc, "tp_model", esriFieldType.esriFieldTypeString, 50, Nothing, Nothing)
            End If
            If oFc.FindField("tp_rang") = -1 Then
                ' tp_rang is the only double field in this class, so it can hold fractional
                ' values, unlike the small-integer dn and pn fields around it.
                MODGIS_F.AddField(oFc, "tp_rang", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)
            End If
            If oFc.FindField("tp_vb") = -1 Then
                MODGIS_F.AddField(oFc, "tp_vb", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If
            If oFc.FindField("tp_vb_dn") = -1 Then
                MODGIS_F.AddField(oFc, "tp_vb_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("tp_vb_pn") = -1 Then
                MODGIS_F.AddField(oFc, "tp_vb_pn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If

            If oFc.FindField("vall") = -1 Then
                MODGIS_F.AddField(oFc, "vall", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If
            If oFc.FindField("vall_fab") = -1 Then
                MODGIS_F.AddField(oFc, "vall_fab", esriFieldType.esriFieldTypeString, 5, Nothing, Nothing)
            End If
            If oFc.FindField("vall_dn") = -1 Then
                MODGIS_F.AddField(oFc, "vall_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vall_pn") = -1 Then
                MODGIS_F.AddField(oFc, "vall_pn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vall_vt_tipus") = -1 Then
                MODGIS_F.AddField(oFc, "vall_vt_tipus", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If
            If oFc.FindField("vall_vt_fab") = -1 Then
                MODGIS_F.AddField(oFc, "vall_vt_fab", esriFieldType.esriFieldTypeString, 5, Nothing, Nothing)
            End If
            If oFc.FindField("vall_vt_dn") = -1 Then
                MODGIS_F.AddField(oFc, "vall_vt_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vall_vt_pn") = -1 Then
                MODGIS_F.AddField(oFc, "vall_vt_pn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If


            If oFc.FindField("clave_obra") = -1 Then
                MODGIS_F.AddField(oFc, "clave_obra", esriFieldType.esriFieldTypeString, 20, Nothing, Nothing)
            End If

            If oFc.FindField("idramal") = -1 Then
                MODGIS_F.AddField(oFc, "idramal", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If

            If oFc.FindField("red") = -1 Then
                MODGIS_F.AddField(oFc, "red", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
            End If
            If oFc.FindField("ramal") = -1 Then
                MODGIS_F.AddField(oFc, "ramal", esriFieldType.esriFieldTypeString, 50, Nothing, Nothing)
            End If

            If oFc.FindField("obs") = -1 Then
                ' Allows up to 250 characters, the longest string length used in these functions.
                ' Desagues_SDO defines obs the same way.
                MODGIS_F.AddField(oFc, "obs", esriFieldType.esriFieldTypeString, 250, Nothing, Nothing)
            End If

            If oFc.FindField("publicar") = -1 Then
                MODGIS_F.AddField(oFc, "publicar", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If

            If oFc.FindField("contratista") = -1 Then
                MODGIS_F.AddField(oFc, "contratista", esriFieldType.esriFieldTypeString, 30, Nothing, Nothing)
            End If

            If oFc.FindField("sguidhidrante") = -1 Then
                ' Uses the same 36-character length as sguidhidrante in Tomas_Lin_SDO.
                MODGIS_F.AddField(oFc, "sguidhidrante", esriFieldType.esriFieldTypeString, 36, Nothing, Nothing)
            End If

            If oFc.FindField("fase") = -1 Then
                ' fase, fase123 and fase_obra are all small integers and are added one by one. If
                ' an AddField fails partway, a class can be left with only some of them until the
                ' next call.
                MODGIS_F.AddField(oFc, "fase", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("fase123") = -1 Then
                MODGIS_F.AddField(oFc, "fase123", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("fase_obra") = -1 Then
                MODGIS_F.AddField(oFc, "fase_obra", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If

            If oFc.FindField("projecte") = -1 Then
                MODGIS_F.AddField(oFc, "projecte", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If

            If oFc.FindField("obra") = -1 Then
                MODGIS_F.AddField(oFc, "obra", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If

            If oFc.FindField("executat") = -1 Then
                MODGIS_F.AddField(oFc, "executat", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If
        Catch
            ' A non-Nothing oFc here means a FindField or AddField failed on an opened class. That
            ' case returns False without copying anything.
            If Not oFc Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(oFc) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFc)
                ' Leaves the function before the shared release after End Try, so the class is
                ' released exactly once.
                Return False
            End If
            ' Reached on any exception in the Try above. If the class could not be opened, it
            ' copies Hidrantes_SDO from the
            ' template into the GEO dataset of sPathSDOgdb under the same name.
            Dim sInputFeatures As String = oProjecte.oGlobals.sDatosPath & "\SDO\SDO.gdb\GEO\Hidrantes_SDO|" & sPathSDOgdb & "/GEO|Hidrantes_SDO"
            ' An exception from this copy is not caught in this function, so it reaches the
            ' caller.
            g_oGlobalsArcGis.ExecuteGeoProcess("FeatureClassToFeatureClass", sInputFeatures)
        End Try
        ' Releases the class only on the path where the Try finished; after a copy oFc is Nothing.
        If Not oFc Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oFc) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFc)

        ' Returned after a complete check or after a template copy alike.
        Return True
    End Function

    ''' <summary>
    ''' Checks Desagues_SDO for 25 fields with the same open, check, add and release sequence. It
    ''' copies the template when the open fails and returns False only when a step after the open
    ''' throws.
    ''' </summary>
    Private Function checkSDOStructureDesagues() As Boolean
        ' Starts as Nothing so that the Catch block can tell a failed open from a later failure.
        Dim oFc As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Try

            'Recuperamos la clase
            oFc = oSDOFWS.OpenFeatureClass("Desagues_SDO")
            'seguimos
            If oFc.FindField("tag") = -1 Then
                ' Adds tag with the same 7-character length as in Genericas_SDO.
                MODGIS_F.AddField(oFc, "tag", esriFieldType.esriFieldTypeString, 7, Nothing, Nothing) 'tag
            End If
            If oFc.FindField("tag_obra") = -1 Then
                MODGIS_F.AddField(oFc, "tag_obra", esriFieldType.esriFieldTypeString, 7, Nothing, Nothing) 'tag_obra
            End If
            If oFc.FindField("vc_fab") = -1 Then
                MODGIS_F.AddField(oFc, "vc_fab", esriFieldType.esriFieldTypeString, 5, Nothing, Nothing)
            End If
            If oFc.FindField("vc_dn") = -1 Then
                MODGIS_F.AddField(oFc, "vc_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vc_pn") = -1 Then
                MODGIS_F.AddField(oFc, "vc_pn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("vc_indica") = -1 Then
                MODGIS_F.AddField(oFc, "vc_indica", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If
            If oFc.FindField("car") = -1 Then
                ' Here car is a two-character string, whereas checkSDOStructureTomas_lin creates
                ' car as a small integer. The two classes do not share a definition.
                MODGIS_F.AddField(oFc, "car", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If
            If oFc.FindField("car_fab") = -1 Then
                MODGIS_F.AddField(oFc, "car_fab", esriFieldType.esriFieldTypeString, 5, Nothing, Nothing)
            End If
            If oFc.FindField("car_dn") = -1 Then
                MODGIS_F.AddField(oFc, "car_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("rac") = -1 Then
                MODGIS_F.AddField(oFc, "rac", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If
            If oFc.FindField("rac_fab") = -1 Then
                MODGIS_F.AddField(oFc, "rac_fab", esriFieldType.esriFieldTypeString, 5, Nothing, Nothing)
            End If
            If oFc.FindField("rac_dn") = -1 Then
                MODGIS_F.AddField(oFc, "rac_dn", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("clave_obra") = -1 Then
                MODGIS_F.AddField(oFc, "clave_obra", esriFieldType.esriFieldTypeString, 20, Nothing, Nothing)
            End If
            If oFc.FindField("idramal") = -1 Then
                MODGIS_F.AddField(oFc, "idramal", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
            End If
            If oFc.FindField("red") = -1 Then
                MODGIS_F.AddField(oFc, "red", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
            End If

            If oFc.FindField("ramal") = -1 Then
                MODGIS_F.AddField(oFc, "ramal", esriFieldType.esriFieldTypeString, 50, Nothing, Nothing)
            End If

            If oFc.FindField("obs") = -1 Then
                MODGIS_F.AddField(oFc, "obs", esriFieldType.esriFieldTypeString, 250, Nothing, Nothing)
            End If

            If oFc.FindField("publicar") = -1 Then
                MODGIS_F.AddField(oFc, "publicar", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If

            If oFc.FindField("contratista") = -1 Then
                MODGIS_F.AddField(oFc, "contratista", esriFieldType.esriFieldTypeString, 30, Nothing, Nothing)
            End If

            If oFc.FindField("sguidestacio") = -1 Then
                ' Allows 36 characters, the same as the sguidhidrante fields in the other classes.
                MODGIS_F.AddField(oFc, "sguidestacio", esriFieldType.esriFieldTypeString, 36, Nothing, Nothing)
            End If

            If oFc.FindField("idEstacion") = -1 Then
                ' A 32-bit integer, matching the idEstacion created for Genericas_SDO.
                MODGIS_F.AddField(oFc, "idEstacion", esriFieldType.esriFieldTypeInteger, 0, Nothing, Nothing) 'ID_ESTACION
            End If


            If oFc.FindField("ramal_explotacio") = -1 Then
                ' Allows up to 50 characters, the same length as ramal above.
                MODGIS_F.AddField(oFc, "ramal_explotacio", esriFieldType.esriFieldTypeString, 50, Nothing, Nothing)
            End If

            If oFc.FindField("projecte") = -1 Then
                MODGIS_F.AddField(oFc, "projecte", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If

            If oFc.FindField("obra") = -1 Then
                MODGIS_F.AddField(oFc, "obra", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If

            If oFc.FindField("executat") = -1 Then
                MODGIS_F.AddField(oFc, "executat", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
            End If
        Catch
            ' Taken when the class opened but a later FindField or AddField threw. Fields added
            ' before that point stay in the class.
            If Not oFc Is Nothing Then
                ' Frees the wrapper at once, and oFc must not be touched afterwards.
                If System.Runtime.InteropServices.Marshal.IsComObject(oFc) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFc)
                ' Returns before reaching the release after End Try.
                Return False
            End If
            ' Reached on any exception in the Try above. If the class could not be opened, it
            ' copies Desagues_SDO from the
            ' template into the GEO dataset of sPathSDOgdb under the same name.
            Dim sInputFeatures As String = oProjecte.oGlobals.sDatosPath & "\SDO\SDO.gdb\GEO\Desagues_SDO|" & sPathSDOgdb & "/GEO|Desagues_SDO"
            ' Copies the template class in place of the one that could not be opened. An exception
            ' from it propagates out of this function.
            g_oGlobalsArcGis.ExecuteGeoProcess("FeatureClassToFeatureClass", sInputFeatures)
        End Try
        ' Skipped after a copy, since oFc is still Nothing then.
        If Not oFc Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oFc) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFc)

        ' True covers both a finished field check and a template copy.
        Return True
    End Function

End Class
