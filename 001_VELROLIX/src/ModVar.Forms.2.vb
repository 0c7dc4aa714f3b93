Option Compare Text

''' <summary>Form-instance globals of the forms written with issue 10 (one shown instance of each).</summary>
Partial Module ModVar

    Public theFrmCreapKForm As frmCreaPK
    Public thePiezasEspecialesForm As frmPiezasEspeciales
    Public theRI_MallaForm As frmRI_Malla
    Public theProgressForm As SplashProgress
    ' Forms of the node/arc information tool (ToolSetPmin)
    Public theNodeInfoForm As frmNodeInfo
    Public theNodeInfoForm2 As frmNodeInfo2
    Public theEBForm As frmEB
    Public theVRPForm As frmVRP
    Public theInfoHidForm As frmInfoHid
    Public theBalsasForm As frmBalsas
    Public theNodoRedFicticiaForm As frmNodoRedFicticia
    Public theChartPerfilForm As frmChartPerfil
    ' The network meta form (with its password box txtPW) of another version: no such form here, so it
    ' stays Nothing and frmPassword skips it.
    Public theMetaSIGOPRAMform As Object

End Module
