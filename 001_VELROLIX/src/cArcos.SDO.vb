''' <summary>
''' Arc member the SDO build reads (cSDO.createList_SDO_Terciarias matches an outlet to its arc by it).
''' </summary>
Partial Public Class cArcos
    Public Property iArcId As Integer
End Class
