Option Compare Text

Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Information of a pressure-reducing valve node (VRP) clicked with the node/arc information tool: frmEB's grid of its fields.
''' </summary>
Public Class frmVRP
    Inherits frmEB

    Public Sub New()
        Me.Name = "frmVRP"
        Me.Text = "Información Válvula Reductora de Presión"
    End Sub

    Public Sub FillVRPForm(ByVal pFeat As IFeature)
        FillForm(pFeat)
    End Sub

    Protected Overrides Sub ClearInstance()
        theVRPForm = Nothing
    End Sub

End Class
