''' <summary>
''' Plain record of public mutable fields (a string id, X, Y and Z, more Doubles and a Long) with no
''' logic.
''' </summary>
Public Class cPiezoPT
    Public idToma As String
    Public X As Double
    Public Y As Double
    Public Z As Double
    Public ZTomaPiezo As Double
    Public ZPiezo As Double
    Public PDisp As Double
    Public PixelSup As Double
    Public ID_PAR As Long
    Public J As Double

End Class
