''' <summary>
''' Holds a set of option groups on top of the members inherited from cSdo_Estaciones, with no logic
''' of its own; callers read and write the properties directly. Most groups start with a String flag
''' preset to "NO", followed by text and Integer detail fields, so a new instance reports those
''' groups as off. Nothing here checks that a group's details are filled when its flag changes.
''' </summary>
Public Class cSdo_Genericas
    Inherits cSdo_Estaciones

    Property vc As String = "NO"
    Property vc_tipus As String
    Property vc_fab As String
    Property vc_dn
    Property vc_pn
    ''' <summary>
    ''' Two more sub-flags preset to "NO", separate from the vc flag.
    ''' </summary>
    Property vc_indica As String = "NO"
    Property vc_actua As String = "NO"
    Property act_nserie As String

    Property carr As String = "NO"
    Property carr_fab As String
    Property carr_dn As Integer
    Property carr_pn As Integer

    Property vv As String = "NO"
    Property vv_fab As String
    Property vv_sp As String
    Property vv_dn As Integer
    Property vv_pn As Integer

    ''' <summary>
    ''' This group has no flag of its own; its strings start as Nothing.
    ''' </summary>
    Property vv_vc_fab As String
    Property vv_vc_dn As Integer
    Property vv_vc_pn As Integer
    Property vv_vc_indica As String

    Property des As String = "NO" ' caixa encastat --> des 220/380
    Property des_vc_fab As String
    Property des_vc_dn As Integer
    Property des_vc_pn As Integer
    Property des_vc_indica As String

    Property des_rac As String
    Property des_rac_dn As Integer
    Property des_rac_pn As Integer
    Property des_carr As String
    Property des_carr_fab As String
    Property des_carr_dn As Integer
    Property des_carr_pn As Integer

    Property vrp As String = "NO"
    Property vrp_fab As String
    Property vrp_dn As Integer
    Property vrp_pn As Integer

    ''' <summary>
    ''' Nested groups under vrp carry their own "NO" flags, independent of vrp.
    ''' </summary>
    Property vrp_fcp As String = "NO"
    Property vrp_fcp_fab As String
    Property vrp_fcp_tipus As String
    Property vrp_fcp_dn As Integer
    Property vrp_fcp_pn As Integer
    Property vrp_fcp_vb As String
    Property vrp_fcp_vb_dn As Integer
    Property vrp_fcp_vb_pn As Integer

    Property vrp_vall As String = "NO"
    Property vrp_vall_fab As String
    Property vrp_vall_dn As Integer
    Property vrp_vall_pn As Integer

    Property fil As String = "NO"
    Property fil_tipus As String
    Property fil_fab As String
    Property fil_dn As Integer
    Property fil_pn As Integer

    ''' <summary>
    ''' Starts at 0 until assigned.
    ''' </summary>
    Property idEstacion As Integer
End Class
