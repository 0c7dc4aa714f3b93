''' <summary>
''' Holds one record as plain auto-implemented properties with no methods or validation, so reading
''' and writing the values is left to the code that uses it. A few key fields come first, then
''' groups of equipment values in which a text property is usually followed by related _fab, _tipus,
''' _dn and _pn properties.
''' </summary>
Public Class cSdo_SeccionaEquips

    Property sguidestacio As String
    Property clave_obra As String
    Property ramal As String
    ''' <summary>
    ''' IDEstacion is the only Long; the other key fields are strings.
    ''' </summary>
    Property IDEstacion As Long

    ''' <summary>
    ''' vc_tipus is the only property with an initial value, so on a new instance it reads as an
    ''' empty string while every other String property reads as Nothing until assigned.
    ''' </summary>
    Property vc_tipus As String = ""
    Property vc_fab As String
    ''' <summary>
    ''' Integer properties start at 0, so an unset value looks the same as an explicit zero.
    ''' </summary>
    Property vc_dn As Integer
    Property vc_pn As Integer
    Property vc_indica As String
    Property vc_actua As String
    Property act_nserie As String
    Property carr As String
    Property carr_fab As String
    Property carr_dn As Integer
    Property carr_pn As Integer
    Property vv1 As String
    Property vv1_fab As String
    Property vv1_dn As Integer
    Property vv1_pn As Integer
    Property vv2 As String
    Property vv2_fab As String
    Property vv2_dn As Integer
    Property vv2_pn As Integer
    Property pic1 As String
    Property pic1_vtall_tipus As String
    Property pic1_vtall_dn As Integer
    Property pic1_vtall_pn As Integer
    Property pic2 As String
    Property pic2_vtall_tipus As String
    Property pic2_vtall_dn As Integer
    Property pic2_vtall_pn As Integer
    Property bh1 As String
    Property bh2 As String
    Property bp As String
    Property bp_fab As String
    Property bp_dn As Integer
    Property bp_pn As Integer
    Property bp_carr As String
    Property bp_carr_fab As String
    Property bp_carr_dn As Integer
    Property bp_carr_pn As Integer
    Property des As String
    Property des_vc_fab As String
    Property des_vc_dn As Integer
    Property des_vc_pn As Integer
    Property des_rac As String
    Property des_rac_dn As Integer
    Property des_rac_pn As Integer
    Property vrp As String
    Property vrp_fab As String
    Property vrp_dn As Integer
    Property vrp_pn As Integer
    Property vrp_fcp As String
    Property vrp_fcp_fab As String
    Property vrp_fcp_tipus As String
    Property vrp_fcp_dn As Integer
    Property vrp_fcp_pn As Integer
    Property vrp_fcp_vb As String
    Property vrp_fcp_vb_dn As Integer
    Property vrp_fcp_vb_pn As Integer
    Property vrp_vall As String
    Property vrp_vall_fab As String
    Property vrp_vall_dn As Integer
    Property vrp_vall_pn As Integer
    Property fil As String
    Property fil_tipus As String
    Property fil_fab As String
    Property fil_dn As Integer
    Property fil_pn As Integer
    Property red As String

End Class
