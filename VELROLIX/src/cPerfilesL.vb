Option Explicit On
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows.Forms
Imports ESRI.ArcGIS.DataSourcesRaster

Partial Public Class cPerfilesL
#Region "Propietats"
    Public Property oProjecte As cProjecte
    Public Property oGAM As cGlobalsArcMap
    Public Property ImpresioPorHojas As Boolean
    Public Property LongitudHojaPK As Long
    Public Property MargenHojas As Double
    Public Property OffsetYZFactor As Double
    Public Property OffSetYZ As Double
    Public Property ProfTubMin As Double
    Public Property ProfTubMax As Double 'Valor no utilizado
    Public Property Red As String ' Guarda la Red JALVOTRO, TRA,FEC... del LINIAREF
    Public Property RamalID As Integer
    Public Property lMDTVertices As List(Of cArcosVertices)

    ''' <summary>
    ''' Vertis dels arcs del tram de la Tuberia
    ''' </summary>
    Public Property lTuberiaAV As List(Of cArcosVertices) 'From TUBERIAARCVERTICES (vertex de los arcos de la tubería)

    Public Property oBaseTuberiaPolylineNormalizada As ESRI.ArcGIS.Geometry.IPolyline

    ''' <summary>
    ''' Return the X coord of origin's perfil tec
    ''' </summary>
    Public Property OrigenPerfilX As Double

    ''' <summary>
    ''' Return the Y coord of origin's perfil tec
    ''' </summary>
    Public Property OrigenPerfilY As Double

    ''' <summary>
    ''' Valor de distancia maxima para el eje Z que se fija en la pla, para cada ramal
    ''' </summary>
    Public Property ZAxisLengthMax As Integer
    Public Property ZAxisMajorMultiples As Integer
    Private Property ZAxisMinValue As Integer

    ''' <summary>
    ''' Angulo con el que se quiere que salgan los tubos de las ventosas
    ''' </summary>
    Public Property dAngVentosas As Double
    Public Property dDinReduccionQVentosa As Double
    Public Property dFactorReduccionQVentosa As Double
#End Region
#Region "Propietats Caixa Estadistiques"
    Public Property BoxTuberiasH As Double
    Public Property BoxCaualesH As Double
    Public Property BoxPendientesH As Double
    Public Property BoxTerrenoH As Double
    Public Property BoxBaseRasaH As Double
    Public Property BoxEscavacionH As Double
    Public Property BoxRecobrimentoH As Double
#End Region
#Region "Propiedades de las Guitarras"
    ''' <summary>
    ''' Distancia del Titulo de las barras del RP a la propia barra
    ''' </summary>
    Public Property dDistaciaTitulosBarras As Double

    ''' <summary>
    ''' Gap entre los textos en eje X para profundidad y distancia
    ''' </summary>
    Public Property dGapGuitarraEjeX As Double
#End Region
#Region "Llistes"
    Public Property lTabRamales As List(Of cTab_Ramals) ' Llistat dels Ramals del Projecte
    Public Property NomRamal As String
    Public Property lAcuerdos As List(Of cAcuerdos)
    Public Property lPiezasEspeciales As List(Of cPiezasEspeciales)
    Public Property lValvulasSeccionament As List(Of cSeccionament)
    Public Property lDesagues As List(Of cDesagues)
    Public Property lVentosas As List(Of cVentosas)
    Public Property lMacizosV As List(Of cMacizosV)
    Public Property lelementosGenericos As List(Of cElementosGenericos)
    Public Property lPerfilesT As List(Of cPerfilesT)
#End Region
#Region "Propietats per gestió de fulles"
    Public Property dMaxPK As Double
    Public Property IsEmpty As Boolean
    ''' <summary>
    ''' MDT a utilizar por el Ramal vigente
    ''' </summary>
    Public Property oMDT As IRaster2
    ''' <summary>
    ''' Pk de inicio del ramal
    ''' </summary>
    Public Property pkIniramal As Double
    ''' <summary>
    ''' Lista de los pks de los cortes de hojas y subhojas
    ''' </summary>
    Public Property lPksCorteHojasYSubHojas As List(Of Integer)
    ''' <summary>
    ''' Lista de los pks de los puntos limite de las hojas
    ''' </summary>
    Public Property lLimHojasPk As List(Of Integer)
    ''' <summary>
    ''' Lista de los pks de los puntos limite de las subhojas
    ''' </summary>
    Public Property lLimSubHojasPK As List(Of Integer)
    ''' <summary>
    ''' Then intervention of 3 groups for the plans numbering
    ''' </summary>
    Public Property is3ria As Boolean
    ''' <summary>
    '''  Distància entre els punts de generació de la Caixa
    ''' </summary>
    Public Property deltaPksBox As Double
#End Region

    ''' <summary>
    ''' Returns the elevation at chainage aPK by walking lTuberiaAV in pairs and reading the
    ''' matching segment of oBaseTuberiaPolylineNormalizada. Returns -9999 when no stretch contains
    ''' aPK.
    ''' </summary>
    Public Function InterpolaZporPK2(aPK As Double) As Double
        Dim dResultado As Double
        Try
            Dim lVertices As List(Of cArcosVertices)
            Dim oSegment As ESRI.ArcGIS.Geometry.ISegment
            ' Segment i of this polyline is taken to span vertices i and i+1 of lTuberiaAV, so
            ' both must stay in the same order and count.
            Dim oSegColl As ESRI.ArcGIS.Geometry.ISegmentCollection = CType(oBaseTuberiaPolylineNormalizada, ESRI.ArcGIS.Geometry.ISegmentCollection)
            lVertices = lTuberiaAV
            ' A chainage up to 1 unit past the last vertex is pulled back onto it, e.g. last pkIn
            ' 250.0 and aPK 250.6 give 250.0. A chainage 1 unit or more past it gets -9999.
            If aPK > lVertices(lVertices.Count - 1).pkIn And aPK - lVertices(lVertices.Count - 1).pkIn < 1 Then aPK = lVertices(lVertices.Count - 1).pkIn
            For i As Integer = 0 To lVertices.Count - 2
                Dim oVertIni As cArcosVertices = lVertices(i)
                Dim oVertFin As cArcosVertices = lVertices(i + 1)
                ' Both sides are rounded to 3 decimals so a chainage that sits on a vertex still
                ' matches. On a shared vertex the earlier stretch wins.
                If Math.Round(oVertIni.pkIn, 3) <= Math.Round(aPK, 3) And Math.Round(oVertFin.pkIn, 3) >= Math.Round(aPK, 3) Then
                    Dim iSegment As Integer = i
                    oSegment = oSegColl.Segment(iSegment)
                    Dim dZ, dDeltaPk, dDeltaZ As Double
                    If oSegment.GeometryType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryCircularArc Then
                        Dim dCentroX, dCentroY As Double
                        Dim oArc As ESRI.ArcGIS.Geometry.ICircularArc = CType(oSegment, ESRI.ArcGIS.Geometry.ICircularArc)
                        Dim dRadio As Double = oArc.Radius
                        dCentroX = oArc.CenterPoint.X
                        dCentroY = oArc.CenterPoint.Y
                        ' In the normalised polyline X is the chainage itself, so the arc is
                        ' solved for Y at X = aPK.
                        Dim dX As Double = aPK
                        Dim dDistX As Double = Math.Abs(dX - dCentroX)
                        Dim dDistY As Double = Math.Sqrt(Math.Pow(dRadio, 2) - Math.Pow(dDistX, 2))
                        Dim dY As Double
                        ' Takes the upper point of the circle if it falls within the arc's
                        ' envelope, with 0.3 of slack. Otherwise it takes the lower point.
                        If dCentroY + dDistY >= oSegment.Envelope.YMin - 0.3 And dCentroY + dDistY <= oSegment.Envelope.YMax + 0.3 Then
                            dY = dCentroY + dDistY
                        Else
                            dY = dCentroY - dDistY
                        End If
                        ' Undoes the drawing scale, e.g. Y 120, OffSetYZ 20 and OffsetYZFactor 10
                        ' give Z 10.
                        dZ = (dY - OffSetYZ) / OffsetYZFactor
                    Else
                        ' Straight stretches interpolate linearly between vertex elevations, e.g.
                        ' Z 10 at pk 0 and 14 at pk 100 give 12 at pk 50.
                        dDeltaPk = oVertFin.pkIn - oVertIni.pkIn
                        dDeltaZ = oVertFin.Z - oVertIni.Z
                        Dim dPendiente As Double = dDeltaZ / dDeltaPk
                        dZ = oVertIni.Z + (aPK - oVertIni.pkIn) * dPendiente
                    End If
                    dResultado = dZ
                    Return dResultado
                End If
            Next
            dResultado = -9999
        Catch ex As Exception
            ' After the message the caller gets the value held so far, which is 0 if the error
            ' came before any result was set.
            MsgBox("Error interpolando Z en el pk" & CStr(aPK) & " del ramal ID=" & CStr(RamalID) & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly)
        End Try
        Return dResultado
    End Function
End Class
