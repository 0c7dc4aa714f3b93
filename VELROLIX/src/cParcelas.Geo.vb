Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

' Loading of the plots from the Parcelas feature class.
Partial Public Class cParcelas
    Private m_sGeoPath As String

    Public Property Shape As IGeometry

    Public Sub New(ByVal sGeoPath As String)
        m_sGeoPath = sGeoPath
    End Sub

    ''' <summary>
    ''' The plots of network sRed (every plot when sRed is empty), indexed by ID_PAR in dic (a
    ''' new dictionary; the first plot of an id wins). The outlet is ID_ARQUETA (IDNode when
    ''' the layer has no such field) and the net area AREA_NETA (else Shape_Area).
    ''' </summary>
    Public Function GetListOfParcelas(ByVal sRed As String, ByVal bOnlySelectedRed As Boolean, ByRef dic As Dictionary(Of String, cParcelas)) As List(Of cParcelas)
        Dim lRet As New List(Of cParcelas)
        dic = New Dictionary(Of String, cParcelas)
        Dim oFC As IFeatureClass = OpenRedFClass(m_sGeoPath, "Parcelas")
        If oFC Is Nothing Then Return lRet
        Dim oCur As IFeatureCursor = oFC.Search(Nothing, False)
        Dim oFeat As IFeature = oCur.NextFeature
        While oFeat IsNot Nothing
            Dim o As New cParcelas
            With o
                .OBJECTID = FVal(oFeat, "OBJECTID", 0)
                .ID_PAR = CStr(FVal(oFeat, "ID_PAR", ""))
                .AGRUPACIO = CStr(FVal(oFeat, "AGRUPACIO", ""))
                .ID_ARQUETA = CStr(FVal(oFeat, "ID_ARQUETA", FVal(oFeat, "IDNode", "")))
                .ID_HID = FVal(oFeat, "ID_HID", -1)
                .RED = FVal(oFeat, "RED", "")
                .EXPLOTACIO = CStr(FVal(oFeat, "EXPLOTACIO", ""))
                .ExplotacioColgant = CStr(FVal(oFeat, "ExplotacioColgant", ""))
                .NPARCELA = CStr(FVal(oFeat, "NPARCELA", ""))
                .AREA_NETA = FVal(oFeat, "AREA_NETA", FVal(oFeat, "Shape_Area", 0))
                .IDParcel = FVal(oFeat, "IDParcel", .OBJECTID)
                .projecte = FVal(oFeat, "projecte", "")
                .obra = FVal(oFeat, "obra", "")
                .SDO_Contratistas = FVal(oFeat, "SDO_Contratistas", "")
                .SIT_ID = FVal(oFeat, "SIT_ID", 0)
                .SIT_Link = FVal(oFeat, "SIT_Link", "")
                .SIT_Nom = FVal(oFeat, "SIT_Nom", "")
                .SIT_rega = FVal(oFeat, "SIT_rega", "")
                .SIT_Tel = FVal(oFeat, "SIT_Tel", "")
                .Shape = oFeat.Shape
            End With
            If sRed = "" OrElse o.RED = sRed Then
                lRet.Add(o)
                If Not dic.ContainsKey(o.ID_PAR) Then dic.Add(o.ID_PAR, o)
            End If
            oFeat = oCur.NextFeature
        End While
        Return lRet
    End Function

End Class
