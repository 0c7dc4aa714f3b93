''' <summary>
''' Declares an empty form class with no members or behavior.
''' </summary>
Public Class frmIBER_risk

End Class
