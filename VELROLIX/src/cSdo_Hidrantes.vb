''' <summary>
''' Holds a flat set of auto-implemented properties on top of cSdo_Estaciones: a cHidrantes
''' reference, two text tags, two counts, and groups of fields that share a prefix (vc, fcp, vv,
''' vrp, tp, vall), mostly String and Integer with one Double. It has no logic beyond the
''' constructor, so the reading, checking and saving of these values happen elsewhere.
''' </summary>
Public Class cSdo_Hidrantes
    Inherits cSdo_Estaciones
    ''' <summary>
    ''' Sets seven String properties to "NO" so they start as text rather than Nothing; every other
    ''' property keeps its type default (Nothing, 0 or 0.0) until assigned.
    ''' </summary>
    Public Sub New()
        vc_indica = "NO"
        fcp_vb = "NO"
        vv = "NO"
        vrp = "NO"
        tp = "NO"
        tp_vb = "NO"
        vall = "NO"
    End Sub
    Property oHidrante As cHidrantes
    Property tag_obra As String
    Property tag_explotacio As String
    Property num_salidas As Integer
    Property num_tomas_col As Integer
    Property vc_fab As String
    Property vc_dn As Integer
    Property vc_pn As Integer
    Property vc_indica As String
    Property fcp_fab As String
    Property fcp_tipus As String
    Property fcp_dn As Integer
    Property fcp_pn As Integer
    Property fcp_vb As String
    Property fcp_vb_dn As Integer
    Property fcp_vb_pn As Integer
    Property vv As String
    Property vv_fab As String
    Property vv_dn As Integer
    Property vv_pn As Integer
    Property vv_vb_dn As Integer
    Property vv_vb_pn As Integer
    Property vrp As String
    Property vrp_fab As String
    Property vrp_dn As Integer
    Property vrp_pn As Integer
    Property tp As String
    Property tp_fab As String
    Property tp_model As String
    Property tp_rang As Double
    Property tp_vb As String
    Property tp_vb_dn As Integer
    Property tp_vb_pn As Integer
    Property vall As String
    Property vall_fab As String
    Property vall_dn As Integer
    Property vall_pn As Integer
    Property vall_vt_tipus As String
    Property vall_vt_fab As String
    Property vall_vt_dn As Integer
    Property vall_vt_pn As Integer
    Property tipo2 As Object
    Property Executat As Object

    Property sguidhidrante As String
End Class
