Option Compare Text

''' <summary>Form-instance globals: one shown instance of each form, reused by the commands.</summary>
Partial Module ModVar

    ' ---- Formularios (una sola instancia de cada uno) ----
    Public theAjustaTrazadoForm As frmAjustaTrazado
    Public theHidrantesForm As frmHidrantes
    Public theRICombinaTurnosForm As frmRI_CombinaTurnos
    Public theSDOPublicarForm As frmSDOPublicar
    Public theSeccionesTipoForm As frm_SeccionesTipo
    Public theTab_DesaguesForm As FrmTab_Desagues
    Public theTab_GoterosForm As frmTab_Goteros
    Public theTab_VentosasForm As frmTab_Ventosas
    Public theTuberiasForm As frmTuberias
    Public theVentosasDesaguesForm As frmVentosasDesagues

End Module

