' Builds the contents of the SDO file geodatabase for the project. GeneraBD first checks the
' structure in its own transaction. It then clears existing classes and appends the layers in a
' second transaction, from the context layers (ejes, pks, terciarias, parcelas, acometidas, ejes
' de desagüe, recintos) through the network layers, with seccionamientos last. Each layer follows
' one pattern: a createList_ function maps project objects from oProjecte to SDO element objects,
' skipping those whose clave de obra comes back as "?"; an optional pass filters by the ramal's
' eje in lEjesZM; and an appendFClass_ overload writes the elements through a buffered insert
' cursor and releases the COM objects. Class-level state (oSDOFWS, lEjesZM, lTramosTuberias,
' lSdo_Estaciones) links the steps, so the order of calls in GeneraBD matters. Option Compare Text
' makes the string comparisons here case-insensitive, including the "?", "HID", "PER", "D" and
' "SEC" tests.
Option Compare Text

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.GeoDatabaseDistributed
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Microsoft.office
Imports System.Runtime.InteropServices

Imports SIGOPRAM_MAIN

Partial Public Class cSDO

    ''' <summary>
    ''' Crea una GDB en el directorio especificado con las consideraciones  de informar hidrantes y tipo de conexion a tomas
    ''' </summary>
    Friend Sub GeneraBD(ByVal tOpt As cSdo_Tomas_Lin.optShape, ByVal borrarExistentes As Boolean, Optional ByRef bNoErrors As Boolean = False,
                        Optional ByVal bInformaHidrantesNoExecutados As Boolean = False, Optional bUseEjes3rias3D As Boolean = False)
        ' Set to False up front so the caller sees False whenever the method leaves through the
        ' Catch; it turns True only after the second commit returns.
        bNoErrors = False ' mientras no llegue al final con éxito de creación de todas las capas
        Dim oTransactions As ITransactions
        Try
            ' Stored in the class-level flag bInformarTodosHidrantes before any layer is built, so
            ' it is already in place for the steps that follow.
            bInformarTodosHidrantes = bInformaHidrantesNoExecutados

            'iniciamos llamada de transaccion
            oTransactions = CType(Me.oSDOFWS, ESRI.ArcGIS.Geodatabase.ITransactions)
            ' The workspace oSDOFWS is cast to ITransactions. The structure check runs in its own
            ' transaction and is committed before any data is touched, so an abort during the load
            ' below rolls back only the second transaction.
            oTransactions.StartTransaction()

            checkSDOStructure()

            oTransactions.CommitTransaction()


            ' Second transaction holding all deletes and appends. Several append steps shown in
            ' this file catch their own errors and only show a message, so those failures do not
            ' reach the Catch below and the transaction still commits; only exceptions that escape
            ' a step cause the abort.
            oTransactions.StartTransaction()

            'obtenemos la densidad de puntos de cada tramo (para informar la densidad en altas-Bajas
            GetDensidadPPis()

            'Borramos las clases base existentes. Esta acción podría estar desabilitada desde el formulario
            deleteSDO_FClasses(True, borrarExistentes)

            'creamos la componete de contexto del poryecto (ejes, parceles, PK, acometidas...)
            'añadimos los elementos de la red hidraulica
            AppendSDO_FClassesContexto(bUseEjes3rias3D)

            'Tramos de tubería
            appendFClass_TramosTuberias_SDO(lTramosTuberias)

            ' lTramosTuberias is read both by the tramos layer above and by this step;
            ' creaTramosTuberias is where that list is replaced with the tramos filtered against
            ' the ejes.
            appendFClass_PPI_MovTerras(Me.lTramosTuberias)

            appendFClass_Hidrantes_SDO(True)

            appendFClass_Tomas_Lin_SDO(tOpt)

            ' appendFClass_Secciona_SDO reads lSdo_Estaciones, so it stays after this estaciones
            ' step.
            appendFClass_Estaciones_SDO(True)

            appendFClass_Desagues_SDO()

            appendFClass_Ventosas_SDO()

            appendFClass_Genericas_SDO()

            ' Runs last and builds seccionamientos only from the entries of lSdo_Estaciones whose
            ' IDFuncion is "SEC", together with their equipment rows.
            appendFClass_Secciona_SDO()

            oTransactions.CommitTransaction()
            ' Reached only when no exception escaped any step, so the success message below always
            ' follows a successful commit.
            bNoErrors = True
            If bNoErrors = True Then
                MsgBox("Base de datos creada: " & Me.sPathSDOgdb, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "SIGOPRAM")
            End If

        Catch ex As Exception
            ' The message and stack trace come first, then the target path, and only after both
            ' dialogs are closed is the open transaction aborted.
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
            MsgBox("ERROR creando : " & sPathSDOgdb, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "SIGOPRAM")
            ' Aborts whichever transaction is open at the moment of failure, either the structure
            ' check or the data load; a committed structure check is not undone.
            oTransactions.AbortTransaction()
        End Try

    End Sub

    ''' <summary>
    ''' Appends the context layers in a fixed order. In GeneraBD it runs inside the data
    ''' transaction, after deleteSDO_FClasses. bUseEjes3rias3D is only forwarded to the terciarias
    ''' step.
    ''' </summary>
    Public Sub AppendSDO_FClassesContexto(bUseEjes3rias3D As Boolean)
        'creamos la componete de contexto del poryecto (ejes, parceles, PK, acometidas...)
        appendFClass_Ejes_ZM_SDO()

        'pks en los ejes
        appendFClass_pk_SDO()
        'Terciarias
        appendFClass_Terciarias_SDO(bUseEjes3rias3D)

        ' añade las clases relacionadas con el Terreno (parcelas, acometidas)
        appendFClass_Parcelas_SDO()
        appendFClass_Acometidas_SDO()
        '60 Ejes Desague 
        appendFClass_Ejes_Desagues_SDO()

        'añade los recintos disponibles para procheo....
        appendFClass_Recintos_SDO()
    End Sub


    ''' <summary>
    ''' Builds the recinto elements and hands them to the Recintos_SDO writer; a Nothing list stops
    ''' the step with a critical message and nothing is written.
    ''' </summary>
    Private Sub appendFClass_Recintos_SDO()
        Dim lsdoElements = createList_SDO_Recintos()
        If lsdoElements Is Nothing Then
            MsgBox("Error creando capa de Recintos!", MsgBoxStyle.Critical, "SIGOPRAM")
            Exit Sub
        End If

        ' quitamos de la lista aquellos que han quedado fuera del EJE (pKmax > LEje_Oficial)
        Dim lRecintos As List(Of cSdo_Recintos) = New List(Of cSdo_Recintos)
        For Each rec As cSdo_Recintos In lsdoElements
            Dim oEje = lEjesZM.Find(Function(x) x.IDRamal = rec.IDRamal)
            If Not oEje Is Nothing Then
                If rec.pk <= (oEje.Shape_Length + 1) Then
                    lRecintos.Add(rec)
                End If
            End If
        Next


        'preservamos todos recintos
        appendFClass_Recintos_SDO(lsdoElements)
    End Sub


    ''' <summary>
    ''' Writes each recinto as one feature into Recintos_SDO. A single feature buffer is reused for
    ''' all rows, and each mapped field is overwritten on every pass, so no value carries over from
    ''' the previous recinto.
    ''' </summary>
    Private Sub appendFClass_Recintos_SDO(ByVal l As List(Of cSdo_Recintos))
        Dim oFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pTinCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Try
            oFClass = Me.oSDOFWS.OpenFeatureClass("Recintos_SDO")


            ' The name-to-index dictionary is built once per class before the loop, so each row
            ' does dictionary lookups instead of searching the field list again.
            Dim dFieldIndexDictionary = GetFieldIndexDictionary(oFClass, "*", True)

            Dim pTinRowBuffer As ESRI.ArcGIS.Geodatabase.IFeatureBuffer
            pTinRowBuffer = oFClass.CreateFeatureBuffer
            ' Insert(True) asks for a buffered insert cursor: features collect in memory and are
            ' written in batches, which is why Flush is needed after the loop.
            pTinCursor = oFClass.Insert(True)

            For Each sdoElement As cSdo_Recintos In l
                pTinRowBuffer.Shape = sdoElement.Shape

                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "idramal", "")) = sdoElement.IDRamal
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "ramal", "")) = sdoElement.Ramal
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "clave_obra", "")) = sdoElement.clave_obra
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "red", "")) = sdoElement.red
                ' The pk is stored rounded to three decimals, e.g. 152.34567 is written as
                ' 152.346.
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "pk", "")) = Math.Round(sdoElement.pk, 3)
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "Tipo", "")) = sdoElement.tipo

                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "tag", "")) = sdoElement.tag


                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "agrupacion", "")) = sdoElement.Agrupacio
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "explotacion", "")) = sdoElement.Explotacio

                'entidad que crea el registro de modif
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "fecha_import", "")) = Now

                'informamos elpublicar
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "publicar", "")) = sdoElement.publicar

                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "contratista", "")) = sdoElement.contratista
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "projecte", "")) = sdoElement.projecte
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "obra", "")) = sdoElement.obra


                pTinCursor.InsertFeature(pTinRowBuffer)
            Next
            ' Flush writes any features still held in the cursor's buffer before the cursor is
            ' released.
            pTinCursor.Flush()

            ' FinalReleaseComObject drops the runtime wrapper at once, so the class and cursor do
            ' not keep geodatabase resources until garbage collection; the Catch repeats the
            ' release so a failure in the middle of the loop also frees them.
            If Not oFClass Is Nothing AndAlso Marshal.IsComObject(oFClass) Then Marshal.FinalReleaseComObject(oFClass)
            If Not pTinCursor Is Nothing AndAlso Marshal.IsComObject(pTinCursor) Then Marshal.FinalReleaseComObject(pTinCursor)
        Catch ex As Exception
            ' Errors while writing end the loop but are not rethrown, so GeneraBD moves on to the
            ' next layer and features already flushed remain.
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
            If Not oFClass Is Nothing AndAlso Marshal.IsComObject(oFClass) Then Marshal.FinalReleaseComObject(oFClass)
            If Not pTinCursor Is Nothing AndAlso Marshal.IsComObject(pTinCursor) Then Marshal.FinalReleaseComObject(pTinCursor)
        End Try
    End Sub

    ''' <summary>
    ''' Maps each cRecintos returned by oProjecte.GetListRecintos for the current red
    ''' (oProjecte.sRED) into a cSdo_Recintos. Entries whose ramal yields "?" from getClave_Obra are
    ''' skipped, and the ramal name is the first element returned by GetNomRamal.
    ''' </summary>
    Private Function createList_SDO_Recintos() As List(Of cSdo_Recintos)
        Dim lsdoElements As List(Of cSdo_Recintos) = New List(Of cSdo_Recintos)
        Dim l = oProjecte.GetListRecintos(oProjecte.sRED)
        For Each ele As cRecintos In l
            Dim clave_obra = getClave_Obra(ele.IDRamal)
            If clave_obra = "?" Then
            Else
                Dim newElement As cSdo_Recintos = New cSdo_Recintos
                newElement.Shape = ele.shape
                newElement.IDRamal = ele.IDRamal
                newElement.Ramal = GetNomRamal(newElement.IDRamal)(0)
                newElement.pk = ele.pk
                newElement.clave_obra = clave_obra
                newElement.red = ele.Red
                newElement.tipo = ele.tipo
                newElement.tag = ele.Tag
                newElement.Agrupacio = ele.Agrupacio
                newElement.Explotacio = ele.Explotacio
                newElement.contratista = ele.Contratista
                ' Chooses the publicar rule by tipo: "HID" uses the hidrantes rule, "PER" keeps
                ' whatever publicar the new cSdo_Recintos starts with, and anything else uses the
                ' estaciones rule. Because of Option Compare Text, a tipo of "hid" also takes the
                ' first branch.
                If newElement.tipo = "HID" Then
                    newElement.publicar = SetPublica(newElement.IDRamal, newElement.pk, TipoSDOElement.Hidrantes)
                ElseIf newElement.tipo = "PER" Then
                    'no hay vuelta atrás
                Else
                    newElement.publicar = SetPublica(newElement.IDRamal, newElement.pk, TipoSDOElement.Estaciones)
                End If
                lsdoElements.Add(newElement)
            End If
        Next
        Return lsdoElements
    End Function


    ''' <summary>
    ''' Same pipeline for Ejes_Desagues_SDO: build the elements from the drainage arcs, filter them
    ''' against the ejes, then write only the filtered list.
    ''' </summary>
    Private Sub appendFClass_Ejes_Desagues_SDO()
        Dim lsdoElements = createList_SDO_Ejes_Desagues()
        If lsdoElements Is Nothing Then
            MsgBox("Error creando capa de Ejes_Desagues!", MsgBoxStyle.Critical, "SIGOPRAM")
            Exit Sub
        End If

        ' quitamos de la lista aquellos que han quedado fuera del EJE (pKmax > LEje_Oficial)
        Dim lEjesDesagues As List(Of cSDO_Ejes_Desagues) = New List(Of cSDO_Ejes_Desagues)
        ' Keeps an element only when its ramal has an eje in lEjesZM and its pk is at most one
        ' unit past that eje's Shape_Length. For example, with Shape_Length 1200, pk 1200.8 is
        ' kept and pk 1201.5 is dropped; a ramal with no eje loses all of its elements.
        For Each rec As cSDO_Ejes_Desagues In lsdoElements
            Dim oEje = lEjesZM.Find(Function(w) w.IDRamal = rec.IDRamal)
            If Not oEje Is Nothing Then
                If rec.pk <= (oEje.Shape_Length + 1) Then
                    lEjesDesagues.Add(rec)
                End If
            End If
        Next

        appendFClass_Ejes_Desagues_SDO(lEjesDesagues)
    End Sub

    ''' <summary>
    ''' Writes each filtered drainage axis as a feature into Ejes_Desagues_SDO, with the same reused
    ''' buffer, buffered cursor, flush and COM release pattern as the recintos writer.
    ''' </summary>
    Private Sub appendFClass_Ejes_Desagues_SDO(ByVal l As List(Of cSDO_Ejes_Desagues))
        Dim oFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pTinCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Try
            oFClass = Me.oSDOFWS.OpenFeatureClass("Ejes_Desagues_SDO")


            Dim dFieldIndexDictionary = GetFieldIndexDictionary(oFClass, "*", True)

            Dim pTinRowBuffer As ESRI.ArcGIS.Geodatabase.IFeatureBuffer
            pTinRowBuffer = oFClass.CreateFeatureBuffer
            pTinCursor = oFClass.Insert(True)

            For Each sdoElement As cSDO_Ejes_Desagues In l
                pTinRowBuffer.Shape = sdoElement.Shape
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "idramal", "")) = sdoElement.IDRamal
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "ramal", "")) = sdoElement.Ramal
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "clave_obra", "")) = sdoElement.Clave_obra
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "red", "")) = sdoElement.red

                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "pk", "")) = Math.Round(sdoElement.pk, 3)
                ' The pipe material comes straight from the arc's TUB_Material through
                ' createList_SDO_Ejes_Desagues.
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "tub_Material", "")) = sdoElement.tub_Material

                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "tag", "")) = sdoElement.tag


                'entidad que crea el registro de modif
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "fecha_import", "")) = Now

                'informamos elpublicar
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "publicar", "")) = sdoElement.publicar

                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "contratista", "")) = sdoElement.contratista
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "projecte", "")) = sdoElement.projecte
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "obra", "")) = sdoElement.obra

                pTinCursor.InsertFeature(pTinRowBuffer)
            Next
            pTinCursor.Flush()

            ' Both COM objects are released on success and again in the Catch, so the class and
            ' cursor are freed however the loop ends.
            If Not oFClass Is Nothing AndAlso Marshal.IsComObject(oFClass) Then Marshal.FinalReleaseComObject(oFClass)
            If Not pTinCursor Is Nothing AndAlso Marshal.IsComObject(pTinCursor) Then Marshal.FinalReleaseComObject(pTinCursor)
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
            If Not oFClass Is Nothing AndAlso Marshal.IsComObject(oFClass) Then Marshal.FinalReleaseComObject(oFClass)
            If Not pTinCursor Is Nothing AndAlso Marshal.IsComObject(pTinCursor) Then Marshal.FinalReleaseComObject(pTinCursor)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one element per project arc whose TIPUS is "D"; FindAll uses a string comparison, so
    ''' "d" matches as well.
    ''' </summary>
    Private Function createList_SDO_Ejes_Desagues() As List(Of cSDO_Ejes_Desagues)
        Dim lsdoElements As List(Of cSDO_Ejes_Desagues) = New List(Of cSDO_Ejes_Desagues)

        For Each arc As cArcos In oProjecte.lArcos.FindAll(Function(w) w.TIPUS = "D")
            ' Arcs whose ramal gives "?" from getClave_Obra produce no element.
            Dim clave_obra = getClave_Obra(arc.iRamalId)
            If clave_obra = "?" Then
            Else
                Dim newElement As cSDO_Ejes_Desagues = New cSDO_Ejes_Desagues
                newElement.Shape = arc.shape
                newElement.IDRamal = arc.iRamalId
                ' GetNomRamal returns the ramal name at index 0 and its explotacio at index 1.
                Dim rAND = GetNomRamal(newElement.IDRamal) 'nombre y explotacio
                newElement.Ramal = rAND(0)
                newElement.Ramal_explotacio = rAND(1)

                newElement.Clave_obra = clave_obra
                newElement.red = arc.RED
                ' The pk is taken from the first node of the arc. An arc with an empty node list
                ' throws here, outside any Try in this file, so the error reaches GeneraBD's Catch
                ' and aborts the data transaction.
                newElement.pk = arc.lNodesArc(0).pK
                newElement.tub_Material = arc.TUB_Material
                newElement.tag = ""
                newElement.contratista = arc.contratista
                newElement.projecte = arc.projecte
                newElement.obra = arc.obra
                ' publicar is decided by SetPublica from the ramal id and that start pk, using the
                ' desagues rule.
                newElement.publicar = SetPublica(newElement.IDRamal, newElement.pk, TipoSDOElement.Desagues)
                lsdoElements.Add(newElement)
            End If
        Next
        Return lsdoElements
    End Function


    ''' <summary>
    ''' Builds the tramos de tubería and replaces lTramosTuberias with those that fall on an eje.
    ''' GeneraBD passes that list to the tramos layer and the PPI/movimiento de tierras step.
    ''' </summary>
    Private Sub creaTramosTuberias()
        Dim lsdoElements = createList_SDO_TramosTuberia()
        If lsdoElements Is Nothing Then
            MsgBox("Error creando Tramos de tuberia!", MsgBoxStyle.Critical, "SIGOPRAM")
            Exit Sub
        End If

        ' quitamos de la lista aquellos que han quedado fuera del EJE (pKmax > LEje_Oficial)
        Dim lTramos As List(Of cSdo_TramosTuberia) = New List(Of cSdo_TramosTuberia)
        For Each rec As cSdo_TramosTuberia In lsdoElements
            Dim oEje = lEjesZM.Find(Function(x) x.IDRamal = rec.IDRamal)
            If Not oEje Is Nothing Then
                ' The limit is the eje length plus pkIniRamal, the pk where the ramal starts. Only
                ' the tramo's centre pk is tested, so a tramo may start inside the eje and end
                ' past it. For example, with Shape_Length 1000 and pkIniRamal 250 the limit is
                ' 1250, so a pkCenter of 1240 is kept.
                If rec.pkCenter <= (oEje.Shape_Length + oEje.pkIniRamal) Then
                    'Si el tramo termina luego límite de eje actualizamos pk final
                    If rec.pkf > (oEje.Shape_Length + oEje.pkIniRamal) Then
                        ' The end pk is clipped to the limit with Int, which drops the fraction.
                        ' With a limit of 1250.6 and pkf 1262.7, pkf becomes 1250.
                        rec.pkf = Int(oEje.Shape_Length + oEje.pkIniRamal)
                    End If
                    ' The ramal name is taken from the matching eje, overwriting whatever the
                    ' element carried.
                    rec.Ramal = oEje.Ramal
                    lTramos.Add(rec)
                End If
            End If
        Next

        ' Replaces the shared list wholesale, so a tramo left out here is missing from every later
        ' step that reads lTramosTuberias.
        lTramosTuberias = lTramos
    End Sub

    ''' <summary>
    ''' Builds the seccionamiento elements from the stations in lSdo_Estaciones and writes them; a
    ''' Nothing list ends the step with a critical message.
    ''' </summary>
    Private Sub appendFClass_Secciona_SDO()
        Dim lsdoElements = createList_SDO_Seccionaments(lSdo_Estaciones)
        If lsdoElements Is Nothing Then
            MsgBox("Error creando SDO As-Built Seccionaments!", MsgBoxStyle.Critical, "SIGOPRAM")
            Exit Sub
        Else
            appendFClass_Seccionaments_SDO(lsdoElements)


        End If

    End Sub
    ''' <summary>
    ''' Works in two phases: first one feature per seccionamiento in Seccionamientos_SDO, then one
    ''' row per equipment slot in the Equips_Seccionaments table. The two are linked by sguidestacio
    ''' and idEstacion.
    ''' </summary>
    Private Sub appendFClass_Seccionaments_SDO(ByVal lsdoElements As List(Of cSdo_Seccionaments))
        Dim oFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pTinCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Try
            oFClass = Me.oSDOFWS.OpenFeatureClass("Seccionamientos_SDO")

            Dim dFieldIndexDictionary = GetFieldIndexDictionary(oFClass, "*", True)

            Dim pTinRowBuffer As ESRI.ArcGIS.Geodatabase.IFeatureBuffer
            pTinRowBuffer = oFClass.CreateFeatureBuffer
            pTinCursor = oFClass.Insert(True)

            For Each sdoElement As cSdo_Seccionaments In lsdoElements
                Dim pPoint As ESRI.ArcGIS.Geometry.IPoint = sdoElement.shape
                pTinRowBuffer.Shape = sdoElement.shape
                ' sguidestacio is the value the equipment rows below repeat, so each feature can
                ' be matched to its slots.
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "sguidestacio", "")) = sdoElement.sguidestacio

                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "ramal", "")) = sdoElement.Ramal
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "ramal_explotacio", "")) = sdoElement.Ramal_explotacio
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "idramal", "")) = sdoElement.IDRamal
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "red", "")) = sdoElement.red
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "clave_obra", "")) = sdoElement.clave_obra

                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "pk", "")) = Math.Round(sdoElement.pk, 3)
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "tag", "")) = sdoElement.tag
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "tag_Obra", "")) = sdoElement.tag_obra

                'entidad que crea el registro de modif
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "fecha_import", "")) = Now

                'informamos elpublicar
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "publicar", "")) = sdoElement.publicar

                ' pcat carries the "NO" default set when the element was built.
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "pcat", "")) = sdoElement.pcat

                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "idEstacion", "")) = sdoElement.idEstacion

                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "contratista", "")) = sdoElement.contratista
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "projecte", "")) = sdoElement.projecte
                pTinRowBuffer.Value(GetFieldIndexOrThrow(dFieldIndexDictionary, "obra", "")) = sdoElement.obra

                pTinCursor.InsertFeature(pTinRowBuffer)
            Next
            pTinCursor.Flush()

            ' The feature class and cursor are released before the table is opened; the Catch
            ' repeats only these two releases.
            If Not oFClass Is Nothing AndAlso Marshal.IsComObject(oFClass) Then Marshal.FinalReleaseComObject(oFClass)
            If Not pTinCursor Is Nothing AndAlso Marshal.IsComObject(pTinCursor) Then Marshal.FinalReleaseComObject(pTinCursor)

            'añadimos equpamientos seccionamientos...
            Dim oTabla As ESRI.ArcGIS.Geodatabase.ITable = Me.oSDOFWS.OpenTable("Equips_Seccionaments")
            Dim oRowBuffer As ESRI.ArcGIS.Geodatabase.IRowBuffer = oTabla.CreateRowBuffer
            Dim oCursor As ESRI.ArcGIS.Geodatabase.ICursor = oTabla.Insert(True)

            For Each seccionament As cSdo_Seccionaments In lsdoElements
                For Each equipamiento As cSdo_SeccionaEquips In seccionament.lSeccionaEquips
                    ' Unlike the feature writers, each value looks up its index with FindField on
                    ' every row; FindField returns -1 for a name the table lacks.
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("sguidestacio")) = equipamiento.sguidestacio
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("red")) = equipamiento.red
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("idEstacion")) = equipamiento.IDEstacion
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("clave_obra")) = equipamiento.clave_obra
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("ramal")) = equipamiento.ramal
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vc_tipus")) = equipamiento.vc_tipus
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vc_fab")) = equipamiento.vc_fab
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vc_dn")) = equipamiento.vc_dn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vc_pn")) = equipamiento.vc_pn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vc_indica")) = equipamiento.vc_indica
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vc_actua")) = equipamiento.vc_actua
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("act_nserie")) = equipamiento.act_nserie
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("carr")) = equipamiento.carr
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("carr_fab")) = equipamiento.carr_fab
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("carr_dn")) = equipamiento.carr_dn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("carr_pn")) = equipamiento.carr_pn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vv1")) = equipamiento.vv1
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vv1_fab")) = equipamiento.vv1_fab
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vv1_dn")) = equipamiento.vv1_dn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vv1_pn")) = equipamiento.vv1_pn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vv2")) = equipamiento.vv2
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vv2_fab")) = equipamiento.vv2_fab
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vv2_dn")) = equipamiento.vv2_dn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vv2_pn")) = equipamiento.vv2_pn

                    oRowBuffer.Value(oRowBuffer.Fields.FindField("pic1")) = equipamiento.pic1
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("pic1_vtall_tipus")) = equipamiento.pic1_vtall_tipus
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("pic1_vtall_dn")) = equipamiento.pic1_vtall_dn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("pic1_vtall_pn")) = equipamiento.pic1_vtall_pn

                    oRowBuffer.Value(oRowBuffer.Fields.FindField("pic2")) = equipamiento.pic2
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("pic2_vtall_tipus")) = equipamiento.pic2_vtall_tipus
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("pic2_vtall_dn")) = equipamiento.pic2_vtall_dn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("pic2_vtall_pn")) = equipamiento.pic2_vtall_pn

                    oRowBuffer.Value(oRowBuffer.Fields.FindField("bh1")) = equipamiento.bh1
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("bh2")) = equipamiento.bh2

                    oRowBuffer.Value(oRowBuffer.Fields.FindField("bp")) = equipamiento.bp
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("bp_fab")) = equipamiento.bp_fab
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("bp_dn")) = equipamiento.bp_dn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("bp_pn")) = equipamiento.bp_pn

                    oRowBuffer.Value(oRowBuffer.Fields.FindField("bp_carr")) = equipamiento.bp_carr
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("bp_carr_fab")) = equipamiento.bp_carr_fab
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("bp_carr_dn")) = equipamiento.bp_carr_dn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("bp_carr_pn")) = equipamiento.bp_carr_pn

                    oRowBuffer.Value(oRowBuffer.Fields.FindField("des")) = equipamiento.des
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("des_vc_fab")) = equipamiento.des_vc_fab
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("des_vc_dn")) = equipamiento.des_vc_dn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("des_vc_pn")) = equipamiento.des_vc_pn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("des_rac")) = equipamiento.des_rac
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("des_rac_dn")) = equipamiento.des_rac_dn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("des_rac_pn")) = equipamiento.des_rac_pn

                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vrp")) = equipamiento.vrp
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vrp_fab")) = equipamiento.vrp_fab
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vrp_dn")) = equipamiento.vrp_dn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vrp_pn")) = equipamiento.vrp_pn

                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vrp_fcp")) = equipamiento.vrp_fcp
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vrp_fcp_fab")) = equipamiento.vrp_fcp_fab
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vrp_fcp_tipus")) = equipamiento.vrp_fcp_tipus
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vrp_fcp_dn")) = equipamiento.vrp_fcp_dn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vrp_fcp_pn")) = equipamiento.vrp_fcp_pn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vrp_fcp_vb")) = equipamiento.vrp_fcp_vb
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vrp_fcp_vb_dn")) = equipamiento.vrp_fcp_vb_dn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vrp_fcp_vb_pn")) = equipamiento.vrp_fcp_vb_pn

                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vrp_vall")) = equipamiento.vrp_vall
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vrp_vall_fab")) = equipamiento.vrp_vall_fab
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vrp_vall_dn")) = equipamiento.vrp_vall_dn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("vrp_vall_pn")) = equipamiento.vrp_vall_pn

                    oRowBuffer.Value(oRowBuffer.Fields.FindField("fil")) = equipamiento.fil
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("fil_tipus")) = equipamiento.fil_tipus
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("fil_fab")) = equipamiento.fil_fab
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("fil_dn")) = equipamiento.fil_dn
                    oRowBuffer.Value(oRowBuffer.Fields.FindField("fil_pn")) = equipamiento.fil_pn

                    ' Inserts one row per equipment. A seccionamiento with an empty
                    ' lSeccionaEquips adds a feature above but no rows here.
                    oCursor.InsertRow(oRowBuffer)
                Next
            Next
            ' Flush writes the buffered rows before the table and cursor are released.
            oCursor.Flush()


            If Not oTabla Is Nothing AndAlso Marshal.IsComObject(oTabla) Then Marshal.FinalReleaseComObject(oTabla)
            If Not oCursor Is Nothing AndAlso Marshal.IsComObject(oCursor) Then Marshal.FinalReleaseComObject(oCursor)

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
            If Not oFClass Is Nothing AndAlso Marshal.IsComObject(oFClass) Then Marshal.FinalReleaseComObject(oFClass)
            If Not pTinCursor Is Nothing AndAlso Marshal.IsComObject(pTinCursor) Then Marshal.FinalReleaseComObject(pTinCursor)
        End Try
    End Sub

    ''' <summary>
    ''' The parameter has no declared type, so its items are late bound; the For Each casts each one
    ''' to cSdo_Estaciones, and an item of another type throws.
    ''' </summary>
    Private Function createList_SDO_Seccionaments(lSdoEstaciones) As List(Of cSdo_Seccionaments)
        Dim lsdoElements As List(Of cSdo_Seccionaments) = New List(Of cSdo_Seccionaments)

        Dim lSeccionamentos = oProjecte.GetListaSeccionamentos(oProjecte.sRED)
        For Each estacion As cSdo_Estaciones In lSdoEstaciones
            ' A new element is created on each pass, but only stations whose function is "SEC" are
            ' filled and added; the rest are discarded.
            Dim newElement As cSdo_Seccionaments = New cSdo_Seccionaments

            If estacion.IDFuncion = "SEC" Then
                newElement.sguidestacio = estacion.sguidestacio
                newElement.shape = estacion.shape
                newElement.tag = estacion.tag
                newElement.tag_obra = estacion.tag_obra
                newElement.clave_obra = estacion.clave_obra
                newElement.IDRamal = estacion.IDRamal
                newElement.pk = estacion.pk
                newElement.red = estacion.red
                newElement.Ramal = estacion.Ramal
                newElement.Ramal_explotacio = estacion.Ramal_explotacio
                newElement.IDFuncion = estacion.IDFuncion
                newElement.NEquips = estacion.NEquips
                newElement.publicar = estacion.publicar
                ' pcat starts as "NO" for every seccionamiento built here.
                newElement.pcat = "NO" 'por defecto

                newElement.idEstacion = estacion.ID
                ' The slots are the seccionamientos from oProjecte.GetListaSeccionamentos for the
                ' current red whose IdEstacion equals this station's ID and whose red matches the
                ' station's red. And evaluates both tests on every item.
                newElement.lVSC = lSeccionamentos.FindAll(Function(w) w.IdEstacion = estacion.ID And w.red = newElement.red)
                newElement.contratista = estacion.contratista
                newElement.projecte = estacion.projecte
                newElement.obra = estacion.obra

                'para cada Sec creamos 1 equip por slot (los populamos en el FWGDB)
                For Each vSlot As cSeccionament In newElement.lVSC
                    Dim oEquip As cSdo_SeccionaEquips = New cSdo_SeccionaEquips
                    oEquip.sguidestacio = estacion.sguidestacio 'requerido
                    oEquip.red = newElement.red
                    oEquip.IDEstacion = newElement.idEstacion 'requerido
                    oEquip.clave_obra = newElement.clave_obra 'requerido
                    oEquip.ramal = vSlot.Ramal 'requerido

                    ' Every flag set below starts as "NO". Fields that are not assigned here keep
                    ' the defaults of cSdo_SeccionaEquips and are written that way by the writer.
                    oEquip.vc_indica = "NO" 'requerido
                    oEquip.vc_actua = "NO"
                    ' The serial number is a fixed text prefix followed by the station id.
                    oEquip.act_nserie = "XPTO 1640_" & newElement.idEstacion
                    oEquip.carr = "NO" 'requerido
                    oEquip.vv1 = "NO"
                    oEquip.vv2 = "NO"
                    oEquip.pic1 = "NO"
                    oEquip.pic2 = "NO"

                    oEquip.bh1 = "NO"
                    oEquip.bh2 = "NO"

                    oEquip.bp = "NO"

                    oEquip.des = "NO"

                    oEquip.vrp = "NO"

                    oEquip.vrp_fcp = "NO"

                    oEquip.vrp_vall = "NO"

                    oEquip.fil = "NO"
                    newElement.lSeccionaEquips.Add(oEquip)
                Next

                ' The element is added only inside the "SEC" branch, so the returned list holds
                ' seccionamientos only and is empty, never Nothing, when no station matches.
                lsdoElements.Add(newElement)
            End If
        Next
        Return lsdoElements
    End Function

End Class
