Option Compare Text

Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Information of a reservoir node (RES) clicked with the node/arc information tool: frmEB's grid of its fields.
''' </summary>
Public Class frmBalsas
    Inherits frmEB

    Public Sub New()
        Me.Name = "frmBalsas"
        Me.Text = "Información Balsa"
    End Sub

    Public Sub FillBalsaForm(ByVal pFeat As IFeature)
        FillForm(pFeat)
    End Sub

    Protected Overrides Sub ClearInstance()
        theBalsasForm = Nothing
    End Sub

End Class
