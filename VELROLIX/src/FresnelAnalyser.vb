' Holds the results of a Fresnel-zone analysis over a profile and renders them as CSV or as a
' summary text. AnalisisFresnelFila carries the values for one sampled point, and cFresnelAnalyser
' holds the global figures plus the list of those rows. Nothing in this code fills or recomputes
' these values, so the caller must keep the counts, maxima and rows consistent before calling
' ToCsv or ToSummaryText.
Option Strict On
Option Explicit On
''' <summary>Resultado de una fila del análisis de Fresnel con datos reales.</summary>
Public Class AnalisisFresnelFila
    Public Property L As Double               ' Distancia acumulada (m)
    Public Property MDT As Double
    Public Property ZRayo As Double           ' Cota del rayo
    Public Property F100Sup As Double
    Public Property F100Inf As Double
    Public Property FiSup As Double
    Public Property FiInf As Double
    Public Property IntrF100 As Double        ' % intrusión F100
    Public Property IntrFi As Double          ' % intrusión Fi
    Public Property Margen As Double          ' Margen (m)
End Class

''' <summary>Resultado global del análisis de Fresnel sobre un perfil.</summary>
Public Class cFresnelAnalyser

#Region "Propiedades globales"

    Public Property MaxIntrusionF100 As Double
    Public Property MaxIntrusionFi As Double
    Public Property MargenMinimo As Double
    Public Property PuntoCriticoL As Double
    Public Property NumPuntos As Integer
    Public Property NumPuntosIntrusionF100 As Integer
    Public Property NumPuntosIntrusionFi As Integer

#End Region

#Region "Detalle por punto"

    ''' <summary>
    ''' Starts as an empty list, so ToCsv returns only the header until rows are added; its Count is
    ''' not tied to NumPuntos.
    ''' </summary>
    Public Property Detalle As New List(Of AnalisisFresnelFila)

#End Region

#Region "Propiedades calculadas"

    Public ReadOnly Property PorcentajePuntosIntrusionF100 As Double
        Get
            ' Avoids dividing by zero when no points are set; for example, 12 intruded points out
            ' of 40 gives 30.
            If NumPuntos <= 0 Then Return 0
            Return 100.0 * CDbl(NumPuntosIntrusionF100) / CDbl(NumPuntos)
        End Get
    End Property

    Public ReadOnly Property PorcentajePuntosIntrusionFi As Double
        Get
            If NumPuntos <= 0 Then Return 0
            Return 100.0 * CDbl(NumPuntosIntrusionFi) / CDbl(NumPuntos)
        End Get
    End Property

#End Region

#Region "Métodos"

    Public Function ToCsv(Optional sep As String = ";") As String
        Dim sb As New System.Text.StringBuilder
        ' The header order must match the field order written for each row below, or the columns
        ' will be misaligned.
        sb.AppendLine(String.Join(sep, {"L(m)", "MDT", "ZRayo", "F100_sup", "F100_inf", "Fi_sup", "Fi_inf",
                            "IntrF100(%)", "IntrFi(%)", "Margen(m)"}))
        For Each f In Detalle
            ' N2 and N1 format with the current culture, so group or decimal separators can appear
            ' inside values; a separator such as "," may then split a single number.
            sb.AppendLine(String.Join(sep,
                                      {f.L.ToString("N2"), f.MDT.ToString("N2"), f.ZRayo.ToString("N2"),
                                       f.F100Sup.ToString("N2"), f.F100Inf.ToString("N2"),
                                       f.FiSup.ToString("N2"), f.FiInf.ToString("N2"),
                                       f.IntrF100.ToString("N1"), f.IntrFi.ToString("N1"),
                                       f.Margen.ToString("N2")}))
        Next
        Return sb.ToString
    End Function

    Public Function ToSummaryText() As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("────────────────── Análisis Fresnel (datos reales) ─────────────")
        ' Prints the stored global properties as they stand and does not derive them from Detalle.
        sb.AppendLine($"Punto crítico (L):           {PuntoCriticoL:N1} m")
        sb.AppendLine($"Margen mínimo:               {MargenMinimo:N2} m")
        sb.AppendLine($"Máx. intrusión F100:         {MaxIntrusionF100:N1}%")
        sb.AppendLine($"Máx. intrusión Fi:           {MaxIntrusionFi:N1}%")
        sb.AppendLine($"Puntos intruidos F100:       {NumPuntosIntrusionF100}/{NumPuntos}  ({PorcentajePuntosIntrusionF100:N1} %)")
        sb.AppendLine($"Puntos intruidos Fi:         {NumPuntosIntrusionFi}/{NumPuntos}  ({PorcentajePuntosIntrusionFi:N1} %)")
        Return sb.ToString
    End Function

#End Region

End Class
