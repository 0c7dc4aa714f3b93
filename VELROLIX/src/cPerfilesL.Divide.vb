' Splits a long-profile branch, a list of arc vertices with chainage pkIn, into cArcosSegmentos,
' each with two end vertices and 2D and 3D lengths. InformaoAV_oArco_Prop attaches each vertex's
' cArcos first; the grouping splitters skip vertices without one and emit one segment per
' material, per TUB_Q, or per both, from the group's lowest to highest pkIn. The slope splitter
' walks consecutive vertices instead, emitting straight segments and one curved segment per
' vertical curve. Text comparison makes the material matches case-insensitive.
Option Compare Text

Imports System.Drawing.Drawing2D

Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.ArcMapUI

Imports Newtonsoft.Json

Imports Microsoft.Office.Interop


Partial Public Class cPerfilesL

#Region "Perfil largo"

    ''' <summary>
    ''' The return type is undeclared, so callers receive the List as Object. A segment holds only
    ''' its two end vertices, so vertices between them, even of another group, are not recorded.
    ''' </summary>
    Private Function DividePoligonalesPor_DN_Q_(lRamalAv As List(Of cArcosVertices))
        Dim lSegmentos As New List(Of cArcosSegmentos)

        Dim listTubMaterial As List(Of String)
            ' String = in the filters ignores case under Option Compare Text, so Distinct ignores
            ' case too.
            listTubMaterial = lRamalAv.FindAll(Function(x) x.oArco IsNot Nothing).Select(Function(w) w.oArco.TUB_Material).Distinct(StringComparer.CurrentCultureIgnoreCase).ToList


            For Each material As String In listTubMaterial
                Dim listTUB_Q As New List(Of System.Double)
                Dim lFounds As List(Of cArcosVertices)

                '17-12-2017
            lFounds = lRamalAv.FindAll(Function(x) x.oArco IsNot Nothing).FindAll(Function(y) y.oArco.TUB_Material = material)

            ' Rounding to one decimal merges nearby flows: 0.36 and 0.44 both become 0.4 and share
            ' one segment.
            listTUB_Q = lFounds.Select(Function(w) Math.Round(w.oArco.TUB_Q, 1)).Distinct.ToList

                For Each q As System.Double In listTUB_Q

                '17-12-2017
                Dim DN_Min_In As Double = lRamalAv.FindAll(Function(x) x.oArco IsNot Nothing).FindAll(Function(y) y.oArco.TUB_Material = material).FindAll(Function(f) Math.Round(f.oArco.TUB_Q, 1) = q).Min(Function(x) x.pkIn)
                Dim DN_Q_Max_In As Double = lRamalAv.FindAll(Function(x) x.oArco IsNot Nothing).FindAll(Function(y) y.oArco.TUB_Material = material).FindAll(Function(f) Math.Round(f.oArco.TUB_Q, 1) = q).Max(Function(x) x.pkIn)

                ' If several vertices share the extreme pkIn, Find returns the earliest in list
                ' order.
                Dim av1 As cArcosVertices = lRamalAv.FindAll(Function(x) x.oArco IsNot Nothing).Find(Function(y) y.oArco.TUB_Material = material AndAlso Math.Round(y.oArco.TUB_Q, 1) = q AndAlso y.pkIn = DN_Min_In)
                Dim avn As cArcosVertices = lRamalAv.FindAll(Function(x) x.oArco IsNot Nothing).Find(Function(y) y.oArco.TUB_Material = material AndAlso Math.Round(y.oArco.TUB_Q, 1) = q AndAlso y.pkIn = DN_Q_Max_In)

                Dim oArcoSegmentos As New cArcosSegmentos

                oArcoSegmentos.IDArc = av1.IDArc
                oArcoSegmentos.lArcoVertices.Add(av1)
                    oArcoSegmentos.lArcoVertices.Add(avn)

                    ' Example: a group spanning pkIn 120.0 to 345.5 gives 225.5.
                    oArcoSegmentos.dLongitud2D = avn.pkIn - av1.pkIn
                    oArcoSegmentos.dLongitud3D = oArcoSegmentos.getLongitud3D

                    lSegmentos.Add(oArcoSegmentos)
                Next
            Next

        Return lSegmentos
    End Function

    ''' <summary>
    ''' When GetArco returns Nothing the vertex keeps its current oArco, so vertices left without
    ''' one are ignored by the grouping functions.
    ''' </summary>
    Private Sub InformaoAV_oArco_Prop(ByRef lRamalAv As List(Of cArcosVertices))
        For Each avert As cArcosVertices In lRamalAv
            Dim cArc As cArcos = oProjecte.GetArco(avert.IDArc)
            If cArc IsNot Nothing Then avert.oArco = cArc
        Next
    End Sub

    ''' <summary>
    ''' Grouped by material alone, each material yields one segment from its first to its last
    ''' chainage.
    ''' </summary>
    Private Function DividePoligonalesPorDN(lRamalAv As List(Of cArcosVertices))
        Dim lSegmentos As New List(Of cArcosSegmentos)

        Dim listTubMaterial As List(Of String)

        listTubMaterial = lRamalAv.FindAll(Function(x) x.oArco IsNot Nothing).Select(Function(w) w.oArco.TUB_Material).Distinct(StringComparer.CurrentCultureIgnoreCase).ToList


        For Each material As String In listTubMaterial

            Dim DN_Min_In As Double = lRamalAv.FindAll(Function(x) x.oArco IsNot Nothing).FindAll(Function(y) y.oArco.TUB_Material = material).Min(Function(x) x.pkIn)
            Dim DN_Q_Max_In As Double = lRamalAv.FindAll(Function(x) x.oArco IsNot Nothing).FindAll(Function(y) y.oArco.TUB_Material = material).Max(Function(x) x.pkIn)

            Dim av1 As cArcosVertices = lRamalAv.FindAll(Function(x) x.oArco IsNot Nothing).Find(Function(y) y.oArco.TUB_Material = material AndAlso y.pkIn = DN_Min_In)
            Dim avn As cArcosVertices = lRamalAv.FindAll(Function(x) x.oArco IsNot Nothing).Find(Function(y) y.oArco.TUB_Material = material AndAlso y.pkIn = DN_Q_Max_In)

            Dim oArcoSegmentos As New cArcosSegmentos

            oArcoSegmentos.IDArc = av1.IDArc
            oArcoSegmentos.lArcoVertices.Add(av1)
            oArcoSegmentos.lArcoVertices.Add(avn)

            oArcoSegmentos.dLongitud2D = avn.pkIn - av1.pkIn
            oArcoSegmentos.dLongitud3D = oArcoSegmentos.getLongitud3D

            lSegmentos.Add(oArcoSegmentos)

        Next

        Return lSegmentos
    End Function

    Private Function DividePoligonalesPorTUB_Q(lRamalAv As List(Of cArcosVertices))
        Dim lSegmentos As New List(Of cArcosSegmentos)

        ' The grouping key is TUB_Q scaled by one million and rounded: 0.0123456 and 0.01234551
        ' both give 12346 and share a segment.
        Dim listTUB_Q As List(Of Double) = lRamalAv.FindAll(Function(x) x.oArco IsNot Nothing).Select(Function(w) Math.Round(w.oArco.TUB_Q * 1000000, 0)).Distinct.ToList


        For Each TUB_Q As Double In listTUB_Q
            Dim DN_Min_In As Double = lRamalAv.FindAll(Function(x) x.oArco IsNot Nothing).FindAll(Function(y) Val(Math.Round(y.oArco.TUB_Q * 1000000, 0)) = TUB_Q).Min(Function(x) x.pkIn)
            Dim DN_Q_Max_In As Double = lRamalAv.FindAll(Function(x) x.oArco IsNot Nothing).FindAll(Function(y) Val(Math.Round(y.oArco.TUB_Q * 1000000, 0)) = TUB_Q).Max(Function(x) x.pkIn)

            Dim av1 As cArcosVertices = lRamalAv.FindAll(Function(x) x.oArco IsNot Nothing).Find(Function(y) Val(Math.Round(y.oArco.TUB_Q * 1000000, 0)) = TUB_Q AndAlso y.pkIn = DN_Min_In)
            Dim avn As cArcosVertices = lRamalAv.FindAll(Function(x) x.oArco IsNot Nothing).Find(Function(y) Val(Math.Round(y.oArco.TUB_Q * 1000000, 0)) = TUB_Q AndAlso y.pkIn = DN_Q_Max_In)

            Dim oArcoSegmentos As New cArcosSegmentos

            oArcoSegmentos.IDArc = av1.IDArc
            oArcoSegmentos.lArcoVertices.Add(av1)
            oArcoSegmentos.lArcoVertices.Add(avn)

            oArcoSegmentos.dLongitud2D = avn.pkIn - av1.pkIn
            oArcoSegmentos.dLongitud3D = oArcoSegmentos.getLongitud3D

            lSegmentos.Add(oArcoSegmentos)

        Next

        Return lSegmentos
    End Function

    ''' <summary>
    ''' Pairs each vertex with the one before it; non-densified vertices close a straight segment,
    ''' while a run of densified vertices is emitted once as a curved segment.
    ''' </summary>
    Private Function DividePoligonalesPorPendientes(lRamalAv As List(Of cArcosVertices))
        Dim IDAcuerdoIN As Integer
        Dim lSegmentos As New List(Of cArcosSegmentos)

        ' ID of the last curve emitted, -1 before any.
        Dim acuerdo0 As Object = -1

        For cont As Integer = 1 To lRamalAv.Count - 1
            Dim av1 As cArcosVertices = lRamalAv(cont - 1)
            Dim av2 As cArcosVertices = lRamalAv(cont)

            If Not av2.isDensificado Then
                Dim oArcoSegmentos As New cArcosSegmentos

                oArcoSegmentos.IDArc = av1.IDArc
                oArcoSegmentos.lArcoVertices.Add(av1)
                oArcoSegmentos.lArcoVertices.Add(av2)

                oArcoSegmentos.dLongitud2D = av2.pkIn - av1.pkIn
                oArcoSegmentos.dLongitud3D = oArcoSegmentos.getLongitud3D
                ' Rise over 2D run, rounded to three decimals: Z from 100.0 to 101.5 over 50 gives
                ' 0.03. Equal pkIn makes the Double division yield infinity or NaN.
                oArcoSegmentos.dPendiente = Math.Round((av2.Z - av1.Z) / oArcoSegmentos.dLongitud2D, 3)
                oArcoSegmentos.Tipo = cArcosSegmentos.TipoSegmento.Recto

                lSegmentos.Add(oArcoSegmentos)
            Else
                'Si el vertice es densificado se comprueba si es un nuevo acuerdo
                IDAcuerdoIN = av2.IDAcuerdo

                ' Later vertices of the same curve fail this test, so each curve yields one
                ' segment.
                If acuerdo0 <> IDAcuerdoIN Then

                    'En el listado de vertices obtengo el ultimo vertice del acuerdo
                    Dim NºvertInsert As Integer = lRamalAv.FindAll(Function(p) p.IDAcuerdo = IDAcuerdoIN).Count
                    av2 = lRamalAv(cont + NºvertInsert - 1)

                    Dim oAcuerdo As cAcuerdos = lAcuerdos.Find(Function(w) w.ID = IDAcuerdoIN)

                    Dim cCircularArc As ICircularArc
                    cCircularArc = oAcuerdo.Curve

                    Dim oAcuerdosSegmentos As New cArcosSegmentos
                    oAcuerdosSegmentos.IDArc = av1.IDArc
                    oAcuerdosSegmentos.lArcoVertices.Add(av1)
                    oAcuerdosSegmentos.lArcoVertices.Add(av2)

                    oAcuerdosSegmentos.dLongitud2D = av2.pkIn - av1.pkIn
                    oAcuerdosSegmentos.dLongitud3D = cCircularArc.Length

                    ' For curved segments dPendiente stores the radius rounded to two decimals,
                    ' not a slope; Tipo tells the two apart.
                    oAcuerdosSegmentos.dPendiente = Math.Round(cCircularArc.Radius, 2)
                    oAcuerdosSegmentos.Tipo = cArcosSegmentos.TipoSegmento.Curvo

                    lSegmentos.Add(oAcuerdosSegmentos)

                    acuerdo0 = IDAcuerdoIN
                End If
            End If
        Next

        Return lSegmentos
    End Function

#End Region

End Class
