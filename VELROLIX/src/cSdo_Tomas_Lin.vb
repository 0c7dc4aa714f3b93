''' <summary>
''' Holds one record: an ArcGIS geometry, a choice among three shape kinds and many attribute
''' values. It has no methods and every member is a public read-write property, so callers may fill
''' or read them in any order. Flag-like strings start as "NO". Sizes that may be absent are
''' Nullable, so an unset value stays separate from a real zero.
''' </summary>
Public Class cSdo_Tomas_Lin
    ''' <summary>
    ''' shape_option has no initializer, so a new instance reports Tomas_Lin_Shape, the member with
    ''' value 0, until a caller sets it.
    ''' </summary>
    Public Enum optShape
        Tomas_Lin_Shape
        Tomas_lin_Centroid_Shape
        ArcoT_Shape
    End Enum

    ''' <summary>
    ''' Stays Nothing until assigned, and nothing in the class checks that it matches shape_option.
    ''' </summary>
    Public Property shape As ESRI.ArcGIS.Geometry.IGeometry
    Public Property shape_option As optShape


    Public Property sor_num As Integer
    Public Property explotacio As String


    Public Property sor_tag As String
    Public Property sor_instalada As String
    Public Property sor_dn As Integer
    ''' <summary>
    ''' Typed as Object rather than String, so any value can be stored here; it starts as the string
    ''' "R".
    ''' </summary>
    Public Property sor_tipus As Object = "R"
    Public Property vc1 As String = "NO"
    Public Property vc1_tipus As String
    Public Property vc1_fab As String
    Public Property vc1_dn As Nullable(Of Integer)  'point
    Public Property vc1_pn As Nullable(Of Integer)  'point
    Public Property vc1_indica As String = "NO"
    Public Property vrp_fab As String
    Public Property vrp_dn As Nullable(Of Integer)  'point
    Public Property vrp_pn As Nullable(Of Integer)  'point
    Public Property vhv_fab As String
    Public Property vhv_dn As Nullable(Of Integer)  'point
    Public Property vhv_pn As Nullable(Of Integer)  'point
    Public Property vhv_nserie As String
    Public Property vhv_vagulla As String = "NO"   'point
    Public Property vhv_vport As String = "NO"  'point
    Public Property vl_fab As String
    Public Property vl_dn As Nullable(Of Integer)    'point
    Public Property vl_pn As Nullable(Of Integer)    'point
    Public Property vc2 As String = "NO"
    Public Property vc2_tipus As String
    Public Property vc2_fab As String
    Public Property vc2_dn As Nullable(Of Integer)  'point
    Public Property vc2_pn As Nullable(Of Integer)  'point
    Public Property vc2_indica As String = "NO"
    Public Property car As String = "NO"
    Public Property car_fab As String
    Public Property car_dn As Nullable(Of Integer)
    Public Property per As String = "NO"
    Public Property per_vtall_tipus As String
    Public Property per_vtall_dn As Nullable(Of Integer)  'point
    Public Property per_vtall_pn As Nullable(Of Integer)  'point
    Public Property per_vtall_fab As String
    Public Property per_vv As String = "NO"
    Public Property per_vv_dn As Nullable(Of Integer)  'point
    Public Property per_vv_pn As Nullable(Of Integer)  'point
    Public Property per_vv_fab As String
    Public Property per_vv_vb_dn As Nullable(Of Integer)  'point
    Public Property per_vv_vb_pn As Nullable(Of Integer)  'point
    Public Property per_vv_vtall_tipus As String
    ''' <summary>
    ''' A plain Integer defaults to 0, so an unassigned IDRamal cannot be told apart from a real 0,
    ''' unlike the Nullable sizes above.
    ''' </summary>
    Public Property IDRamal As Integer
    Public Property Ramal As String
    Public Property Ramal_explotacio As String

    Public Property clave_obra As String    'prvisional-> modelo linvent
    Public Property red As String 'prvisional-> modelo linvent

    ''' <summary>
    ''' A Double that starts at 0.0 when never assigned.
    ''' </summary>
    Public Property pk As Double
    Public Property publicar As String
    Public Property Rega As String
    Public Property contratista As String
    Public Property Projecte As String
    Public Property Obra As String
    Public Property sguidhidrante As String
    ''' <summary>
    ''' Starts as "NO" like the other flag strings, so a new record reads as not set.
    ''' </summary>
    Public Property terciaria As String = "NO"
End Class
