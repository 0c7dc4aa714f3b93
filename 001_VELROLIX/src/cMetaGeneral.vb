Option Compare Text

''' <summary>
''' General metadata of the project (Meta_General table).
''' </summary>
Public Class cMetaGeneral
    Public Property sHeadLossFormula As String
    Public Property bUse3DLength As Boolean

End Class
