Public Class cSdo_Seccionaments
    Inherits cSdo_Estaciones

    Public Property pcat As String
    Public Property idEstacion As Integer
    ''' <summary>
    ''' Starts as an empty list, so callers can add items without creating it first.
    ''' </summary>
    Public Property lVSC As List(Of cSeccionament) = New List(Of cSeccionament)()
    ''' <summary>
    ''' Also created empty when the object is built, just like lVSC.
    ''' </summary>
    Public Property lSeccionaEquips As List(Of cSdo_SeccionaEquips) = New List(Of cSdo_SeccionaEquips)()

End Class
