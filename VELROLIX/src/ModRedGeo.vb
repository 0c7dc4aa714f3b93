Option Compare Text

Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase

''' <summary>Reading helpers of the network model's feature classes.</summary>
Module ModRedGeo

    ''' <summary>Feature class sName of the geodatabase sGeoPath (.gdb folder or personal .mdb); Nothing when it cannot be opened.</summary>
    Public Function OpenRedFClass(ByVal sGeoPath As String, ByVal sName As String) As IFeatureClass
        Try
            Dim oWSF As IWorkspaceFactory
            If sGeoPath.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) Then
                oWSF = New FileGDBWorkspaceFactoryClass
            Else
                oWSF = New AccessWorkspaceFactoryClass
            End If
            Return CType(oWSF.OpenFromFile(sGeoPath, 0), IFeatureWorkspace).OpenFeatureClass(sName)
        Catch ex As Exception
            Trace.WriteLine(sName & ": " & ex.Message, "OpenRedFClass")
            Return Nothing
        End Try
    End Function

    ''' <summary>The value of field sField of the feature, or vDefault when it has no such field or it is null.</summary>
    Public Function FVal(ByVal oFeat As IFeature, ByVal sField As String, ByVal vDefault As Object) As Object
        Dim i As Integer = oFeat.Fields.FindField(sField)
        If i < 0 Then Return vDefault
        Dim v As Object = oFeat.Value(i)
        If v Is Nothing OrElse IsDBNull(v) Then Return vDefault
        Return v
    End Function

End Module
