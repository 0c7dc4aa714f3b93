' Reads vertical macizo records from a geodatabase and sizes each one from the pipe profile around
' its chainage pK. GetListOfMacizosV builds plain records from the MacizosV feature class at
' sGeoPath. CalculaPendientes takes the steepest grade on each side of pK into m1 and m2, looking
' within a radius and not past the neighbouring blocks. DimensionaMacizoV turns the larger of
' those grades into a thrust, a concrete volume and a catalogue type. DimensionaMacizoV reads m1
' and m2, so CalculaPendientes must run first on the same object. Option Compare Text makes the
' string comparisons here case-insensitive, including the IDArc and pipe material lookups.
Option Compare Text
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Public Class cMacizosV

    Public Property sGeoPath As String
    ''' <summary>
    ''' Keeps the geodatabase path that GetListOfMacizosV opens; records built from features use the
    ''' parameterless constructor and leave it unset.
    ''' </summary>
    Public Sub New(aGeoPath As String)
        sGeoPath = aGeoPath
    End Sub

    Public Sub New()

    End Sub
    ''' <summary>
    ''' OBJECTID and Ramal are untyped, so they hold whatever object the feature field returns.
    ''' </summary>
    Property OBJECTID
    Property X As Double
    Property Y As Double
    Property Z As Double
    Property IDRamal As Integer
    Property pK As Double

    Property oAV As cArcosVertices

    Property Ramal
    ''' <summary>
    ''' Stays -1 when the feature's ID_PerfilPT field is null.
    ''' </summary>
    Property ID_PerfilPT As Long = -1
    Property Red As String
    Property IDArc As String
    Property Obs As String
    Property TipoMacizo As String
    Property Vol As Double
    Property F As Double
    Property DN As Long
    Property PN As Long
    Property TUB_Dint As Double
    Property TubRef As String
    Property P As Double

    ''' <summary>
    ''' mMax is the larger absolute slope, m1 and m2 are the steepest slopes before and after pK,
    ''' and the angles are their arctangents in degrees.
    ''' </summary>
    Property mMax As Double
    Property m1 As Double
    Property m2 As Double
    Property ang1 As Double
    Property ang2 As Double
    Property angMax As Double

    Property AddToPlanta As Boolean

    Public Function GetListOfMacizosV(Optional sRed As String = "") As List(Of cMacizosV)
        Dim oM As cMacizosV
        Dim lMacizosV As New List(Of cMacizosV)
        Try
            Dim QFilter As IQueryFilter = New QueryFilter
            ' An empty sRed leaves the where clause empty, so every feature is returned; otherwise
            ' single quotes are doubled to keep the value a valid SQL literal.
            If sRed = "" Then
                QFilter.WhereClause = ""
            Else
                QFilter.WhereClause = "RED = '" & sRed.Replace("'", "''") & "'"
            End If

            Dim pFeatCursor As IFeatureCursor
            Dim pFC As IFeatureClass

            pFC = g_oGlobalsArcGis.GetFClassFromGeoDataBase(sGeoPath, "MacizosV", True)

            pFeatCursor = pFC.Search(QFilter, False)
            Dim pFeature As IFeature = pFeatCursor.NextFeature()

            Do Until pFeature Is Nothing

                oM = New cMacizosV
                oM.OBJECTID = pFeature.Value(pFeature.Fields.FindField("OBJECTID"))
                ' Each field is copied only when it is not DBNull, so null fields keep the
                ' property defaults (0, Nothing, or -1 for ID_PerfilPT).
                If pFeature.Value(pFeature.Fields.FindField("X")).GetType.ToString <> "System.DBNull" Then oM.X = pFeature.Value(pFeature.Fields.FindField("X"))
                If pFeature.Value(pFeature.Fields.FindField("Y")).GetType.ToString <> "System.DBNull" Then oM.Y = pFeature.Value(pFeature.Fields.FindField("Y"))
                If pFeature.Value(pFeature.Fields.FindField("Z")).GetType.ToString <> "System.DBNull" Then oM.Z = pFeature.Value(pFeature.Fields.FindField("Z"))
                If pFeature.Value(pFeature.Fields.FindField("IDRamal")).GetType.ToString <> "System.DBNull" Then oM.IDRamal = pFeature.Value(pFeature.Fields.FindField("IDRamal"))

                If pFeature.Value(pFeature.Fields.FindField("Ramal")).GetType.ToString <> "System.DBNull" Then oM.Ramal = pFeature.Value(pFeature.Fields.FindField("Ramal"))
                If pFeature.Value(pFeature.Fields.FindField("pk")).GetType.ToString <> "System.DBNull" Then oM.pK = pFeature.Value(pFeature.Fields.FindField("pk"))

                If pFeature.Value(pFeature.Fields.FindField("ID_PerfilPT")).GetType.ToString <> "System.DBNull" Then oM.ID_PerfilPT = pFeature.Value(pFeature.Fields.FindField("ID_PerfilPT"))
                If pFeature.Value(pFeature.Fields.FindField("Red")).GetType.ToString <> "System.DBNull" Then oM.Red = pFeature.Value(pFeature.Fields.FindField("Red"))
                If pFeature.Value(pFeature.Fields.FindField("IDArc")).GetType.ToString <> "System.DBNull" Then oM.IDArc = pFeature.Value(pFeature.Fields.FindField("IDArc"))
                If pFeature.Value(pFeature.Fields.FindField("obs")).GetType.ToString <> "System.DBNull" Then oM.Obs = pFeature.Value(pFeature.Fields.FindField("obs"))

                lMacizosV.Add(oM)
                pFeature = pFeatCursor.NextFeature()
            Loop
            If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)
        Catch ex As Exception
            ' On any failure the error is shown and Nothing is returned instead of a partial list,
            ' so callers must check for Nothing.
            oM = Nothing
            lMacizosV = Nothing
            MessageBox.Show("Could not read get MacizosV List: " + ex.Message + ex.StackTrace, "SIGOPRAM")

        End Try
        Return lMacizosV
    End Function

    Friend Sub CalculaPendientes(oPerfil As cPerfilesL, lMacizos As List(Of cMacizosV), LRadio As Double)
        Try
            Dim lPerfilAV As List(Of cArcosVertices) = oPerfil.lTuberiaAV
            ' Sorting builds a new list, so the caller's list keeps its order, and the neighbours
            ' of a block become the adjacent items by pK.
            lMacizos = (From M In lMacizos Order By M.pK).ToList

            ' A pK past the last vertex can be pulled back to 0.01 before it if the user confirms;
            ' on Cancel the original pK is kept.
            Dim pkMax As Double = (From av In lPerfilAV Select av.pkIn).Max
            If pK > pkMax Then
                Dim r As MsgBoxResult = MsgBox("Macizo vertical con PK = " & pK & " superior al pk máximo del ramal (" & IDRamal & ") = " & pkMax & "!" & vbNewLine _
                    & "Desea mover macizo vertical al final del ramal?", vbOKCancel, "SIGOPRAM")
                If r = vbOK Then pK = pkMax - 0.01
            End If

            Dim lPend1 As New List(Of Double)
            Dim lPend2 As New List(Of Double)

            ' Seeding each list with 0 keeps Max from failing on a side with no segments and makes
            ' 0 the smallest possible result.
            lPend1.Add(0)
            lPend2.Add(0)

            Dim pkSearch As Double = pK
            Dim pk1 As Double
            Dim pk2 As Double

            Dim pkIniBusq As Double = pkSearch - LRadio
            Dim pkFiBusq As Double = pkSearch + LRadio
            Dim lPkI As New List(Of Double)
            Dim lPkF As New List(Of Double)

            Dim lMacizos2 As New List(Of cMacizosV)
            ' Finds this block by equal pK and takes the chainages of the blocks just before and
            ' after it; ±999999999 means there is no neighbour on that side.
            For i As Integer = 0 To lMacizos.Count - 1
                Dim o As cMacizosV = lMacizos.Item(i)
                If o.pK = pK Then
                    If i > 0 And i < lMacizos.Count - 1 Then
                        pk1 = lMacizos.Item(i - 1).pK
                        pk2 = lMacizos.Item(i + 1).pK
                    ElseIf i = 0 Then
                        pk1 = -999999999
                        If i < lMacizos.Count - 1 Then
                            pk2 = lMacizos.Item(i + 1).pK
                        Else
                            pk2 = 999999999
                        End If
                    ElseIf i = lMacizos.Count - 1 Then
                        pk1 = lMacizos.Item(i - 1).pK
                        pk2 = 999999999
                    End If
                End If
            Next

            ' The search window is pK ± LRadio, clipped to the neighbours. For example, pK = 100
            ' and LRadio = 50, with blocks at 80 and 200, give a window from 80 to 150.
            lPkI.Add(pkIniBusq)
            lPkI.Add(pk1)
            pkIniBusq = lPkI.Max
            lPkF.Add(pkFiBusq)
            lPkF.Add(pk2)
            pkFiBusq = lPkF.Min

            Dim lAVbusq As List(Of cArcosVertices) = lPerfilAV.FindAll(Function(w As cArcosVertices) w.pkIn >= pkIniBusq And w.pkIn <= pkFiBusq)
            ' When no vertex falls in the window, the vertices returned by GetBoundaryAv1Av2fromPK
            ' for pK are used instead.
            If lAVbusq.Count = 0 Then lAVbusq = oPerfil.GetBoundaryAv1Av2fromPK(oPerfil.lTuberiaAV, pK)
            Dim pkIni As Double = (From av In lAVbusq Select av.pkIn).Min
            Dim pkFin As Double = (From av In lAVbusq Select av.pkIn).Max


            ' Unless the window already ends on a neighbour's chainage, the vertex just outside
            ' that end (by position in lTuberiaAV) is added, so the segment crossing that edge is
            ' counted.
            If pkIni <> pk1 Then
                Dim idx As Integer = lPerfilAV.IndexOf(lAVbusq(0))
                If idx > 0 Then lAVbusq.Insert(0, lPerfilAV(idx - 1))
            End If
            If pkFin <> pk2 Then
                Dim idx As Integer = lPerfilAV.IndexOf(lAVbusq(lAVbusq.Count - 1))
                If idx < lPerfilAV.Count - 1 Then lAVbusq.Insert(lAVbusq.Count, lPerfilAV(idx + 1))
            End If

            ' sentidoBusq is fixed at 2, so each slope is that of the segment from a vertex to the
            ' next one; the last vertex has no next one and ends the loop.
            Dim sentidoBusq As Integer = 2
            For i As Integer = 0 To lAVbusq.Count - 1
                Dim AV1 As cArcosVertices = lAVbusq(i)
                Dim pkAV1 As Double = AV1.pkIn
                Dim ZAV1 As Double = AV1.Z
                Dim lPend As Double

                If sentidoBusq = 1 Then
                    lPend = Math.Abs(ZAV1 - Z) / Math.Abs(pkAV1 - pK)
                End If
                If sentidoBusq = 2 Then
                    If i + 1 > lAVbusq.Count - 1 Then Exit For
                    Dim AV2 As cArcosVertices = lAVbusq(i + 1)
                    lPend = Math.Abs(AV1.Z - AV2.Z) / Math.Abs(AV1.pkIn - AV2.pkIn)
                End If
                ' A segment counts on the side of its starting vertex. For example, vertices at pk
                ' 90 (Z 10) and pk 110 (Z 12) give 2/20 = 0.1 on the before side when pK = 100.
                If pkAV1 < pkSearch Then
                    lPend1.Add(lPend)
                Else
                    lPend2.Add(lPend)
                End If

            Next

            m1 = lPend1.Max
            m2 = lPend2.Max

            Me.ang1 = Math.Atan(m1) * 180 / Math.PI
            Me.ang2 = Math.Atan(m2) * 180 / Math.PI

        Catch ex As Exception
            ' On error, m1, m2 and the angles keep whatever values they already had.
            MsgBox("Error calculando ventosa en Ramal ID = " & IDRamal & " en pk=" & pK, MsgBoxStyle.Critical, "SIGOPRAM")
        End Try
    End Sub

    Friend Sub DimensionaMacizoV(lArcos As List(Of cArcos), lTab_Tuberias As List(Of cTuberias), lTab_Macicos As List(Of cTab_Macizos), Optional densidadHormigon As Double = 2.3, Optional coefSegur As Double = 1.5, Optional MargeP As Double = 40, Optional TipoP As Integer = 1)
        ' With no matching arc, the method returns and none of the results change.
        Dim oArcoMacizo As cArcos = lArcos.Find(Function(w As cArcos) w.IDArc = IDArc)
        If oArcoMacizo Is Nothing Then
            MsgBox("Macizo vertical asociado a un IDArc (" & IDArc & ") no existente")
            Exit Sub
        End If
        Dim pmax As Double
        ' m is the larger absolute slope; for example, m1 = 0.1 and m2 = -0.3 give m = 0.3.
        Dim m As Double = If(Math.Abs(m1) > Math.Abs(m2), Math.Abs(m1), Math.Abs(m2))
        ' TUB_DInt is in mm, so dividing by 1000 gives the area in m².
        Dim area As Double = Math.PI * (oArcoMacizo.TUB_DInt / 1000) ^ 2 / 4
        ' When TipoP = 1, the arc's static pressure plus the margin MargeP (both in m) is used.
        ' Otherwise the catalogue maximum pressure for the pipe material is used, a limit that
        ' takes no margin.
        If TipoP = 1 Then
            pmax = oArcoMacizo.TUB_PEstatica + MargeP
        Else
            Dim Tuberia As cTuberias = lTab_Tuberias.Find(Function(w As cTuberias) w.Referencia = oArcoMacizo.TUB_Material)
            If Tuberia Is Nothing Then
                MsgBox("Macizo vertical asociado a un tipo de tuberia  (" & oArcoMacizo.TUB_Material & ") no existente en la gama de tuberias")
                Exit Sub
            End If
            pmax = Tuberia.PMaxima
        End If
        ' Thrust at a bend deflecting by θ = atan(m) is 2·p·A·sin(θ/2), times the safety
        ' coefficient. For example, m = 1 gives θ = 45° and sin(22.5°) ≈ 0.383. With
        ' TUB_DInt = 200 mm, A ≈ 0.0314 m², so fuerza ≈ 0.024·pmax·coefSegur (0.036·pmax
        ' with the default 1.5).
        Dim fuerza As Double = 2 * pmax * area * Math.Sin(Math.Atan(m) / 2) * coefSegur
        ' The volume is the force divided by the concrete density, which defaults to 2.3.
        Dim volumen As Double = fuerza / densidadHormigon
        ' The first catalogue row whose VolMin to VolMax range contains the volume, bounds
        ' included, gives the type; when no row does, TipoMacizo becomes "?" and the other results
        ' keep their earlier values.
        Dim oTab_Macizo As cTab_Macizos = lTab_Macicos.Find(Function(w As cTab_Macizos) w.VolMax >= volumen And w.VolMin <= volumen)
        If Not oTab_Macizo Is Nothing Then
            Me.TipoMacizo = oTab_Macizo.Tipo
            Me.Vol = volumen
            Me.P = pmax
            Me.F = fuerza
            Me.DN = oArcoMacizo.TUB_DN
            Me.PN = oArcoMacizo.TUB_PN
            Me.TUB_Dint = oArcoMacizo.TUB_DInt
            Me.TubRef = oArcoMacizo.TUB_Material
            Me.mMax = m
            Me.ang1 = Math.Atan(Me.m1) * 180 / Math.PI
            Me.ang2 = Math.Atan(Me.m2) * 180 / Math.PI
            Me.angMax = Math.Atan(m) * 180 / Math.PI
        Else
            Me.TipoMacizo = "?"
        End If
    End Sub


End Class
