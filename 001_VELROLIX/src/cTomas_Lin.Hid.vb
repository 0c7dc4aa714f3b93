Option Compare Text

Partial Public Class cTomas_Lin

    ''' <summary>
    ''' The hydrant node the outlet hangs on: the column ID_HID (codiHidrantFK), which holds the same
    ''' node id as Parcelas.ID_HID.
    ''' </summary>
    Public ReadOnly Property IDNODO_HID As String
        Get
            Return codiHidrantFK
        End Get
    End Property

End Class
