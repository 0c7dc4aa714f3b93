''' <summary>
''' Holds three string properties and a code dictionary that starts empty for each instance.
''' </summary>
Public Class cDominio
    Public Property NameDominio As String
    Public Property FClass As String
    Public Property FieldName As String
    Public Property CodeValues As New Dictionary(Of String, String)
End Class
