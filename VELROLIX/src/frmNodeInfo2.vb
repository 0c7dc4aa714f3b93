Option Compare Text

Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Information of a plain network node (NOD) clicked with the node/arc information tool: frmEB's grid of its fields.
''' </summary>
Public Class frmNodeInfo2
    Inherits frmEB

    Public Sub New()
        Me.Name = "frmNodeInfo2"
        Me.Text = "Información Nodo"
    End Sub

    Public Sub FillNodeInfoForm(ByVal pFeat As IFeature)
        FillForm(pFeat)
    End Sub

    Protected Overrides Sub ClearInstance()
        theNodeInfoForm2 = Nothing
    End Sub

End Class
