' Writes lists of pipeline objects into named feature classes of the workspace held in oSDOFWS.
' Each writer opens its class and builds a name-to-index map of its fields. It then fills one
' reusable feature buffer per object and inserts it through a buffered insert cursor, flushing and
' releasing the COM objects at the end. Wrapper overloads first build or fetch the list (from
' createList helpers or the shared lEjesZM field) and stop with a message box if it is Nothing.
' Filtering uses the shared oProjecte.dicTabRamals and lSDO_publica. Option Compare Text makes
' every string comparison here, such as obra = "SI", case-insensitive.
Option Compare Text

Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports Newtonsoft.Json
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.DataSourcesGDB


Partial Public Class cSDO


    ''' <summary>
    ''' Appends one pk_SDO row per element of lpk. Errors are caught and shown in a message box, so
    ''' the caller gets no exception and cannot tell whether rows were written.
    ''' </summary>
    Public Sub appendFClass_pk_SDO(ByVal lpk As List(Of cSdo_PK))
        Dim oFClass As Geodatabase.IFeatureClass = Nothing
        Dim oFCursor As Geodatabase.IFeatureCursor = Nothing

        Try
            oFClass = oSDOFWS.OpenFeatureClass("pk_SDO")

            ' The field map is built once per call and reused for every row, so the lookups inside
            ' the loop do not query the schema again.
            Dim diccCampos As Dictionary(Of String, Integer) = GetFieldIndexDictionary(oFClass, "*", True)

            ' A single buffer serves all rows. Every field is reassigned on each pass, so no value
            ' from the previous element can leak into the next row.
            Dim oFBuffer As Geodatabase.IFeatureBuffer = oFClass.CreateFeatureBuffer
            ' Passing True requests a buffered insert cursor, which may hold rows in memory until
            ' Flush is called.
            oFCursor = oFClass.Insert(True)

            For Each pk As cSdo_PK In lpk
                oFBuffer.Shape = pk.Shape()
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "idramal", "")) = pk.IDRamal
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "ramal", "")) = pk.Ramal
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "clave_obra", "")) = pk.clave_obra
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "red", "")) = pk.red
                ' The pk is stored rounded to three decimals with Math.Round's default to-even
                ' rule, for example 12.34567 becomes 12.346.
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "pk", "")) = Math.Round(pk.pk, 3)
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "tipus", "")) = pk.Tipus()
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "label", "")) = pk.label
                ' Now() is evaluated per row, so rows from one batch can carry slightly different
                ' import timestamps.
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "fecha_import", "")) = Now()
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "publicar", "")) = pk.publicar
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "contratista", "")) = pk.contratista

                ' Writes the buffer's current values as a new row. The same buffer is then
                ' overwritten for the next element.
                oFCursor.InsertFeature(oFBuffer)
            Next

            ' Flush writes any rows still held by the buffered cursor. It must run before the
            ' cursor is released, or buffered rows may never reach the table.
            oFCursor.Flush()
            ' FinalReleaseComObject drops the runtime wrapper's whole reference count, so neither
            ' object may be used after these lines.
            If (oFClass IsNot Nothing) Then
                If Marshal.IsComObject(oFClass) Then Marshal.FinalReleaseComObject(oFClass)
            End If
            If (oFCursor IsNot Nothing) Then
                If Marshal.IsComObject(oFCursor) Then Marshal.FinalReleaseComObject(oFCursor)
            End If


        Catch ex As Exception
            ' On any failure the message and stack trace are shown, the objects are released, and
            ' the method returns normally.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            If (oFClass IsNot Nothing) Then
                If Marshal.IsComObject(oFClass) Then Marshal.FinalReleaseComObject(oFClass)
            End If
            If (oFCursor IsNot Nothing) Then
                If Marshal.IsComObject(oFCursor) Then Marshal.FinalReleaseComObject(oFCursor)
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Builds the terciarias list with createList_SDO_Terciarias, passing the 3D flag through. It
    ''' then sends that list to both the line-class writer and the PPI-point writer.
    ''' </summary>
    Public Sub appendFClass_Terciarias_SDO(ByVal bUseEjes3rias3D As Boolean)

        Dim lTerciarias As List(Of cSdo_Terciarias) = createList_SDO_Terciarias(bUseEjes3rias3D)

        ' A Nothing list is treated as a creation failure: the user is told and neither table is
        ' touched.
        If (lTerciarias Is Nothing) Then
            MsgBox("Error creando PPIs de Terciarias!", MsgBoxStyle.Critical, "SIGOPRAM")
            Exit Sub
        End If

        ' Collects terciarias whose pk is at most one unit past the length of the eje with the
        ' same IDRamal in lEjesZM. For example, with an eje length of 250.0, a pk of 251.0 is
        ' collected and 251.2 is not; terciarias with no matching eje are not collected.
        Dim lTerciariasNoIncluidas As New List(Of cSdo_Terciarias)

        For Each tercia As cSdo_Terciarias In lTerciarias
            Dim ej As cSDO_Ejes_ZM = lEjesZM.Find(Function(f) f.IDRamal = tercia.IDRamal)
            If (ej IsNot Nothing) Then
                If (tercia.pk <= ej.Shape_Length + 1) Then
                    lTerciariasNoIncluidas.Add(tercia)
                End If
            End If
        Next


        ' Both writers receive the full lTerciarias list. Each catches its own errors, so a
        ' failure writing Terciarias_SDO does not stop TerciariasPPIs_SDO from being written.
        appendFClass_Terciarias_SDO(lTerciarias)
        appendFClass_TerciariasPPIs_SDO(lTerciarias)

    End Sub
    ''' <summary>
    ''' Appends one Terciarias_SDO row per element, taking geometry from each element's Shape. It
    ''' uses the same open, fill, insert, flush and release pattern as the pk writer.
    ''' </summary>
    Public Sub appendFClass_Terciarias_SDO(ByVal l As List(Of cSdo_Terciarias))
        Dim oFClass As Geodatabase.IFeatureClass = Nothing
        Dim oFCursor As Geodatabase.IFeatureCursor = Nothing

        Try
            oFClass = oSDOFWS.OpenFeatureClass("Terciarias_SDO")

            Dim diccCampos As Dictionary(Of String, Integer) = GetFieldIndexDictionary(oFClass, "*", True)

            Dim oFBuffer As Geodatabase.IFeatureBuffer = oFClass.CreateFeatureBuffer
            oFCursor = oFClass.Insert(True)

            For Each tercia As cSdo_Terciarias In l
                oFBuffer.Shape = tercia.Shape
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "idramal", "")) = tercia.IDRamal
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "ramal", "")) = tercia.Ramal
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "ramal_explotacio", "")) = tercia.Ramal_explotacio
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "clave_obra", "")) = tercia.Clave_obra
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "red", "")) = tercia.red
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "pk", "")) = Math.Round(tercia.pk, 3)
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "tub_Material", "")) = tercia.tub_Material
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "explotacio", "")) = tercia.explotacio
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "rega", "")) = tercia.rega

                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "fecha_import", "")) = Now()
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "publicar", "")) = tercia.publicar
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "contratista", "")) = tercia.contratista
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "projecte", "")) = tercia.projecte
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "obra", "")) = tercia.obra

                oFCursor.InsertFeature(oFBuffer)
            Next

            oFCursor.Flush()
            If (oFClass IsNot Nothing) Then
                If Marshal.IsComObject(oFClass) Then Marshal.FinalReleaseComObject(oFClass)
            End If
            If (oFCursor IsNot Nothing) Then
                If Marshal.IsComObject(oFCursor) Then Marshal.FinalReleaseComObject(oFCursor)
            End If


        Catch ex As Exception
            ' Errors are reported and swallowed here, which lets the caller go on to the PPI
            ' writer.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            If (oFClass IsNot Nothing) Then
                If Marshal.IsComObject(oFClass) Then Marshal.FinalReleaseComObject(oFClass)
            End If
            If (oFCursor IsNot Nothing) Then
                If Marshal.IsComObject(oFCursor) Then Marshal.FinalReleaseComObject(oFCursor)
            End If
        End Try


    End Sub
    ''' <summary>
    ''' Returns a point without Z when the input is Z-aware, and otherwise returns the input object
    ''' itself. A Nothing input fails at the ZAware read and ends in the catch, which shows a
    ''' message and returns Nothing.
    ''' </summary>
    Public Function ConvertPoint3DTo2D(ByVal point3D As IPoint) As IPoint
        Try
            Dim pointZAware As IZAware = point3D
            If pointZAware.ZAware Then
                Dim point2D As IPoint = New PointClass
                ' Only X and Y are copied onto the new point; nothing else from the source is set
                ' on it here.
                point2D.PutCoords(point3D.X, point3D.Y)

                pointZAware = point2D
                ' Clearing ZAware on the new point makes the returned geometry explicitly 2D.
                pointZAware.ZAware = False

                Return point2D
            Else
                Return point3D
            End If
        Catch ex As Exception
            MsgBox("Error al convertir punto 3D a 2D: " & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends one TerciariasPPIs_SDO row per terciaria, using the element's ptPPi point instead of
    ''' its Shape as geometry.
    ''' </summary>
    Public Sub appendFClass_TerciariasPPIs_SDO(ByVal l As List(Of cSdo_Terciarias))
        Dim oFClass As Geodatabase.IFeatureClass = Nothing
        Dim oFCursor As Geodatabase.IFeatureCursor = Nothing

        Try
            oFClass = oSDOFWS.OpenFeatureClass("TerciariasPPIs_SDO")

            Dim diccCampos As Dictionary(Of String, Integer) = GetFieldIndexDictionary(oFClass, "*", True)

            Dim oFBuffer As Geodatabase.IFeatureBuffer = oFClass.CreateFeatureBuffer
            oFCursor = oFClass.Insert(True)

            For Each tercia As cSdo_Terciarias In l
                ' Any Z-aware ptPPi is flattened first. If the conversion fails, its Nothing
                ' result is assigned as the shape as is.
                oFBuffer.Shape = ConvertPoint3DTo2D(tercia.ptPPi)
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "idramal", "")) = tercia.IDRamal
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "ramal", "")) = tercia.Ramal
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "ramal_explotacio", "")) = tercia.Ramal_explotacio
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "clave_obra", "")) = tercia.Clave_obra
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "red", "")) = tercia.red
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "pk", "")) = Math.Round(tercia.pk, 3)
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "tub_Material", "")) = tercia.tub_Material
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "explotacio", "")) = tercia.explotacio
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "rega", "")) = tercia.rega

                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "fecha_import", "")) = Now()
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "publicar", "")) = tercia.publicar
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "contratista", "")) = tercia.contratista
                ' tag_obra is filled from explotacio, the same value written to the explotacio
                ' field above.
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "tag_obra", "")) = tercia.explotacio


                oFCursor.InsertFeature(oFBuffer)
            Next

            oFCursor.Flush()
            If (oFClass IsNot Nothing) Then
                If Marshal.IsComObject(oFClass) Then Marshal.FinalReleaseComObject(oFClass)
            End If
            If (oFCursor IsNot Nothing) Then
                If Marshal.IsComObject(oFCursor) Then Marshal.FinalReleaseComObject(oFCursor)
            End If


        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            If (oFClass IsNot Nothing) Then
                If Marshal.IsComObject(oFClass) Then Marshal.FinalReleaseComObject(oFClass)
            End If
            If (oFCursor IsNot Nothing) Then
                If Marshal.IsComObject(oFCursor) Then Marshal.FinalReleaseComObject(oFCursor)
            End If
        End Try


    End Sub
    ''' <summary>
    ''' Builds movement-of-earth PPIs from the pipe sections, keeps those whose ramal exists in the
    ''' project, and writes the kept set to two feature classes in turn.
    ''' </summary>
    Public Sub appendFClass_PPI_MovTerras(ByVal lTramosTuberias As List(Of cSdo_TramosTuberia))

        Dim lPPI_MovTerras As List(Of cSdo_PPI_MovTerras) = CreateList_SDO_PPI_MovTerras(lTramosTuberias)

        If (lPPI_MovTerras Is Nothing) Then
            MsgBox("Error creando PPIs de Movimiento de Tierras", MsgBoxStyle.Critical, "SIGOPRAM")
            Exit Sub
        End If

        Dim lPPI_MovTerrasIncluidos As New List(Of cSdo_PPI_MovTerras)

        For Each ppi As cSdo_PPI_MovTerras In lPPI_MovTerras

            Dim oRamal As cTab_Ramals
            ' TryGetValue leaves oRamal as Nothing for an unknown IDRamal, so only PPIs whose
            ' ramal is registered in dicTabRamals are kept.
            oProjecte.dicTabRamals.TryGetValue(ppi.IDRamal, oRamal)
            If (oRamal IsNot Nothing) Then
                lPPI_MovTerrasIncluidos.Add(ppi)
            End If
        Next


        Dim oFClass As Geodatabase.IFeatureClass = Nothing
        Dim oFCursor As Geodatabase.IFeatureCursor = Nothing

        Try
            ' Pass 1 writes MovTerras_SDO and pass 2 writes TramosTuberias_SDO, each receiving the
            ' same filtered list.
            For fTab = 1 To 2
                If (fTab = 1) Then
                    oFClass = oSDOFWS.OpenFeatureClass("MovTerras_SDO")
                Else
                    oFClass = oSDOFWS.OpenFeatureClass("TramosTuberias_SDO")
                End If

                Dim oFBuffer As Geodatabase.IFeatureBuffer = oFClass.CreateFeatureBuffer
                oFCursor = oFClass.Insert(True)

                ' The field map is rebuilt for each class because the two tables can place the
                ' same field names at different indexes.
                Dim diccCampos As Dictionary(Of String, Integer) = GetFieldIndexDictionary(oFClass, "*", True)

                For Each ppi As cSdo_PPI_MovTerras In lPPI_MovTerrasIncluidos

                    Dim ptGeo As IPoint = ppi.Shape

                    oFBuffer.Shape = ppi.Shape
                    oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "idramal", "")) = ppi.IDRamal
                    oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "ramal", "")) = ppi.Ramal
                    oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "clave_obra", "")) = ppi.clave_obra
                    oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "red", "")) = ppi.red
                    oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "pk", "")) = Math.Round(ppi.pk, 3)
                    ' pki and pkf are rounded to three decimals like pk, for example 100.00049
                    ' becomes 100.0.
                    oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "pki", "")) = Math.Round(ppi.pki, 3)
                    oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "pkf", "")) = Math.Round(ppi.pkf, 3)
                    oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "fecha_import", "")) = Now()
                    oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "publicar", "")) = ppi.publicar
                    oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "contratista", "")) = ppi.contratista
                    oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "tub_material", "")) = ppi.TubMaterial
                    oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "tipus_tuberia", "")) = ppi.Tipus_tuberial
                    ' Every row starts with fase 0 and fase123 1, whatever the input.
                    oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "fase", "")) = 0
                    oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "fase123", "")) = 1
                    oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "ramal_explotacio", "")) = ppi.Ramal_explotacio

                    oFCursor.InsertFeature(oFBuffer)
                Next

                ' Each table is flushed and its objects released before the next pass opens the
                ' other class into the same variables.
                oFCursor.Flush()
                If (oFClass IsNot Nothing) Then
                    If Marshal.IsComObject(oFClass) Then Marshal.FinalReleaseComObject(oFClass)
                End If
                If (oFCursor IsNot Nothing) Then
                    If Marshal.IsComObject(oFCursor) Then Marshal.FinalReleaseComObject(oFCursor)
                End If
            Next
        Catch ex As Exception
            ' One catch covers both passes, so an error while writing MovTerras_SDO means
            ' TramosTuberias_SDO is not written at all.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            If (oFClass IsNot Nothing) Then
                If Marshal.IsComObject(oFClass) Then Marshal.FinalReleaseComObject(oFClass)
            End If
            If (oFCursor IsNot Nothing) Then
                If Marshal.IsComObject(oFCursor) Then Marshal.FinalReleaseComObject(oFCursor)
            End If
        End Try



    End Sub
    ''' <summary>
    ''' Exports the ejes already held in the shared lEjesZM field. If that field is Nothing, the
    ''' user is told and nothing is written.
    ''' </summary>
    Public Sub appendFClass_Ejes_ZM_SDO()
        Dim l As List(Of cSDO_Ejes_ZM) = lEjesZM

        If (l Is Nothing) Then
            MsgBox("Error exportando Ejes_ZM a SDO", MsgBoxStyle.Critical, "SIGOPRAM")
            Exit Sub
        End If


        appendFClass_Ejes_ZM_SDO(l)

    End Sub

    ''' <summary>
    ''' Appends one Ejes_ZM_SDO row per eje whose ramal is registered, rewriting each line's M
    ''' values from that ramal's start pk before insertion.
    ''' </summary>
    Public Sub appendFClass_Ejes_ZM_SDO(ByVal l As List(Of cSDO_Ejes_ZM))
        Dim oFClass As Geodatabase.IFeatureClass = Nothing
        Dim oFCursor As Geodatabase.IFeatureCursor = Nothing

        Try
            oFClass = oSDOFWS.OpenFeatureClass("Ejes_ZM_SDO")

            Dim diccCampos As Dictionary(Of String, Integer) = GetFieldIndexDictionary(oFClass, "*", True)

            Dim oFBuffer As Geodatabase.IFeatureBuffer = oFClass.CreateFeatureBuffer
            oFCursor = oFClass.Insert(True)

            For Each eje As cSDO_Ejes_ZM In l

                ' The shape is assigned before the ramal check. A skipped eje never reaches
                ' InsertFeature, and the next eje overwrites the shape.
                oFBuffer.Shape = eje.Shape

                ' An eje whose IDRamal has no entry in dicTabRamals is skipped, because pkini is
                ' needed to recalculate M.
                Dim oRamal As cTab_Ramals
                'Modificamos la geometría. asignamos PK inicial
                oProjecte.dicTabRamals.TryGetValue(eje.IDRamal, oRamal)
                If (oRamal Is Nothing) Then
                    Continue For
                End If

                'Recalcular ZM respecto al origen.
                ModVar.g_oGlobalsArcGis.SetMAsDistance(oFBuffer.Shape, oRamal.pkini)


                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "idramal", "")) = eje.IDRamal
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "ramal", "")) = eje.Ramal
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "ramal_explotacio", "")) = eje.Ramal_explotacio
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "clave_obra", "")) = eje.Clave_obra
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "red", "")) = eje.red
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "fecha_import", "")) = Now()
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "publicar", "")) = eje.publicar
                ' pkinicial is written from the eje's own pkIniRamal, while the M recalculation
                ' above uses the registered ramal's pkini.
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "pkinicial", "")) = eje.pkIniRamal
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "contratista", "")) = eje.contratista
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "projecte", "")) = eje.projecte
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "obra", "")) = eje.obra
                ' As for pipe sections and stations: "SI" for an obra "SI" in any case, else "NO".
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "executat", "")) = If(eje.obra = "SI", "SI", "NO")
                ' Builds a combined key from clave_obra, red and IDRamal joined by underscores,
                ' for example "A12", 3 and 7 give "A12_3_7".
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "idramalglobal", "")) = eje.Clave_obra & "_" & eje.red & "_" & eje.IDRamal

                oFCursor.InsertFeature(oFBuffer)
            Next

            oFCursor.Flush()
            If (oFClass IsNot Nothing) Then
                If Marshal.IsComObject(oFClass) Then Marshal.FinalReleaseComObject(oFClass)
            End If
            If (oFCursor IsNot Nothing) Then
                If Marshal.IsComObject(oFCursor) Then Marshal.FinalReleaseComObject(oFCursor)
            End If


        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            If (oFClass IsNot Nothing) Then
                If Marshal.IsComObject(oFClass) Then Marshal.FinalReleaseComObject(oFClass)
            End If
            If (oFCursor IsNot Nothing) Then
                If Marshal.IsComObject(oFCursor) Then Marshal.FinalReleaseComObject(oFCursor)
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Builds the parcela list with createList_SDO_Parcelas. A Nothing list is reported as an
    ''' error; otherwise the list is handed to the writer overload.
    ''' </summary>
    Public Sub appendFClass_Parcelas_SDO()
        Dim l As List(Of cSDO_Parcelas) = createList_SDO_Parcelas()

        If (l Is Nothing) Then
            MsgBox("Error exportando Parcelas a SDO", MsgBoxStyle.Critical, "SIGOPRAM")
            Exit Sub
        End If


        appendFClass_Parcelas_SDO(l)

    End Sub

    ''' <summary>
    ''' Appends one Parcelas_SDO row per parcela. Field names whose lookup returns -1 are recorded
    ''' so the error message can list them.
    ''' </summary>
    Public Sub appendFClass_Parcelas_SDO(ByVal l As List(Of cSDO_Parcelas))
        Dim oFClass As Geodatabase.IFeatureClass = Nothing
        Dim oFCursor As Geodatabase.IFeatureCursor = Nothing
        ' strError accumulates comma-terminated field names over every parcela processed and is
        ' only shown if an exception occurs.
        Dim strError As String = ""

        Try
            oFClass = oSDOFWS.OpenFeatureClass("Parcelas_SDO")

            Dim diccCampos As Dictionary(Of String, Integer) = GetFieldIndexDictionary(oFClass, "*", True)

            Dim oFBuffer As Geodatabase.IFeatureBuffer = oFClass.CreateFeatureBuffer
            oFCursor = oFClass.Insert(True)

            Dim sCampo As String

            For Each parcela As cSDO_Parcelas In l
                oFBuffer.Shape = parcela.Shape
                sCampo = "idramal"
                ' Each field is checked before it is written, so a -1 lookup is recorded in
                ' strError before the write that uses it. If the lookup throws instead of
                ' returning -1, nothing is recorded.
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "idramal", "")) = parcela.IDRamal
                sCampo = "ramal"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "ramal", "")) = parcela.Ramal
                sCampo = "ramal_explotacio"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                ' ramal_explotacio is taken from element 1 of GetNomRamal's result for the
                ' parcela's IDRamal, not from a property of the parcela.
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "ramal_explotacio", "")) = GetNomRamal(parcela.IDRamal)(1)
                sCampo = "clave_obra"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "clave_obra", "")) = parcela.Clave_obra
                sCampo = "red"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "red", "")) = parcela.red
                sCampo = "Agrupacion"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "Agrupacion", "")) = parcela.Agrupacion
                sCampo = "Explotacion"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "Explotacion", "")) = parcela.Explotacion
                sCampo = "SIT_ID"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "SIT_ID", "")) = parcela.SIT_ID
                sCampo = "SIT_Link"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "SIT_Link", "")) = parcela.SIT_Link
                sCampo = "SIT_Nom"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "SIT_Nom", "")) = parcela.SIT_Nom
                sCampo = "SIT_Rega"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "SIT_Rega", "")) = parcela.SIT_Rega
                sCampo = "SIT_Tel"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "SIT_Tel", "")) = parcela.SIT_Tel
                sCampo = "Area_neta"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "Area_neta", "")) = parcela.area_neta
                sCampo = "pk"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "pk", "")) = Math.Round(parcela.pk, 3)
                sCampo = "fecha_import"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "fecha_import", "")) = Now()
                sCampo = "publicar"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "publicar", "")) = parcela.publicar
                sCampo = "clave_aux"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "clave_aux", "")) = parcela.Clave_aux
                sCampo = "contratista"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "contratista", "")) = parcela.contratista
                sCampo = "projecte"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "projecte", "")) = parcela.Projecte
                sCampo = "obra"
                If (GetFieldIndexOrThrow(diccCampos, sCampo, "") = -1) Then
                    strError += sCampo + ","
                End If
                oFBuffer.Value(GetFieldIndexOrThrow(diccCampos, "obra", "")) = parcela.Obra

                oFCursor.InsertFeature(oFBuffer)
            Next

            oFCursor.Flush()
            If (oFClass IsNot Nothing) Then
                If Marshal.IsComObject(oFClass) Then Marshal.FinalReleaseComObject(oFClass)
            End If
            If (oFCursor IsNot Nothing) Then
                If Marshal.IsComObject(oFCursor) Then Marshal.FinalReleaseComObject(oFCursor)
            End If


        Catch ex As Exception
            ' The "Falta campo: " prefix is added only when at least one name was recorded, giving
            ' for example "Falta campo: SIT_Tel," followed by the exception text.
            If (strError <> "") Then
                strError = "Falta campo: " + strError
            End If
            MsgBox(strError + vbCrLf + ex.Message & vbCrLf & ex.StackTrace)
            If (oFClass IsNot Nothing) Then
                If Marshal.IsComObject(oFClass) Then Marshal.FinalReleaseComObject(oFClass)
            End If
            If (oFCursor IsNot Nothing) Then
                If Marshal.IsComObject(oFCursor) Then Marshal.FinalReleaseComObject(oFCursor)
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Decides "SI" or "NO" for publishing an element at a given pk of a ramal. The answer is based
    ''' on the first lSDO_publica entry for that ramal and the per-type flags of that entry.
    ''' </summary>
    Private Function SetPublica(ByVal idramal As Integer, ByVal pk As Double, ByVal tipoElementoSDo As TipoSDOElement) As String

        ' Find returns only the first entry with this IDramal, so any later duplicates for the
        ' same ramal are ignored.
        Dim publi As cSDO_Publica = lSDO_publica.Find(Function(f) f.IDramal = idramal)

        ' The default of "NO" covers three cases: no entry for the ramal, an entry not marked
        ' "SI", or a pk outside the entry's range.
        Dim sPublicar As String = "NO"

        If (publi IsNot Nothing) Then
            If (publi.publicar = "SI") Then
                'Si tiene define PK inicio y fin estan dentro.
                If (pk >= publi.pki And pk <= publi.pkf) Then
                    ' Four element types follow their own flag in the entry. EjesZM and every type
                    ' not listed are always published once the ramal and range checks pass.
                    Select Case tipoElementoSDo
                        Case TipoSDOElement.Estaciones

                            sPublicar = If(publi.estaciones, "SI", "NO")
                        Case TipoSDOElement.Hidrantes
                            sPublicar = If(publi.hidrantes, "SI", "NO")
                        Case TipoSDOElement.MovTerrasPPI
                            sPublicar = If(publi.movterrasPPI, "SI", "NO")
                        Case TipoSDOElement.ColocaTuberiaPPI
                            sPublicar = If(publi.colocaTuberiasPPI, "SI", "NO")
                        Case TipoSDOElement.EjesZM
                            sPublicar = "SI"
                        Case Else
                            sPublicar = "SI"
                    End Select


                End If
            End If
        End If

        Return sPublicar

    End Function

End Class
