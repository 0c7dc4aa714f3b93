Option Compare Text

''' <summary>
''' Network tracing helpers. frmVentosasDesagues imports this module; its members come with the
''' network model.
''' </summary>
Module ModTrace

End Module
