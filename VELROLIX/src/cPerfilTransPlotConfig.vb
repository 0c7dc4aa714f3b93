''' <summary>
''' Holds plot settings as plain properties with no logic: a PlotType choice plus Plotdx, PlotNLin
''' and PlotNCol values.
''' </summary>
Public Class cPerfilTransPlotConfig
    Public Enum PlotType As Integer
        SobrePerfilLongitudinal = 1
        SobrePlanta = 2
        Horizontales = 3
        Agrupados = 4

    End Enum
    ''' <summary>
    ''' The enum starts at 1, so an unset PlotTipo holds 0, which matches no PlotType member.
    ''' </summary>
    Public Property PlotTipo As PlotType
    Public Property Plotdx As Double
    Public Property PlotNLin As Single
    Public Property PlotNCol As Single

End Class
