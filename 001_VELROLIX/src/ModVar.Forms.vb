Option Compare Text

''' <summary>Form-instance globals: one shown instance of each form, reused by the commands.</summary>
Partial Module ModVar

    ' ---- Formularios (una sola instancia de cada uno) ----
    Public theAjustaPminForm As frmAjustaPMin
    Public theAjustaTrazadoForm As frmAjustaTrazado
    Public theBuscarPKForm As frmBuscarPK
    Public theChartCalibracionForm As frmChartCalibracion
    Public theHidrantesForm As frmHidrantes
    Public theParqueSolarForm As frmParqueSolar
    Public thePerfilesTransForm As frmPerfilesTrans
    Public theRICombinaTurnosForm As frmRI_CombinaTurnos
    Public theSDOPublicarForm As frmSDOPublicar
    Public theSeccionesTipoForm As frm_SeccionesTipo
    Public theSetPMinForm As frmSetPmin
    Public theSetRadioCurvaturaForm As frmSetRadioCurvatura
    Public theTab_DesaguesForm As FrmTab_Desagues
    Public theTab_GoterosForm As frmTab_Goteros
    Public theTab_RamalsForm As frmTab_Ramals
    Public theTab_VentosasForm As frmTab_Ventosas
    Public theTuberiasForm As frmTuberias
    Public theTuberiasInfoForm As frmTuberiasInfo
    Public theVentosasDesaguesForm As frmVentosasDesagues

End Module
