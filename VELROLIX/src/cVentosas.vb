' Reads point records from the "Ventosas" feature class into objects of this class, optionally
' filtered by RED. For each object it finds the steepest slopes behind and ahead of its pK along a
' profile, then turns them into a flow and picks rows from a table. CalculaPendientes must run
' before CalculaQAduccion, because the flow is built from the m1 and m2 it stores on the instance.
' Option Compare Text makes every string = in this file case-insensitive, including the Tipo,
' Referencia and IDArc matches.
Option Compare Text
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Public Class cVentosas
    ''' <summary>
    ''' Set only by the single-argument constructor; GetListOfVentosas reads g_oGlobals.sGeoPath and
    ''' never this field.
    ''' </summary>
    Public sGeoPath$

    ''' <summary>
    ''' Declared without a type, so this holds Object and keeps whatever the OBJECTID field returns;
    ''' ID_PerfilPT works the same way.
    ''' </summary>
    Public Property OBJECTID
    Public Property X As Double
    Public Property Y As Double
    Public Property Z As Double
    Public Property IDRamal As Integer
    Public Property pK As Double
    Public Property m1 As Double
    Public Property m2 As Double
    Public Property ang1 As Double
    Public Property ang2 As Double
    Public Property Red As String
    Public Property Qls As Double
    Public Property Qm3h As Double
    Public Property mMax As Double
    Public Property Tub_HW As Double
    Public Property Tub_Dint As Double
    Public Property IDArc As String
    ''' <summary>
    ''' Filled by CalculaQAduccion with either one "V" table row, or a "V" row followed by an "A"
    ''' row, or set to Nothing.
    ''' </summary>
    Public Property lSelVentosas As List(Of cTab_ventosas)
    Public Property oAV As cArcosVertices
    Public Property F As Double
    Public Property ID_PerfilPT
    Public Property DN As String
    Public Property PN As String
    Public Property Obs As String
    Public Property BH As String
    Public Property Tag As String
    Public Property Tag_Obra As String
    Public Property tipo As String
    Public Property AddToPlanta As Boolean = True
    Public Property IdFuncion As String = "VEN"
    Public Property IdEstacion As Integer

    Sub New()

    End Sub
    Sub New(aGeoPath As String)
        Me.sGeoPath = aGeoPath
    End Sub
    ''' <summary>
    ''' IDRamal arrives as a String but the property is Integer, so the assignment converts it
    ''' implicitly and throws if the text is not numeric.
    ''' </summary>
    Sub New(IDRamal As String, pkin As Double, X As Double, Y As Double, Z As Double, IDArc As String)
        Me.IDRamal = IDRamal
        Me.pK = pkin
        Me.X = X
        Me.Y = Y
        Me.Z = Z
        Me.IDArc = IDArc
    End Sub
    ''' <summary>
    ''' Returns a new list with one object per feature, or only those whose RED equals sRed when
    ''' sRed is not empty; on any exception it shows a message and returns Nothing, and the instance
    ''' it is called on is never changed.
    ''' </summary>
    Public Function GetListOfVentosas(Optional sRed As String = "") As List(Of cVentosas)
        Dim oVentosas As cVentosas
        Dim lVentosas As New List(Of cVentosas)

        Dim oFilter As IQueryFilter = New QueryFilter()
        oFilter.WhereClause = ""
        If sRed = "" Then

        Else
            ' Doubling single quotes keeps a value containing a quote inside the SQL string
            ' literal.
            oFilter.WhereClause = "RED = '" & sRed.Replace("'", "''") & "'"
        End If
        Dim oWorkspace As IWorkspace
        Dim ofclass As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Ventosas", True)
        ' Recycling is False, so each NextFeature call returns its own feature object rather than
        ' reusing one buffer.
        Dim oFCursor As IFeatureCursor = ofclass.Search(oFilter, False)
        'hago un bucle recorriendo los ramales
        Dim oFeature As IFeature
        oFeature = oFCursor.NextFeature()
        Try

            Do Until oFeature Is Nothing
                oVentosas = New cVentosas
                ' OBJECTID is the only field copied without a DBNull check.
                oVentosas.OBJECTID = oFeature.Value(oFeature.Fields.FindField("OBJECTID"))
                ' Every following field is copied only when it is not DBNull; a null leaves the
                ' property at its default (0, Nothing, or the initializer value).
                If oFeature.Value(oFeature.Fields.FindField("X")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.X = oFeature.Value(oFeature.Fields.FindField("X"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("Y")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.Y = oFeature.Value(oFeature.Fields.FindField("Y"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("Z")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.Z = oFeature.Value(oFeature.Fields.FindField("Z"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("Pk")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.pK = oFeature.Value(oFeature.Fields.FindField("Pk"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("m1")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.m1 = oFeature.Value(oFeature.Fields.FindField("m1"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("m2")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.m2 = oFeature.Value(oFeature.Fields.FindField("m2"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("Red")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.Red = oFeature.Value(oFeature.Fields.FindField("Red"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("Qls")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.Qls = oFeature.Value(oFeature.Fields.FindField("Qls"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("Qm3h")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.Qm3h = oFeature.Value(oFeature.Fields.FindField("Qm3h"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("mMax")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.mMax = oFeature.Value(oFeature.Fields.FindField("mMax"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("Tub_HW")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.Tub_HW = oFeature.Value(oFeature.Fields.FindField("Tub_HW"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("Tub_Dint")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.Tub_Dint = oFeature.Value(oFeature.Fields.FindField("Tub_Dint"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("IDArc")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.IDArc = oFeature.Value(oFeature.Fields.FindField("IDArc"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("F")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.F = oFeature.Value(oFeature.Fields.FindField("F"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("IDRamal")).GetType.ToString <> "System.DBNull" Then
                    ' The stored value is converted to the Integer property, so a non-numeric
                    ' value ends in the Catch block.
                    oVentosas.IDRamal = oFeature.Value(oFeature.Fields.FindField("IDRamal"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("ID_PerfilPT")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.ID_PerfilPT = oFeature.Value(oFeature.Fields.FindField("ID_PerfilPT"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("DN")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.DN = oFeature.Value(oFeature.Fields.FindField("DN"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("PN")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.PN = oFeature.Value(oFeature.Fields.FindField("PN"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("OBS")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.Obs = oFeature.Value(oFeature.Fields.FindField("OBS"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("BH")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.BH = oFeature.Value(oFeature.Fields.FindField("BH"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("Tag")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.Tag = oFeature.Value(oFeature.Fields.FindField("Tag"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("Tag_Obra")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.Tag_Obra = oFeature.Value(oFeature.Fields.FindField("Tag_Obra"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("TIPO")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.tipo = oFeature.Value(oFeature.Fields.FindField("TIPO"))
                End If
                If oFeature.Value(oFeature.Fields.FindField("IDEstacion")).GetType.ToString <> "System.DBNull" Then
                    oVentosas.IdEstacion = oFeature.Value(oFeature.Fields.FindField("IDEstacion"))
                End If


                lVentosas.Add(oVentosas)

                oFeature = oFCursor.NextFeature()
            Loop
            ' The cursor is released here on success and in the Catch block on failure, so it is
            ' freed on both paths.
            If IsComObject(oFCursor) Then FinalReleaseComObject(oFCursor)
            Return lVentosas

        Catch ex As Exception
            oVentosas = Nothing
            ' With the list cleared and no Return reached, the function ends and yields Nothing to
            ' the caller.
            lVentosas = Nothing
            MsgBox("Could not recover the ventosas list: " & ex.Message & ex.StackTrace, MsgBoxStyle.OkOnly, "SIGOPRAM")
            If IsComObject(oFCursor) Then FinalReleaseComObject(oFCursor)
        End Try

    End Function
    Function DeleteSAllRecords()
        MsgBox("FALTA IMPLEMENTAR")

    End Function
    ''' <summary>Calcula pendientes dentro de un radio por delante y por detras</summary>
    ''' <param name="oPerfil">Perfil sobre el que se define la ventosa</param>
    ''' <param name="lVentosas">Lista de todas las ventosas de un ramal</param>
    ''' <param name="lDesagues">Lista de todos los desagües de un ramal</param>
    ''' <param name="LRadio">longitud de radio sobre el que calcular las pendientes</param>
    Friend Sub CalculaPendientes(oPerfil As cPerfilesL, lVentosas As List(Of cVentosas), lDesagues As List(Of cDesagues), LRadio As Double)
        'Rutina que calcula las pendientes dentro del radio LRadio por delante y por detras
        'Establece un radio LRadio alrededor de la ventosa y filtra todos los arcos vértice
        'que se inscriben en el interior de este radio
        'Una vez elegido el intervalo de arcos, busca el mayor tramo hacia adelante y hacia atrás en pendiente
        ' Si en el tramo hay puntos singulares como desagues o ventosas los toma como inicios de la búsqueda de máximo 
        Try

            ' Neighbour vertices are added further down by list position, so this list's order is
            ' taken as the order along the profile.
            Dim lArcos As List(Of cArcosVertices) = oPerfil.lTuberiaAV
            ' OrderBy.ToList builds new sorted lists; the caller's lists keep their own order.
            lVentosas = lVentosas.OrderBy(Function(w) w.pK).ToList
            lDesagues = lDesagues.OrderBy(Function(w) w.pK).ToList

            ' An empty vertex list makes Max throw, which lands in the Catch block and leaves m1,
            ' m2, ang1 and ang2 unchanged.
            Dim pkMaxRamal As Double = lArcos.Max(Function(w) w.pkIn)

            If Me.pK > pkMaxRamal Then
                If MsgBox("Ventosa con PK = " & Me.pK & " superior al pk máximo del ramal (" &
                          Me.IDRamal & ") = " & pkMaxRamal & "!" & vbCrLf & "Desea mover ventosal al final del ramal?",
                      vbOKCancel, "SIGOPRAM") = vbOK Then
                    ' If the user accepts, pK moves 0.01 before the last pkIn; if they cancel, the
                    ' out-of-range pK is kept.
                    Me.pK = pkMaxRamal - 0.01
                End If
            End If

            Dim ldeltaPKatras As New List(Of Double)
            Dim ldeltaPKadelante As New List(Of Double)
            ' The seeded 0 on each side keeps m1 and m2 at least 0 and lets Max succeed even when
            ' no slope falls on that side.
            ldeltaPKatras.Add(0)
            ldeltaPKadelante.Add(0)
            Dim pkini As Double = Me.pK
            Dim pkmin As Double
            Dim pkmax As Double
            ' For example, pK 500 with LRadio 100 gives a window of 400 to 600 before the other
            ' bounds tighten it.
            pkmin = pkini - LRadio
            pkmax = pkini + LRadio
            'filtro en el rango
            Dim pkminVentosaAtras As Double
            Dim pkmaxVentosaAdelante As Double
            Dim ListaMinimosCondicionado As New List(Of Double)
            Dim ListaMaximosCondicionado As New List(Of Double)
            Dim lArcosZoomVentosa As New List(Of cVentosas)
            ' Finds this instance by exact pK match in the sorted list and takes its neighbours as
            ' bounds; ±999999999 means no bound on that side. If no entry matches exactly, both
            ' bounds stay 0, and with duplicate pKs the last match wins.
            For i = 0 To lVentosas.Count - 1
                Dim ventosa = lVentosas(i)
                If ventosa.pK = Me.pK Then
                    If i > 0 And i < lVentosas.Count - 1 Then
                        pkminVentosaAtras = lVentosas(i - 1).pK
                        pkmaxVentosaAdelante = lVentosas(i + 1).pK
                    ElseIf i = 0 Then
                        pkminVentosaAtras = -999999999
                        If i < lVentosas.Count - 1 Then
                            pkmaxVentosaAdelante = lVentosas(i + 1).pK
                        Else
                            pkmaxVentosaAdelante = 999999999
                        End If
                    ElseIf i = lVentosas.Count - 1 Then
                        pkminVentosaAtras = lVentosas(i - 1).pK
                        pkmaxVentosaAdelante = 999999999
                    End If
                End If
            Next
            'Seleccion del intervalo de arcos a estudiar
            'Busco entre los desagues un rango de búsqueda
            Dim pkminDesagues As Double
            Dim pkmaxDesagues As Double
            pkminDesagues = -999999999
            pkmaxDesagues = 999999999
            ' Looks for the pair of drains around pK; fewer than two drains skips the loop and
            ' leaves both sentinels. For drains at 100, 300 and 700 with pK 500, the first pass
            ' sets the lower bound to 300, and the second finds 300 ≤ 500 ≤ 700 and stops with 300
            ' to 700.
            For i = 0 To lDesagues.Count - 2
                Dim desagueAtras = lDesagues(i)
                Dim desagueAdelante = lDesagues(i + 1)
                If desagueAtras.pK <= Me.pK And desagueAdelante.pK >= Me.pK Then
                    pkminDesagues = desagueAtras.pK
                    pkmaxDesagues = desagueAdelante.pK
                    Exit For
                ElseIf desagueAtras.pK > Me.pK Then
                    pkmaxDesagues = desagueAtras.pK
                    pkminDesagues = -999999999
                    Exit For
                Else
                    ' Both drains lie behind pK, so the later one becomes the lower bound and the
                    ' search continues.
                    pkminDesagues = desagueAdelante.pK
                    pkmaxDesagues = 999999999
                End If
            Next
            ListaMinimosCondicionado.Add(pkmin)
            ListaMinimosCondicionado.Add(pkminVentosaAtras)
            ListaMinimosCondicionado.Add(pkminDesagues)
            ' The tightest lower bound wins. For example, a window of 400, a previous entry at 450
            ' and a drain at 300 give max = 450; on the other side, min(600, 520, 700) = 520.
            pkmin = ListaMinimosCondicionado.Max
            ListaMaximosCondicionado.Add(pkmax)
            ListaMaximosCondicionado.Add(pkmaxVentosaAdelante)
            ListaMaximosCondicionado.Add(pkmaxDesagues)
            pkmax = ListaMaximosCondicionado.Min
            ' Both ends are inclusive, and FindAll keeps the order of lArcos.
            Dim lArcosIntervalo As List(Of cArcosVertices) = lArcos.FindAll(Function(w) w.pkIn >= pkmin And w.pkIn <= pkmax)
            If lArcosIntervalo.Count = 0 Then
                ' When no vertex falls inside the window, the list GetBoundaryAv1Av2fromPK returns
                ' for the profile's vertices and this pK is used instead.
                lArcosIntervalo = oPerfil.GetBoundaryAv1Av2fromPK(oPerfil.lTuberiaAV, Me.pK)
            End If
            ' An empty interval list makes Min and Max throw, which ends in the Catch block.
            Dim pkminOut As Double = lArcosIntervalo.Min(Function(w) w.pkIn)
            Dim pkmaxOut As Double = lArcosIntervalo.Max(Function(w) w.pkIn)

            ' When the window's first vertex is not exactly at a neighbour or drain bound, the
            ' vertex just before it in lArcos is prepended. This way the slope that crosses the
            ' window edge is included.
            If Not (pkminOut = pkminVentosaAtras Or pkminOut = pkminDesagues) Then
                Dim pos As Integer = lArcos.IndexOf(lArcosIntervalo(0))
                If pos > 0 Then lArcosIntervalo.Insert(0, lArcos(pos - 1))
            End If
            ' The same applies at the far end: the next vertex is appended, because inserting at
            ' Count adds to the end.
            If Not (pkmaxOut = pkmaxVentosaAdelante Or pkmaxOut = pkmaxDesagues) Then
                Dim pos = lArcos.IndexOf(lArcosIntervalo(lArcosIntervalo.Count - 1))
                If pos < lArcos.Count - 1 Then lArcosIntervalo.Insert(lArcosIntervalo.Count, lArcos(pos + 1))
            End If
            'Cálculo de pendientes
            Dim tipoPend As Integer = 2
            ' With tipoPend fixed at 2, each slope is taken between consecutive vertices in the
            ' interval, and the last vertex only closes the previous pair.
            For ai As Integer = 0 To lArcosIntervalo.Count - 1
                '   Recuperacion del arco (y del siguiente si se eligiera tipoPend =2)
                Dim arco = lArcosIntervalo(ai)
                Dim pkArco = arco.pkIn
                Dim zArco = arco.Z
                Dim pend As Double
                If tipoPend = 1 Then
                    pend = Math.Abs(zArco - Me.Z) / Math.Abs(pkArco - Me.pK)
                End If
                If tipoPend = 2 Then
                    If ai + 1 > lArcosIntervalo.Count - 1 Then
                        Exit For
                    Else
                        Dim arco2 = lArcosIntervalo(ai + 1)
                        ' The slope is taken as an absolute value, so rises and falls count alike;
                        ' for example, (pk 400, z 10) and (pk 450, z 12) give 2/50 = 0.04. Two
                        ' vertices with equal pkIn produce a Double Infinity or NaN, not an
                        ' exception.
                        pend = Math.Abs(arco.Z - arco2.Z) / Math.Abs(arco.pkIn - arco2.pkIn)
                    End If
                End If
                ' Each pair is assigned by its first vertex: a pair that starts before pkini goes
                ' behind, otherwise it goes ahead. pkini already includes any move to the end of
                ' the branch.
                If pkArco < pkini Then
                    ldeltaPKatras.Add(pend)
                Else
                    ldeltaPKadelante.Add(pend)
                End If
            Next
            ' The steepest slope on each side is kept and turned into degrees; for example, a
            ' slope of 0.04 gives atan ≈ 2.29°.
            Me.m1 = ldeltaPKatras.Max
            Me.m2 = ldeltaPKadelante.Max
            Me.ang1 = Math.Atan(Me.m1) * 180 / Math.PI
            Me.ang2 = Math.Atan(Me.m2) * 180 / Math.PI

        Catch ex As Exception

            ' Values assigned before the failure keep their state; the message only reports the
            ' branch and pK.
            MsgBox("Error calculando ventosa en Ramal ID = " & Me.IDRamal & " en pk=" & Me.pK, MsgBoxStyle.Critical, "SIGOPRAM")
        End Try

    End Sub
    Public Function SaveAll(lTabMacizos As List(Of cTab_Macizos)) As Boolean
        MsgBox("FALTA IMPLEMENTAR")
    End Function
    ''' <summary>
    ''' Reads m1 and m2, so CalculaPendientes has to run first. If IDArc is Nothing or matches no
    ''' arc, it returns without touching any property.
    ''' </summary>
    Public Sub CalculaQAduccion(lArcos As List(Of cArcos), lgamaTuberias As List(Of cTuberias), lTab_Ventosas As List(Of cTab_ventosas), ByVal dDinReduccionQVentosa As Double, ByVal dFactorReduccionQVentosa As Double)
        Dim lTab_ventosasOk As New List(Of cTab_ventosas)
        If Me.IDArc Is Nothing Then Exit Sub
        Dim oArco = lArcos.Find(Function(w) w.IDArc = Me.IDArc)
        If oArco Is Nothing Then
            Exit Sub
        End If

        ' A Nothing material sets lSelVentosas to Nothing and skips the whole calculation.
        Dim sMat As String = oArco.TUB_Material
        If Not sMat Is Nothing Then
            Dim finalC As Double
            Dim factorEmp As Double = 1
            ' mMax and Tub_Dint are stored before the material lookup, so they stay updated even
            ' when that lookup later fails.
            Me.mMax = Math.Max(Math.Abs(Me.m1), Math.Abs(Me.m2))
            Me.Tub_Dint = lArcos.Find(Function(w) w.IDArc = Me.IDArc).TUB_DInt
            ' REGLA DE VENTOSAS DE MENOR DE 2"
            If Me.Tub_Dint > dDinReduccionQVentosa Then
                ' Both the threshold and the factor come from the caller; at or below the
                ' threshold, factorEmp stays 1.
                factorEmp = dFactorReduccionQVentosa
            End If

            ' A material with no matching Referencia clears lSelVentosas and stops before any flow
            ' is computed.
            Dim oTuberia = lgamaTuberias.Find(Function(w) w.Referencia = sMat)
            If oTuberia Is Nothing Then
                Me.lSelVentosas = Nothing
                Exit Sub
            End If
            Me.Tub_HW = oTuberia.C_HW

            ' Worked example: mMax 0.04, Tub_Dint 254 and HW 140 give (254/25.4)^5 = 100000, then
            ' ×0.04 = 4000, √ ≈ 63.25, ×0.133576 ≈ 8.448, ×1.4 ≈ 11.83. That becomes Qm3h ≈ 709.6
            ' and Qls ≈ 197.1.
            finalC = factorEmp * (0.133576 * ((Me.mMax * (Me.Tub_Dint / 25.4) ^ 5) ^ 0.5) * (Me.Tub_HW / 100))
            Me.Qm3h = finalC * 60
            Me.Qls = Me.Qm3h / 3.6
            Me.F = factorEmp
            ' Picks the first "V" row whose range holds Qm3h. The lower bound is inclusive and the
            ' upper bound exclusive, so a flow equal to one row's QMax falls to the next row.
            Dim select_ventosa = lTab_Ventosas.FindAll(Function(w) w.Tipo = "V").Find(Function(w) Me.Qm3h >= w.Qmin And Me.Qm3h < w.QMax)

            If select_ventosa Is Nothing Then
                'los valores determinados no se encuentran en las tablas de sigopram
                'hay que determinar una combinación
                For Each valor In lTab_Ventosas.FindAll(Function(w) w.Tipo = "A").OrderBy(Function(w) w.Qmin)
                    Dim minaire As Double = valor.QMax
                    For Each valor2 In lTab_Ventosas.FindAll(Function(w) w.Tipo = "V").OrderBy(Function(w) w.Qmin)
                        If minaire + valor2.QMax > Qm3h Then
                            lTab_ventosasOk.Add(valor2)
                            lTab_ventosasOk.Add(valor)
                            Me.lSelVentosas = lTab_ventosasOk
                            ' Jumps past both loops, and past the Else branch, to the shared exit
                            ' once a pair is stored.
                            GoTo salir
                        End If
                    Next
                Next

            Else
                lTab_ventosasOk.Add(select_ventosa)
                Me.lSelVentosas = lTab_ventosasOk
            End If

        Else
            Me.lSelVentosas = Nothing
        End If
salir:
    End Sub

End Class
