' Prepares and fills the SDO featureclasses held in the workspace oSDOFWS for the current Red. One
' routine makes sure Ventosas_SDO has its tag and work fields, or copies the class from SDO.gdb
' when it cannot be opened. Another deletes the current Red's rows from context and operative
' tables through SQL. The append routines come in pairs: one overload builds a list with a
' createList_* routine, and the other writes that list. The writer opens the class, maps field
' names to indexes once, reuses a single feature buffer with an insert cursor, flushes, and
' releases the COM objects. Option Compare Text makes the string comparisons here
' case-insensitive.
Option Compare Text

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem


Imports System.Data.SqlClient
Imports System.Math
Imports System.Data.OleDb
Imports System.Xml.Serialization

Imports System.Runtime.InteropServices


Partial Public Class cSDO

#Region "MODIFYING_FEATURECLASSES:"


    '''--------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Creates tags fields used tn some SDO featureclasses.
    ''' Returns true if oFc has the correct fields or has been amended to contain them.
    ''' </summary>
    '''--------------------------------------------------------------------------------------------------------------------------
    Private Function checkSDOStructureVentosas() As Boolean
        ' The outer Try only catches what escapes the inner block: an exception from the
        ' geoprocess copy or from the final release. Both are reported by message box and give
        ' False.
        Try

            Dim oFC As IFeatureClass
            Dim sSDOLayer As String = "Ventosas_SDO"
            ' The Catch below names no exception type. Failing to open the featureclass leads to
            ' the copy from SDO.gdb under sDatosPath; failing to add a field releases the opened
            ' class and gives False. Fields added before such a failure stay in place.
            Try
                ' If Ventosas_SDO cannot be opened, oFC stays Nothing, and the Catch below uses
                ' that to choose the copy path instead of the release-and-fail path.
                oFC = oSDOFWS.OpenFeatureClass("Ventosas_SDO")
                ' FindField returns -1 for an absent field, so each block adds only a field that
                ' is missing. A class that already has every field is left untouched, and running
                ' the check again changes nothing.
                If oFC.FindField("tag") = -1 Then
                    AddField(oFC, "tag", esriFieldType.esriFieldTypeString, 7, Nothing, Nothing)
                End If
                If oFC.FindField("tag_obra") = -1 Then
                    AddField(oFC, "tag_obra", esriFieldType.esriFieldTypeString, 7, Nothing, Nothing)
                End If
                If oFC.FindField("clave_obra") = -1 Then
                    AddField(oFC, "clave_obra", esriFieldType.esriFieldTypeString, 20, Nothing, Nothing)
                End If
                If oFC.FindField("idramal") = -1 Then
                    AddField(oFC, "idramal", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                End If
                If oFC.FindField("red") = -1 Then
                    AddField(oFC, "red", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                End If
                If oFC.FindField("ramal") = -1 Then
                    AddField(oFC, "ramal", esriFieldType.esriFieldTypeString, 50, Nothing, Nothing)
                End If
                If oFC.FindField("obs") = -1 Then
                    AddField(oFC, "obs", esriFieldType.esriFieldTypeString, 250, Nothing, Nothing)
                End If
                If oFC.FindField("publicar") = -1 Then
                    AddField(oFC, "publicar", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                End If
                If oFC.FindField("contratista") = -1 Then
                    AddField(oFC, "contratista", esriFieldType.esriFieldTypeString, 30, Nothing, Nothing)
                End If

                ' A width of 36 characters is the length of a GUID written with hyphens and
                ' without braces.
                If oFC.FindField("sguidestacio") = -1 Then
                    AddField(oFC, "sguidestacio", esriFieldType.esriFieldTypeString, 36, Nothing, Nothing)
                End If
                If oFC.FindField("idEstacion") = -1 Then
                    AddField(oFC, "idEstacion", esriFieldType.esriFieldTypeInteger, 0, Nothing, Nothing)
                End If

                If oFC.FindField("projecte") = -1 Then
                    AddField(oFC, "projecte", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                End If
                If oFC.FindField("obra") = -1 Then
                    AddField(oFC, "obra", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                End If
                If oFC.FindField("executat") = -1 Then
                    AddField(oFC, "executat", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                End If

            Catch
                ' oFC is set only when the open succeeded, so a non-Nothing value here means an
                ' AddField call failed on an existing class.
                If oFC IsNot Nothing Then
                    If Runtime.InteropServices.Marshal.IsComObject(oFC) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oFC)
                    Return False
                End If
                ' Three parts are joined by "|" into one argument string for ExecuteGeoProcess:
                ' the source class inside SDO.gdb under sDatosPath, the GEO dataset of sPathSDOgdb
                ' as target, and the output name Ventosas_SDO.
                Dim sSourceFC As String = oProjecte.oGlobals.sDatosPath & "\SDO\SDO.gdb\GEO\Ventosas_SDO|" & sPathSDOgdb & "/GEO|Ventosas_SDO"
                g_oGlobalsArcGis.ExecuteGeoProcess("FeatureClassToFeatureClass", sSourceFC)
            End Try

            ' In the normal path this releases the class opened above. After the copy path oFC is
            ' Nothing, so nothing is released.
            If oFC IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(oFC) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oFC)

            ' True is also returned after the copy path, and the fields are not checked again
            ' after the copy. Only a failed AddField, or an exception from the copy or the
            ' release, which reaches the outer Catch, gives False.
            Return True

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            Return False
        End Try
    End Function

    '''--------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Deletes features FROM SDO FClasses
    ''' </summary>
    ''' <param name="bDeleteContexto">if True deletes contextual (non operative) layers. False keeps them</param>
    '''--------------------------------------------------------------------------------------------------------------------------
    Public Sub deleteSDO_FClasses(bDeleteContexto As Boolean, bDeleteoperativas As Boolean)

        Try
            ' ExecuteSQL is a member of IWorkspace, so the shared workspace is used through that
            ' interface.
            Dim oWS As IWorkspace = oSDOFWS
            ' Single quotes are doubled so a Red value that contains one stays inside the SQL
            ' literal; for example, a value written as A'B becomes A''B.
            Dim sRed As String = Replace(Red, "'", "''")

            ' Statements run one after another. An exception stops the rest, so tables later in
            ' the list keep their rows. No transaction is opened in this method, so deletes that
            ' already ran are not rolled back here.
            If bDeleteContexto = True Then
                Dim SQL = "DELETE from Ejes_ZM_SDO where Red='" & sRed & "'"
                oWS.ExecuteSQL(SQL)

                SQL = "DELETE from pk_SDO where Red='" & sRed & "'"
                oWS.ExecuteSQL(SQL)

                SQL = "DELETE from terciarias_SDO where Red='" & sRed & "'"
                oWS.ExecuteSQL(SQL)

                SQL = "DELETE from terciariasPPIs_SDO where Red='" & sRed & "'"
                oWS.ExecuteSQL(SQL)

                ' This statement has no Red filter, so every row of Parcelas_SDO is removed
                ' whatever network is current.
                SQL = "DELETE from Parcelas_SDO"
                oWS.ExecuteSQL(SQL)

                SQL = "DELETE from Acometidas_SDO where Red='" & sRed & "'"
                oWS.ExecuteSQL(SQL)

                SQL = "DELETE from Ejes_Desagues_SDO where Red='" & sRed & "'"
                oWS.ExecuteSQL(SQL)

                SQL = "DELETE from Recintos_SDO where Red='" & sRed & "'"
                oWS.ExecuteSQL(SQL)
            End If


            ' The two flags are independent. Passing both as True clears context and operative
            ' tables in one call, and passing both as False runs no SQL.
            If bDeleteoperativas = True Then

                Dim SQL = "DELETE from Hidrantes_SDO where red='" & sRed & "'"
                oWS.ExecuteSQL(SQL)

                SQL = "DELETE from Estaciones_SDO where red='" & sRed & "'"
                oWS.ExecuteSQL(SQL)

                SQL = "DELETE from Desagues_SDO where red='" & sRed & "'"
                oWS.ExecuteSQL(SQL)

                SQL = "DELETE from Ventosas_SDO where red='" & sRed & "'"
                oWS.ExecuteSQL(SQL)

                SQL = "DELETE from Tomas_lin_SDO where Red='" & sRed & "'"
                oWS.ExecuteSQL(SQL)

                SQL = "DELETE from Seccionamientos_SDO where Red='" & sRed & "'"
                oWS.ExecuteSQL(SQL)

                SQL = "DELETE from Equips_Seccionaments where Red='" & sRed & "'"
                oWS.ExecuteSQL(SQL)

                SQL = "DELETE from Genericas_SDO where red='" & sRed & "'"
                oWS.ExecuteSQL(SQL)

                SQL = "DELETE from MovTerras_SDO where Red='" & sRed & "'"
                oWS.ExecuteSQL(SQL)


                SQL = "DELETE from TramosTuberias_SDO where Red='" & sRed & "'"
                oWS.ExecuteSQL(SQL)

                SQL = "DELETE from TramosTuberiasLin_SDO where Red='" & sRed & "'"
                oWS.ExecuteSQL(SQL)

            End If
        Catch ex As Exception
            ' The error is shown and not rethrown, so a caller cannot tell from this method
            ' whether all deletes ran.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Writes pipe pieces to TramosTuberiasLin_SDO. Only pieces whose IDRamal is a key of
    ''' oProjecte.dicTabRamals are kept, and their branch names are first filled from that table.
    ''' </summary>
    Public Sub appendFClass_TramosTuberias_SDO(ltramosTuberia As List(Of cSdo_TramosTuberia))

        ' A Nothing list stops here with a message. An empty list goes on, opens the class and
        ' flushes a cursor that holds no rows.
        If ltramosTuberia Is Nothing Then
            MsgBox("Error creando tramos de tuberias!", vbCritical, "SIGOPRAM")
            Exit Sub
        End If

        Dim lTramosTuberiasAcceptats As New List(Of cSdo_TramosTuberia)
        For Each oTuberia In ltramosTuberia
            Dim oTabRamal As cTab_Ramals
            ' On a miss, TryGetValue sets oTabRamal to Nothing. A value from the previous pass
            ' therefore never carries over, even though the variable is declared without an
            ' initializer inside the loop.
            oProjecte.dicTabRamals.TryGetValue(oTuberia.IDRamal, oTabRamal)
            If oTabRamal IsNot Nothing Then
                ' The accepted objects are changed in place, so the caller's list also sees the
                ' overwritten Ramal and Ramal_explotacio. Pieces with an unknown IDRamal are
                ' dropped without any message.
                oTuberia.Ramal = oTabRamal.NomRamal
                oTuberia.Ramal_explotacio = oTabRamal.NomRamal_Explota
                lTramosTuberiasAcceptats.Add(oTuberia)
            End If
        Next

        Dim oFC As IFeatureClass = Nothing
        Dim oCursor As IFeatureCursor = Nothing
        Try

            oFC = oSDOFWS.OpenFeatureClass("TramosTuberiasLin_SDO")
            ' Field indexes are looked up once by name. Each row then resolves its fields through
            ' this dictionary rather than asking the class again.
            Dim dictFields As Dictionary(Of String, Integer) = GetFieldIndexDictionary(oFC, "*", True)
            ' One buffer serves every row. Each pass overwrites the fields set below before
            ' InsertFeature copies them into a new feature.
            Dim fBuffer As IFeatureBuffer = oFC.CreateFeatureBuffer
            ' Insert(True) asks for a buffered insert cursor. Rows may be held in memory until
            ' Flush below writes them.
            oCursor = oFC.Insert(True)
            For Each oTuberia In lTramosTuberiasAcceptats

                fBuffer.Shape = oTuberia.eventGeo
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "idramal", "")) = oTuberia.IDRamal
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "ramal", "")) = oTuberia.Ramal
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "clave_obra", "")) = oTuberia.clave_obra
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "red", "")) = oTuberia.red

                ' PKs are stored with three decimals; for example, 1234.56789 is written as
                ' 1234.568.
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "pki", "")) = Math.Round(oTuberia.pki, 3)
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "pkf", "")) = Math.Round(oTuberia.pkf, 3)
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "tub_material", "")) = oTuberia.TubMaterial
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "tipus_tuberia", "")) = oTuberia.Tipus_tuberial

                ' Every piece written here is marked for publishing, unlike hydrants and takes,
                ' which carry their own publicar value.
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "publicar", "")) = "SI"
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "ramal_explotacio", "")) = oTuberia.Ramal_explotacio
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "contratista", "")) = oTuberia.contratista

                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "projecte", "")) = oTuberia.projecte
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "obra", "")) = oTuberia.obra
                ' executat is derived from obra. Because of Option Compare Text, "si" or "Si" also
                ' give "SI". Any other value, including Nothing, which VB compares as an empty
                ' string, gives "NO".
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "executat", "")) = If(oTuberia.obra = "SI", "SI", "NO")

                oCursor.InsertFeature(fBuffer)
            Next

            ' The Catch path below releases the cursor without calling Flush.
            oCursor.Flush()
            If oFC IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(oFC) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oFC)
            If oCursor IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(oCursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oCursor)

        Catch ex As Exception
            ' A failure on any row ends the loop. Rows inserted before it may or may not be
            ' stored, depending on what the buffered cursor had already written.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            If oFC IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(oFC) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oFC)
            If oCursor IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(oCursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oCursor)
        End Try
    End Sub


    '''--------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Creates the list of hidrantes and appends it to Hidrantes_SDO
    ''' </summary>
    ''' <param name="asignaGUIDS">if True assigns GUIDs to the hidrantes of the red first</param>
    '''-------------------------------------------------------------------------------------------------------------------------- 
    Public Sub appendFClass_Hidrantes_SDO(asignaGUIDS As Boolean)

        ' This runs before createList_SDO_Hidrantes, so the list is built after GUIDs have been
        ' assigned to the hydrants of Me.Red.
        If asignaGUIDS = True Then g_oGlobalsArcGis.asignaGUIDs("Hidrantes", Me.Red)

        Dim lsdoHidrantes As List(Of cSdo_Hidrantes) = createList_SDO_Hidrantes()
        ' Only Nothing is treated as an error. An empty list is passed on and adds no rows.
        If lsdoHidrantes Is Nothing Then
            MsgBox("Error creando PPIs de Hidrantes", vbCritical, "SIGOPRAM")
            Exit Sub
        End If

        appendFClass_Hidrantes_SDO(lsdoHidrantes)

    End Sub

    ''' <summary>
    ''' Writes a prepared list to Hidrantes_SDO. There is no Nothing check here: a Nothing list
    ''' fails in the For Each, and that failure is caught and shown like any other error.
    ''' </summary>
    Public Sub appendFClass_Hidrantes_SDO(lsdoHidrantes As List(Of cSdo_Hidrantes))

        Dim oFC As IFeatureClass = Nothing
        Dim oCursor As IFeatureCursor = Nothing
        Try
            oFC = oSDOFWS.OpenFeatureClass("Hidrantes_SDO")
            Dim dictFields As Dictionary(Of String, Integer) = GetFieldIndexDictionary(oFC, "*", True)
            Dim fBuffer As IFeatureBuffer = oFC.CreateFeatureBuffer
            oCursor = oFC.Insert(True)

            For Each oHidrantSDO In lsdoHidrantes

                Dim shp As IPoint = oHidrantSDO.shape

                fBuffer.Shape = oHidrantSDO.shape

                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "sguidhidrante", "")) = oHidrantSDO.sguidhidrante
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "ramal", "")) = oHidrantSDO.Ramal
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "idramal", "")) = oHidrantSDO.IDRamal
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "red", "")) = oHidrantSDO.red
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "clave_obra", "")) = oHidrantSDO.clave_obra
                ' The PK comes from the nested oHidrante object rather than from the SDO object
                ' itself, and is rounded to three decimals.
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "pk", "")) = Math.Round(oHidrantSDO.oHidrante.pK, 3)
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "tag_obra", "")) = oHidrantSDO.tag_obra
                ' The field tag_estacio takes the object's tag_explotacio property.
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "tag_estacio", "")) = oHidrantSDO.tag_explotacio
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "tipo2", "")) = oHidrantSDO.tipo2
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "num_salidas", "")) = oHidrantSDO.num_salidas
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "num_tomas_col", "")) = oHidrantSDO.num_tomas_col
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vc_fab", "")) = oHidrantSDO.vc_fab
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vc_dn", "")) = oHidrantSDO.vc_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vc_pn", "")) = oHidrantSDO.vc_pn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vc_indica", "")) = oHidrantSDO.vc_indica
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "fcp_fab", "")) = oHidrantSDO.fcp_fab
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "fcp_tipus", "")) = oHidrantSDO.fcp_tipus
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "fcp_dn", "")) = oHidrantSDO.fcp_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "fcp_pn", "")) = oHidrantSDO.fcp_pn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "fcp_vb", "")) = oHidrantSDO.fcp_vb
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "fcp_vb_dn", "")) = oHidrantSDO.fcp_vb_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "fcp_vb_pn", "")) = oHidrantSDO.fcp_vb_pn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vv", "")) = oHidrantSDO.vv
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vv_fab", "")) = oHidrantSDO.vv_fab
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vv_dn", "")) = oHidrantSDO.vv_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vv_pn", "")) = oHidrantSDO.vv_pn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vv_vb_dn", "")) = oHidrantSDO.vv_vb_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vv_vb_pn", "")) = oHidrantSDO.vv_vb_pn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vrp", "")) = oHidrantSDO.vrp
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vrp_fab", "")) = oHidrantSDO.vrp_fab
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vrp_dn", "")) = oHidrantSDO.vrp_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vrp_pn", "")) = oHidrantSDO.vrp_pn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "tp", "")) = oHidrantSDO.tp
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "tp_fab", "")) = oHidrantSDO.tp_fab
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "tp_model", "")) = oHidrantSDO.tp_model
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "tp_rang", "")) = oHidrantSDO.tp_rang
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "tp_vb", "")) = oHidrantSDO.tp_vb
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "tp_vb_dn", "")) = oHidrantSDO.tp_vb_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "tp_vb_pn", "")) = oHidrantSDO.tp_vb_pn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vall", "")) = oHidrantSDO.vall
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vall_fab", "")) = oHidrantSDO.vall_fab
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vall_dn", "")) = oHidrantSDO.vall_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vall_pn", "")) = oHidrantSDO.vall_pn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vall_vt_tipus", "")) = oHidrantSDO.vall_vt_tipus
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vall_vt_fab", "")) = oHidrantSDO.vall_vt_fab
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vall_vt_dn", "")) = oHidrantSDO.vall_vt_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vall_vt_pn", "")) = oHidrantSDO.vall_vt_pn
                ' Now is read for each row, so the rows of one call can carry slightly different
                ' import times.
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "fecha_import", "")) = Now
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "publicar", "")) = oHidrantSDO.publicar
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "executat", "")) = oHidrantSDO.Executat
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "contratista", "")) = oHidrantSDO.contratista
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "projecte", "")) = oHidrantSDO.projecte
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "obra", "")) = oHidrantSDO.obra
                ' fase, fase123 and fase_obra get the fixed values 0, 1 and 0 for every hydrant
                ' inserted here, whatever the input objects hold.
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "fase", "")) = 0
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "fase123", "")) = 1
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "fase_obra", "")) = 0
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "ramal_explotacio", "")) = oHidrantSDO.Ramal_explotacio

                oCursor.InsertFeature(fBuffer)
            Next

            oCursor.Flush()
            If oFC IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(oFC) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oFC)
            If oCursor IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(oCursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oCursor)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            If oFC IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(oFC) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oFC)
            If oCursor IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(oCursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oCursor)
        End Try

    End Sub

    ''' <summary>
    ''' Writes a prepared list of takes to Tomas_Lin_SDO. The open is outside any Try, so a missing
    ''' class raises straight to the caller without a message box.
    ''' </summary>
    Public Sub appendFClass_Tomas_Lin_SDO(lsdoTomas As List(Of cSdo_Tomas_Lin))

        Dim oFC As IFeatureClass = oSDOFWS.OpenFeatureClass("Tomas_Lin_SDO")
        Dim dictFields As Dictionary(Of String, Integer) = Nothing
        Dim fBuffer As IFeatureBuffer = Nothing
        Dim oCursor As IFeatureCursor = Nothing
        ' Setup failures take a different path from row failures. The class is released and the
        ' exception is rethrown to the caller, whereas errors in the loop are only shown by
        ' message box.
        Try
            dictFields = GetFieldIndexDictionary(oFC, "*", True)
            fBuffer = oFC.CreateFeatureBuffer
            oCursor = oFC.Insert(True)
        Catch
            ' No Nothing check is needed, because reaching this Try means OpenFeatureClass
            ' returned.
            If Runtime.InteropServices.Marshal.IsComObject(oFC) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oFC)
            Throw
        End Try
        Try

            For Each otoma As cSdo_Tomas_Lin In lsdoTomas

                fBuffer.Shape = otoma.shape

                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "sguidhidrante", "")) = otoma.sguidhidrante
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "ramal", "")) = otoma.Ramal
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "ramal_explotacio", "")) = otoma.Ramal_explotacio
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "idramal", "")) = otoma.IDRamal
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "red", "")) = otoma.red
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "clave_obra", "")) = otoma.clave_obra

                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "sor_num", "")) = otoma.sor_num
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "sor_tipus", "")) = otoma.sor_tipus
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "explotacio", "")) = otoma.explotacio
                ' agrupacio holds the first seven characters of explotacio, or the whole value
                ' when it is shorter; for example, an explotacio of ten characters is cut to its
                ' first seven.
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "agrupacio", "")) = Left(otoma.explotacio, 7)
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "sor_tag", "")) = otoma.sor_tag
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "sor_instalada", "")) = otoma.sor_instalada
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "sor_dn", "")) = otoma.sor_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vc1", "")) = otoma.vc1
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vc1_tipus", "")) = otoma.vc1_tipus
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vc1_fab", "")) = otoma.vc1_fab
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vc1_dn", "")) = otoma.vc1_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vc1_pn", "")) = otoma.vc1_pn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vc1_indica", "")) = otoma.vc1_indica
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vrp_fab", "")) = otoma.vrp_fab
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vrp_dn", "")) = otoma.vrp_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vrp_pn", "")) = otoma.vrp_pn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vhv_fab", "")) = otoma.vhv_fab
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vhv_dn", "")) = otoma.vhv_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vhv_pn", "")) = otoma.vhv_pn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vhv_nserie", "")) = otoma.vhv_nserie
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vhv_vagulla", "")) = otoma.vhv_vagulla
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vhv_vport", "")) = otoma.vhv_vport
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vl_fab", "")) = otoma.vl_fab
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vl_dn", "")) = otoma.vl_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vl_pn", "")) = otoma.vl_pn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vc2", "")) = otoma.vc2
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vc2_tipus", "")) = otoma.vc2_tipus
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vc2_fab", "")) = otoma.vc2_fab
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vc2_dn", "")) = otoma.vc2_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vc2_pn", "")) = otoma.vc2_pn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "vc2_indica", "")) = otoma.vc2_indica
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "car", "")) = otoma.car
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "car_fab", "")) = otoma.car_fab
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "car_dn", "")) = otoma.car_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "per", "")) = otoma.per
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "per_vtall_tipus", "")) = otoma.per_vtall_tipus
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "per_vtall_dn", "")) = otoma.per_vtall_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "per_vtall_pn", "")) = otoma.per_vtall_pn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "per_vtall_fab", "")) = otoma.per_vtall_fab
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "per_vv", "")) = otoma.per_vv
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "per_vv_vtall_tipus", "")) = otoma.per_vv_vtall_tipus
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "per_vv_dn", "")) = otoma.per_vv_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "per_vv_pn", "")) = otoma.per_vv_pn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "per_vv_fab", "")) = otoma.per_vv_fab
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "per_vv_vb_dn", "")) = otoma.per_vv_vb_dn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "per_vv_vb_pn", "")) = otoma.per_vv_vb_pn
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "fecha_import", "")) = Now
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "publicar", "")) = otoma.publicar
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "rega", "")) = otoma.Rega
                ' The PK is rounded to three decimals, as in the other writers.
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "pk", "")) = Math.Round(otoma.pk, 3)
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "contratista", "")) = otoma.contratista
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "projecte", "")) = otoma.Projecte
                fBuffer.Value(GetFieldIndexOrThrow(dictFields, "obra", "")) = otoma.Obra

                oCursor.InsertFeature(fBuffer)

            Next


            ' Flush writes any rows still held by the buffered cursor before both COM objects are
            ' released.
            oCursor.Flush()
            If oFC IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(oFC) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oFC)
            If oCursor IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(oCursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oCursor)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            If oFC IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(oFC) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oFC)
            If oCursor IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(oCursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oCursor)

        End Try


    End Sub

    ''' <summary>
    ''' Builds the takes for the given shape option and hands them to the list overload.
    ''' </summary>
    Public Sub appendFClass_Tomas_Lin_SDO(shapeOption As cSdo_Tomas_Lin.optShape)

        Dim oTomaLin As New cSdo_Tomas_Lin
        Dim lsdoTomas As List(Of cSdo_Tomas_Lin) = createList_SDO_TomasLin(shapeOption)
        ' Only Nothing is an error. An empty list reaches the writer, which opens the class and
        ' inserts nothing.
        If lsdoTomas Is Nothing Then
            MsgBox("Error creando PPIs de Tomas_Lin!", vbCritical, "SIGOPRAM")
            Exit Sub
        End If

        ' Exceptions raised during setup in the writer are rethrown and are not caught here, so
        ' they reach this method's caller.
        appendFClass_Tomas_Lin_SDO(lsdoTomas)

    End Sub

    ''' <summary>
    ''' Builds the PK list and keeps only the entries whose IDRamal is a key of
    ''' oProjecte.dicTabRamals.
    ''' </summary>
    Public Sub appendFClass_pk_SDO()

        Dim lPks As List(Of cSdo_PK) = createList_SDO_PK()


        If lPks Is Nothing Then
            MsgBox("Error exportando PKs a SDO", vbCritical, "SIGOPRAM")
            Exit Sub
        End If

        Dim lPksAcceptats As New List(Of cSdo_PK)
        ' Unlike the pipe pieces, accepted PKs are not changed. Only their IDRamal is checked, and
        ' unknown branches are dropped without any message.
        For Each oPK In lPks
            Dim oTabRamal As cTab_Ramals
            oProjecte.dicTabRamals.TryGetValue(oPK.IDRamal, oTabRamal)
            If oTabRamal IsNot Nothing Then lPksAcceptats.Add(oPK)
        Next

        ' The filtered list goes to the overload that takes a list, which does the writing.
        appendFClass_pk_SDO(lPksAcceptats)

    End Sub

#End Region

End Class
