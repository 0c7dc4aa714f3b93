''' <summary>
''' Extends cSdo_Estaciones with an integer idEstacion and grouped attributes prefixed vc_, car and
''' rac, some with _fab, _dn and _pn variants, plus pcat, rconf and obs_equip; it only holds data.
''' </summary>
Public Class cSdo_Desagues
    Inherits cSdo_Estaciones

    Public Property idEstacion As Integer

    Public Property vc_fab As String
    Public Property vc_dn As Integer
    Public Property vc_pn As Integer
    Public Property vc_indica As String

    Public Property car As String
    Public Property car_fab As String
    Public Property car_dn As Integer
    Public Property car_pn As Integer

    Public Property rac As String
    Public Property rac_fab As String
    Public Property rac_dn As Integer

    Public Property pcat As String

    Public Property rconf As String

    Public Property obs_equip As String


End Class
