''' <summary>
''' Carries one equipment entry of a station, numbered by OrdenEquip: a single vv_, vtall_ and vc_
''' group, plus bh and free-text observations.
''' </summary>
Public Class cSdo_EquipsVentosas
    Inherits cSdo_Estaciones

    Public Property OrdenEquip As Integer
    Public Property idEstacion As Integer
    Public Property vv_fab As String
    Public Property vv_sp As String
    Public Property vv_dn As Integer
    Public Property vv_pn As Integer
    Public Property vtall_tipo As String
    Public Property vtall_fab As String
    Public Property vtall_dn As Integer
    Public Property vtall_pn As Integer
    Public Property vc_indica As String
    ''' <summary>
    ''' There is no default here, so bh stays Nothing until set, unlike in cSdo_Ventosas.
    ''' </summary>
    Public Property bh As String
    Public Property obs_equip As String


End Class
