Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

' Loading of the hydrants from the Hidrantes feature class.
Partial Public Class cHidrantes
    ''' <summary>
    ''' Geodatabase path set only by the path constructor. The instances that GetHidrantes builds
    ''' with New() leave it Nothing.
    ''' </summary>
    Private m_sGeoPath As String

    ''' <summary>
    ''' The feature's geometry as read. X and Y are taken from it only when it is a point.
    ''' </summary>
    Public Property Shape As IGeometry

    Public Sub New(ByVal sGeoPath As String)
        m_sGeoPath = sGeoPath
    End Sub

    ''' <summary>The hydrants of network sRed (all when sRed is empty).</summary>
    Public Function GetHidrantes(ByVal sRed As String) As List(Of cHidrantes)
        Dim lRet As New List(Of cHidrantes)
        Dim oFC As IFeatureClass = OpenRedFClass(m_sGeoPath, "Hidrantes")
        ' A feature class that cannot be opened gives an empty list, not an error.
        If oFC Is Nothing Then Return lRet
        ' The search has no filter, so every feature is read. With a non-recycling cursor each
        ' NextFeature is its own feature object, so each hydrant keeps its own Shape.
        Dim oCur As IFeatureCursor = oFC.Search(Nothing, False)
        Dim oFeat As IFeature = oCur.NextFeature
        While oFeat IsNot Nothing
            Dim o As New cHidrantes
            With o
                .OBJECTID = FVal(oFeat, "OBJECTID", 0)
                .TAG = CStr(FVal(oFeat, "TAG", ""))
                .Agrupacio = CStr(FVal(oFeat, "AGRUPACIO", ""))
                .ID_ARQUETA = CStr(FVal(oFeat, "ID_ARQUETA", ""))
                .Red = FVal(oFeat, "RED", "")
                .Ramal = CStr(FVal(oFeat, "Ramal", ""))
                ' -1 marks no branch when IDRamal is missing or null, the same as the property's
                ' initial value.
                .idRamal = FVal(oFeat, "IDRamal", -1)
                .pK = FVal(oFeat, "pk", 0)
                .NTomas = FVal(oFeat, "NTomas", 0)
                .NTomas_Col = FVal(oFeat, "NTomas_Col", 0)
                .Obra = FVal(oFeat, "obra", "")
                .Projecte = FVal(oFeat, "projecte", "")
                .Executat = FVal(oFeat, "executat", "")
                .contratista = FVal(oFeat, "contratista", "")
                .obs = FVal(oFeat, "obs", "")
                .sguid = FVal(oFeat, "sguid", "")
                .DNCuello = CStr(FVal(oFeat, "DNCuello", ""))
                ' DNForzado falls back to "NO", not "", when the field is missing or null.
                .DNForzado = FVal(oFeat, "DNForzado", "NO")
                .Qls = FVal(oFeat, "Qls", 0)
                .Tipo = FVal(oFeat, "Tipo", "")
                .Tipo2 = FVal(oFeat, "Tipo2", "")
                .Tipo3 = FVal(oFeat, "Tipo3", "")
                .reduct_P = FVal(oFeat, "reduct_P", 0)
                .Precio = FVal(oFeat, "Precio", 0)
                .PDinamica = FVal(oFeat, "PDinamica", 0)
                .PEstatica = FVal(oFeat, "PEstatica", 0)
                .Transd_P = FVal(oFeat, "Transd_P", "")
                .Alivio_P = FVal(oFeat, "Alivio_P", "")
                .Alivio_P_DN = FVal(oFeat, "Alivio_P_DN", "")
                .Shape = oFeat.Shape
                ' A null or non-point shape leaves X and Y at 0.
                If TypeOf .Shape Is IPoint Then
                    .X = CType(.Shape, IPoint).X
                    .Y = CType(.Shape, IPoint).Y
                End If
            End With
            ' The network filter runs after each feature is fully read, so every feature is read
            ' even for one network. Option Compare Text makes the match case-insensitive, so sRed
            ' "r1" keeps Red "R1".
            If sRed = "" OrElse o.Red = sRed Then lRet.Add(o)
            oFeat = oCur.NextFeature
        End While
        Return lRet
    End Function

End Class
