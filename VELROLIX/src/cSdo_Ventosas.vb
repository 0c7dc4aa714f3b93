''' <summary>
''' Describes a station record on top of cSdo_Estaciones: up to three vv groups, each with its vtall
''' and vc data, plus bh, a des part with vc, car and rac data, and pcat and rconf. The text flags
''' vv2, vv3, bh, des, pcat and rconf start as "NO", while the other fields start empty or zero.
''' igualADesague lets callers pick the matching cSdo_Desagues out of a list.
''' </summary>
Public Class cSdo_Ventosas
    Inherits cSdo_Estaciones

    Public Property idEstacion As Integer
    Public Property vv1_fab As String
    Public Property vv1_sp As String
    Public Property vv1_dn As Integer
    Public Property vv1_pn As Integer
    Public Property vtall_tipo As String
    Public Property vtall_fab As String
    Public Property vtall_dn As Integer
    Public Property vtall_pn As Integer
    Public Property vc_indica As String
    ''' <summary>
    ''' This flag defaults to "NO" when it is not set, while the vv2_, vtall2_ and vc2_ fields below
    ''' it have no default.
    ''' </summary>
    Public Property vv2 As String = "NO"
    Public Property vv2_fab As String
    Public Property vv2_sp As String
    Public Property vv2_dn As Integer
    Public Property vv2_pn As Integer
    Public Property vtall2_tipo As String
    Public Property vtall2_fab As String
    Public Property vtall2_dn As Integer
    Public Property vtall2_pn As Integer
    Public Property vc2_indica As String
    Public Property vv3 As String = "NO"
    Public Property vv3_fab As String
    Public Property vv3_sp As String
    Public Property vv3_dn As Integer
    Public Property vv3_pn As Integer
    Public Property vtall3_tipo As String
    Public Property vtall3_fab As String
    Public Property vtall3_dn As Integer
    Public Property vtall3_pn As Integer
    Public Property vc3_indica As String
    Public Property bh As String = "NO"
    ''' <summary>
    ''' This flag heads the des_vc_, des_car_ and des_rac_ fields; des_rac has no pn field, unlike
    ''' the other two.
    ''' </summary>
    Public Property des As String = "NO"
    Public Property des_vc_fab As String
    Public Property des_vc_dn As Integer
    Public Property des_vc_pn As Integer
    Public Property des_vc_indica As String
    Public Property des_car As String
    Public Property des_car_fab As String
    Public Property des_car_dn As Integer
    Public Property des_car_pn As Integer
    Public Property des_rac As String
    Public Property des_rac_fab As String
    Public Property des_rac_dn As Integer
    Public Property pcat As String = "NO"
    Public Property rconf As String = "NO"

    ''' <summary>
    ''' Find predicate over the drains: the drain of the same station and network as this air valve.
    ''' </summary>
    Public Function igualADesague(ByVal oDesague As cSdo_Desagues) As Boolean
        ' Both keys must match, and AndAlso skips the red test when the ids differ. For example,
        ' station 5 compared with a drain of station 5 on another red gives False.
        Return oDesague.idEstacion = idEstacion AndAlso oDesague.red = red
    End Function
End Class
