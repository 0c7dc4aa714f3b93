' Builds the ventosa records for publication by merging station data with per-station ventosa
' equipment and desague equipment, and prepares two auxiliary results: a density table with
' derived DN ranges and a filter condition for deleting existing records. createList_SDO_Ventosas
' first calls GetEquipsVentosas and GetEquipsDesagues; each reads its items for Me.Red, sorts them
' by IDRamal, pk and station id, and fills manufacturer defaults from SDODefaultsManager.
' GetDensidadPPis reads TAB_DensidadPPIs from sPathGEOMdb and caches the result in
' Me.lDensidadPPIs. DefinirQueryParaBorrarExistente works from Me.lEjesZM and returns "1=2", which
' matches no row, whenever it cannot build a selection. Option Compare Text makes every = and <>
' string comparison in this file case-insensitive.
Option Compare Text

Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.SystemUI
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access
Imports RestSharp

Partial Public Class cSDO

    ''' <summary>
    ''' Turns each station whose IDFuncion is "VEN" into one cSdo_Ventosas: station fields are
    ''' copied, pcat and rconf start as "NO", and up to three equipment slots are filled from the
    ''' station's equipment list, with the matching desague data folded in.
    ''' </summary>
    Private Function createList_SDO_Ventosas(ByVal lSdoEstaciones As List(Of cSdo_Estaciones)) As List(Of cSdo_Ventosas)
        Dim lSdoVentosas As New List(Of cSdo_Ventosas)
        ' Both equipment lists are loaded once for the whole network before the loop, not once per
        ' station.
        Dim lVentEquips As List(Of cSdo_EquipsVentosas) = Me.GetEquipsVentosas
        Dim lDesagues As List(Of cSdo_Desagues) = Me.GetEquipsDesagues

        For Each sdoEstacio As cSdo_Estaciones In lSdoEstaciones
            ' An empty lSelectedTAGs_Obra means no filter, so every station passes; otherwise only
            ' stations whose tag_obra is in the selection pass.
            If (lSelectedTAGs_Obra.Count > 0 AndAlso lSelectedTAGs_Obra.Contains(sdoEstacio.tag_obra)) Or lSelectedTAGs_Obra.Count = 0 Then
                Dim sdoVentosa As New cSdo_Ventosas
                ' Because of Option Compare Text, "ven" or "Ven" also qualifies.
                If sdoEstacio.IDFuncion = "VEN" Then
                    sdoVentosa.shape = sdoEstacio.shape
                    sdoVentosa.sguidestacio = sdoEstacio.sguidestacio
                    sdoVentosa.tag = sdoEstacio.tag
                    sdoVentosa.tag_obra = sdoEstacio.tag_obra
                    sdoVentosa.clave_obra = sdoEstacio.clave_obra
                    sdoVentosa.IDRamal = sdoEstacio.IDRamal
                    sdoVentosa.pk = sdoEstacio.pk
                    sdoVentosa.red = sdoEstacio.red
                    sdoVentosa.Ramal = sdoEstacio.Ramal
                    sdoVentosa.Ramal_explotacio = sdoEstacio.Ramal_explotacio
                    sdoVentosa.IDFuncion = sdoEstacio.IDFuncion
                    sdoVentosa.NEquips = sdoEstacio.NEquips
                    sdoVentosa.publicar = sdoEstacio.publicar
                    sdoVentosa.contratista = sdoEstacio.contratista
                    sdoVentosa.projecte = sdoEstacio.projecte
                    sdoVentosa.obra = sdoEstacio.obra
                    sdoVentosa.idEstacion = sdoEstacio.ID
                    sdoVentosa.pcat = "NO"
                    sdoVentosa.rconf = "NO"
                    'para los desagues es mas facil porque solo puede haber 1 equipo de desague por estación
                    'para las ventosas hay que validar si viene tipo SP
                    Dim lVentEquipsThisStation As List(Of cSdo_EquipsVentosas) = lVentEquips.FindAll(Function(aEquip) aEquip.idEstacion = sdoEstacio.ID)
                    ' FindAll returns an empty list rather than Nothing when no equipment matches,
                    ' so a station without equipment still reaches Add, with its vv fields unset
                    ' and des never assigned.
                    If Not lVentEquipsThisStation Is Nothing Then
                        For Each oVentosaEquip As cSdo_EquipsVentosas In lVentEquipsThisStation
                            ' OrdenEquip is the 1-based position that GetEquipsVentosas gives each
                            ' equipment within its station; an order above 3 matches no case, so
                            ' only its obs text is kept. Slot 1 has no vv1 flag to set, unlike
                            ' slots 2 and 3.
                            Select Case oVentosaEquip.OrdenEquip
                                Case 1
                                    sdoVentosa.vv1_fab = oVentosaEquip.vv_fab
                                    sdoVentosa.vv1_sp = oVentosaEquip.vv_sp
                                    sdoVentosa.vv1_dn = oVentosaEquip.vv_dn
                                    sdoVentosa.vv1_pn = oVentosaEquip.vv_pn
                                    sdoVentosa.vtall_tipo = oVentosaEquip.vtall_tipo
                                    sdoVentosa.vtall_fab = oVentosaEquip.vtall_fab
                                    sdoVentosa.vtall_dn = oVentosaEquip.vtall_dn
                                    sdoVentosa.vtall_pn = oVentosaEquip.vtall_pn
                                    sdoVentosa.vc_indica = oVentosaEquip.vc_indica
                                    ' bh becomes "SI" if any of the first three equipments has it
                                    ' and is never set back, so it acts as an OR across the slots.
                                    If oVentosaEquip.bh = "SI" Then sdoVentosa.bh = "SI"
                                Case 2
                                    sdoVentosa.vv2 = "SI"
                                    sdoVentosa.vv2_fab = oVentosaEquip.vv_fab
                                    sdoVentosa.vv2_sp = oVentosaEquip.vv_sp
                                    sdoVentosa.vv2_dn = oVentosaEquip.vv_dn
                                    sdoVentosa.vv2_pn = oVentosaEquip.vv_pn
                                    sdoVentosa.vtall2_tipo = oVentosaEquip.vtall_tipo
                                    sdoVentosa.vtall2_fab = oVentosaEquip.vtall_fab
                                    sdoVentosa.vtall2_dn = oVentosaEquip.vtall_dn
                                    sdoVentosa.vtall2_pn = oVentosaEquip.vtall_pn
                                    sdoVentosa.vc2_indica = oVentosaEquip.vc_indica
                                    If oVentosaEquip.bh = "SI" Then sdoVentosa.bh = "SI"
                                Case 3
                                    sdoVentosa.vv3 = "SI"
                                    sdoVentosa.vv3_fab = oVentosaEquip.vv_fab
                                    sdoVentosa.vv3_sp = oVentosaEquip.vv_sp
                                    sdoVentosa.vv3_dn = oVentosaEquip.vv_dn
                                    sdoVentosa.vv3_pn = oVentosaEquip.vv_pn
                                    sdoVentosa.vtall3_tipo = oVentosaEquip.vtall_tipo
                                    sdoVentosa.vtall3_fab = oVentosaEquip.vtall_fab
                                    sdoVentosa.vtall3_dn = oVentosaEquip.vtall_dn
                                    sdoVentosa.vtall3_pn = oVentosaEquip.vtall_pn
                                    sdoVentosa.vc3_indica = oVentosaEquip.vc_indica
                                    If oVentosaEquip.bh = "SI" Then sdoVentosa.bh = "SI"
                            End Select
                            ' Observations accumulate one line per equipment; two equipments with
                            ' notes a and b give "VV1: a", a line break, "VV2: b", a line break.
                            sdoVentosa.obs = sdoVentosa.obs & "VV" & oVentosaEquip.OrdenEquip & ": " & oVentosaEquip.obs_equip & vbCrLf
                            'el desague solo se incluye si esta tambien en la lista de ventosas
                            Dim iDesague As cSdo_Desagues = lDesagues.Find(AddressOf sdoVentosa.igualADesague)
                            If Not iDesague Is Nothing Then
                                sdoVentosa.des = "SI"
                                sdoVentosa.des_vc_fab = iDesague.vc_fab
                                sdoVentosa.des_vc_pn = iDesague.vc_pn
                                sdoVentosa.des_vc_indica = iDesague.vc_indica
                                sdoVentosa.des_car = iDesague.car
                                sdoVentosa.des_car_fab = iDesague.car_fab
                                sdoVentosa.des_car_dn = iDesague.car_dn
                                sdoVentosa.des_car_pn = iDesague.car_pn
                                sdoVentosa.des_rac = iDesague.rac
                                sdoVentosa.des_rac_fab = iDesague.rac_fab
                                sdoVentosa.des_rac_dn = iDesague.rac_dn
                                ' The reference test against the last list element appends the
                                ' desague note only once, after all the VV lines.
                                If oVentosaEquip Is lVentEquipsThisStation(lVentEquipsThisStation.Count - 1) Then sdoVentosa.obs = sdoVentosa.obs & "Desague:" & iDesague.obs_equip & vbCrLf
                            Else
                                sdoVentosa.des = "NO"
                            End If
                        Next
                    End If
                    lSdoVentosas.Add(sdoVentosa)
                End If
            End If
        Next
        Return lSdoVentosas
    End Function

    ''' <summary>
    ''' Creates one cSdo_EquipsVentosas per ventosa of Me.Red. Sorting brings a station's items
    ''' together, so the counter below numbers them 1..n per station. Example: two items at station
    ''' 7 get OrdenEquip 1 and 2, and the next station 9 starts again at 1.
    ''' </summary>
    Private Function GetEquipsVentosas() As List(Of cSdo_EquipsVentosas)
        Try
            Dim sSection As String = "Ventosas_SDO"
            Dim lSQL_Equips_Ventosas As New List(Of cSdo_EquipsVentosas)()
            Dim oVentosa As New cVentosas(g_oGlobals.sGeoPath)
            Dim lVentosas = oVentosa.GetListOfVentosas(Me.Red)

            Dim lVentosas_ord = (From item In lVentosas Order By item.IDRamal, item.pK, item.IdEstacion).ToList

            Dim iOrdenEquip As Integer = 0
            ' The -1 start makes the first item count as a new station unless its id is -1.
            Dim IDestacion As Integer = -1
            For Each oVentosa In lVentosas_ord
                Dim iSQL_Equip As New cSdo_EquipsVentosas()
                iSQL_Equip.IDRamal = oVentosa.IDRamal
                iSQL_Equip.pk = oVentosa.pK
                iSQL_Equip.idEstacion = oVentosa.IdEstacion
                If iSQL_Equip.idEstacion <> IDestacion Then
                    iSQL_Equip.OrdenEquip = 1
                    iOrdenEquip = 1
                Else
                    iOrdenEquip = iOrdenEquip + 1
                    iSQL_Equip.OrdenEquip = iOrdenEquip
                End If
                IDestacion = iSQL_Equip.idEstacion
                iSQL_Equip.tag = oVentosa.Tag
                iSQL_Equip.tag_obra = oVentosa.Tag_Obra
                ' The default manufacturer key follows the order, so the third item at a station
                ' reads "vv3_fab" from section "Ventosas_SDO".
                Dim FieldName As String = "vv" & iOrdenEquip & "_fab"
                iSQL_Equip.vv_fab = SDODefaultsManager.GetValor(sSection, FieldName)
                ' UCase makes the test accept "sp" as well as "SP".
                iSQL_Equip.vv_sp = If(UCase(oVentosa.tipo) = "SP", "SI", "NO")
                ' DN is converted from inches to millimetres by PolegadasToValue and then rounded
                ' to an integer by CInt.
                iSQL_Equip.vv_dn = CInt(PolegadasToValue(oVentosa.DN, ModF.TipoConversion.ToMM))
                ' A non-numeric PN is stored as 0.
                iSQL_Equip.vv_pn = If(IsNumeric(oVentosa.PN), oVentosa.PN, 0)

                ' The vtall fields always describe a "VC" type and copy the converted DN and PN of
                ' the same item.
                iSQL_Equip.vtall_tipo = "VC"
                FieldName = "vtall" & iOrdenEquip & "_fab"
                iSQL_Equip.vtall_fab = SDODefaultsManager.GetValor(sSection, FieldName)
                iSQL_Equip.vtall_dn = If(IsNumeric(iSQL_Equip.vv_dn), iSQL_Equip.vv_dn, 0)
                iSQL_Equip.vtall_pn = If(IsNumeric(iSQL_Equip.vv_pn), iSQL_Equip.vv_pn, 0)
                iSQL_Equip.vc_indica = "SI"

                iSQL_Equip.bh = oVentosa.BH
                iSQL_Equip.obs_equip = oVentosa.Obs
                lSQL_Equips_Ventosas.Add(iSQL_Equip)
            Next

            Return lSQL_Equips_Ventosas
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Builds one cSdo_Desagues per desague of Me.Red, sorted like the ventosas. Manufacturer
    ''' fields come from section "Desagues_SDO", DN is converted to millimetres, a non-numeric PN
    ''' becomes 0, and car, rac, vc_indica and pcat start empty with zero sizes.
    ''' </summary>
    Private Function GetEquipsDesagues() As List(Of cSdo_Desagues)
        Try
            Dim sSection As String = "Desagues_SDO"
            Dim lSQL_Equips_Desagues As New List(Of cSdo_Desagues)
            Dim oDesague As New cDesagues(g_oGlobals.sGeoPath)
            Dim lDesagues = oDesague.GetListOfDesagues(Me.Red)

            Dim lDesagues_ord = (From item In lDesagues Order By item.IDRamal, item.pK, item.IdEstacion).ToList

            Dim iOrdenEquip As Integer = 0
            Dim IDestacion As Integer = -1
            For Each oDesague In lDesagues_ord
                Dim iSQL_DEsague As New cSdo_Desagues
                iSQL_DEsague.IDRamal = oDesague.IDRamal
                iSQL_DEsague.pk = oDesague.pK
                iSQL_DEsague.idEstacion = oDesague.IdEstacion
                iSQL_DEsague.red = oDesague.Red
                iSQL_DEsague.tag = oDesague.Tag
                iSQL_DEsague.tag_obra = oDesague.Tag_Obra

                iSQL_DEsague.vc_fab = SDODefaultsManager.GetValor(sSection, "vc_fab")
                iSQL_DEsague.vc_dn = CInt(PolegadasToValue(oDesague.DN, ModF.TipoConversion.ToMM))
                iSQL_DEsague.vc_pn = If(IsNumeric(oDesague.PN), oDesague.PN, 0)
                iSQL_DEsague.vc_indica = ""

                iSQL_DEsague.car = ""
                iSQL_DEsague.car_fab = SDODefaultsManager.GetValor(sSection, "car_fab")
                iSQL_DEsague.car_dn = 0
                iSQL_DEsague.car_pn = 0

                iSQL_DEsague.rac = ""
                iSQL_DEsague.rac_fab = SDODefaultsManager.GetValor(sSection, "rac_fab")
                iSQL_DEsague.rac_dn = 0

                iSQL_DEsague.pcat = ""
                iSQL_DEsague.obs_equip = oDesague.Obs
                lSQL_Equips_Desagues.Add(iSQL_DEsague)
            Next

            Return lSQL_Equips_Desagues
        Catch ex As Exception
            ' As with the ventosas, a failure shows the error and returns Nothing.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Reads every row of TAB_DensidadPPIs, sorts the rows by Material and DNMax, and derives each
    ''' row's DNMin from the previous DNMax of the same material, so the rows become consecutive DN
    ''' ranges per material.
    ''' </summary>
    Private Function GetDensidadPPis() As List(Of cSDO_DensidadPPIs)
        ' The cursor is obtained outside the Try, so Finally releases it only once it exists.
        Dim oTabCursor As ICursor = g_oGlobalsArcGis.getTabCursorFromGeodatabase2(Me.sPathGEOMdb, "TAB_DensidadPPIs", "", "")
        Dim oTabRow As IRow = oTabCursor.NextRow
        Dim oDensidadPPI As cSDO_DensidadPPIs
        Dim lDensidadPPIs As New List(Of cSDO_DensidadPPIs)
        Try
        While Not oTabRow Is Nothing
            oDensidadPPI = New cSDO_DensidadPPIs
            oDensidadPPI.Material = CStr(oTabRow.Value(oTabRow.Fields.FindField("Material")))
            oDensidadPPI.DNMax = CInt(oTabRow.Value(oTabRow.Fields.FindField("DNMax")))
            oDensidadPPI.DLPPI = CDbl(oTabRow.Value(oTabRow.Fields.FindField("DLPPI")))
            lDensidadPPIs.Add(oDensidadPPI)

            oTabRow = oTabCursor.NextRow
        End While
        Finally
            ' Releasing the COM cursor frees it right away instead of waiting for garbage
            ' collection, even when a field conversion above throws.
            If Marshal.IsComObject(oTabCursor) Then Marshal.ReleaseComObject(oTabCursor)
        End Try
        lDensidadPPIs = (From item In lDensidadPPIs Order By item.Material, item.DNMax).ToList
        Dim DN_Anterior As Integer = 0
        Dim Mat_Anterior As String = ""
        For Each oDensidadPPI In lDensidadPPIs
            ' The first row of each material starts at 0. Example: a material with DNMax 100 and
            ' 200 gets the ranges 0–100 and 100–200. The comparison is case-insensitive.
            If oDensidadPPI.Material <> Mat_Anterior Then
                oDensidadPPI.DNMin = 0
                DN_Anterior = oDensidadPPI.DNMax
                Mat_Anterior = oDensidadPPI.Material
            Else
                oDensidadPPI.DNMin = DN_Anterior
                DN_Anterior = oDensidadPPI.DNMax
            End If
        Next
        ' The sorted list is cached on the instance as well as returned.
        Me.lDensidadPPIs = lDensidadPPIs
        Return lDensidadPPIs
    End Function

    ''' <summary>
    ''' Collects the distinct (red, contratista) pairs among the lEjesZM entries with this
    ''' Clave_obra. A single pair is used directly; for several, the user picks by number. Returns a
    ''' condition limited to the chosen pairs, or "1=2" on no pairs, empty input or any invalid
    ''' choice, so a delete using the condition removes nothing.
    ''' </summary>
    Private Function DefinirQueryParaBorrarExistente(ByVal aClave_obra As String) As String
        Dim lZonaContratista As New List(Of cZonaContratista)
        For Each iEjeZM As cSDO_Ejes_ZM In Me.lEjesZM
            If iEjeZM.Clave_obra = aClave_obra Then
                Dim bRedContrYaExiste As Boolean = False
                For Each iZC As cZonaContratista In lZonaContratista
                    ' The duplicate check is case-insensitive, so "Norte" and "NORTE" count as the
                    ' same pair.
                    If iZC.red = iEjeZM.red And iZC.Contratista = iEjeZM.contratista Then
                        bRedContrYaExiste = True
                        Exit For
                    End If
                Next
                If Not bRedContrYaExiste Then
                    lZonaContratista.Add(New cZonaContratista(iEjeZM.red, CStr(iEjeZM.contratista)))
                End If
            End If
        Next
        If lZonaContratista.Count = 0 Then
            MsgBox("No se encontraron zonas/contratistas asociadas a esta clave_obra.", vbExclamation, "SIGOPRAM")
            Return "1=2"
        End If

        Dim lRed As New List(Of String)
        Dim lContrt As New List(Of String)
        If lZonaContratista.Count = 1 Then
            lRed.Add(lZonaContratista.Item(0).red)
            lContrt.Add(lZonaContratista.Item(0).Contratista)
        Else
            Dim strInputBox As String = "La  clave_obra y ramales a publicar tiene varias combinaciones de Zona y Contratista." & vbCrLf &
                "Seleccione una opción para BORRAR en el SDO WEB:" & vbCrLf &
                " - Un número (ej: 2)" & vbCrLf &
                " - Varios números separados por coma (ej: 1,3,5)" & vbCrLf &
                " - * para seleccionar todos" & vbCrLf & vbCrLf
            Dim iEq As Integer = 1
            For Each itm As cZonaContratista In lZonaContratista
                strInputBox = strInputBox & iEq & " - Red: " & itm.red & "   |   Contratista: " & itm.Contratista & vbCrLf
                iEq = iEq + 1
            Next
            ' "*" is offered as the default. Cancel yields an empty string, which is handled below
            ' as no selection.
            Dim strInput = InputBox(strInputBox, "SIGOPRAM-SDO", "*").Trim

            If strInput = "" Then
                MsgBox("No ha seleccionado ninguna opción.", vbExclamation, "SIGOPRAM")
                Return "1=2"
            End If

            Dim lNumeros As New List(Of Integer)
            If strInput = "*" Then
                For i As Integer = 1 To lZonaContratista.Count
                    lNumeros.Add(i)
                Next
            Else
                ' A single bad entry aborts the whole selection instead of being skipped; "1,x"
                ' shows a message and returns "1=2".
                Dim opciones = strInput.Split(","c)
                For Each opcion In opciones
                    Dim num As Integer
                    If Integer.TryParse(opcion.Trim(), num) Then
                        If num > 0 AndAlso num <= lZonaContratista.Count Then
                            lNumeros.Add(num)
                        Else
                            MsgBox("Índice fuera de rango: " & opcion, vbExclamation, "SIGOPRAM")
                            Return "1=2"
                        End If
                    Else
                        MsgBox("Entrada no válida: " & opcion, vbExclamation, "SIGOPRAM")
                        Return "1=2"
                    End If
                Next
            End If

            ' Distinct keeps "2,2" from adding the same pair twice; the 1-based choice maps to
            ' index iNum-1.
            For Each iNum As Integer In lNumeros.Distinct
                lRed.Add(lZonaContratista(iNum - 1).red)
                lContrt.Add(lZonaContratista(iNum - 1).Contratista)
            Next
        End If
        Dim conditions As New List(Of String)
        For i As Integer = 0 To lRed.Count - 1
            ' Single quotes are doubled so a value such as d'Or stays inside its SQL literal as
            ' d''Or.
            conditions.Add(String.Format("(red='{0}' AND contratista='{1}')", Replace(lRed(i), "'", "''"), Replace(lContrt(i), "'", "''")))
        Next
        Dim whereClause As String = String.Join(" OR ", conditions)

        ' Example: clave_obra C1 with pairs (R1,K1) and (R2,K2) gives clave_obra='C1' AND
        ' ((red='R1' AND contratista='K1') OR (red='R2' AND contratista='K2')).
        Dim strSQL_DeleteStations As String = String.Format("clave_obra='{0}' AND ({1})", Replace(aClave_obra, "'", "''"), whereClause)

        Return strSQL_DeleteStations
    End Function
End Class
