' Loads the records of one network from the feature class held in g_oGlobalsArcGis.oSecFClass and
' turns each feature into a cSeccionament. GetListOfSeccionaments filters on the RED field, walks
' a cursor over the matches, copies each non-null attribute into the matching property, and then
' releases the cursor. The class serves both as the record type and as its loader, so a caller
' creates an instance only to call the method. Under Option Compare Text, string comparisons in
' this file, including the DBNull type-name checks, ignore case.
Option Compare Text

Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI.mxdocument

Public Class cSeccionament

    Public Property X As Double
    Public Property Y As Double
    Public Property Z As Double
    Public Property IDRamal As Integer
    Public Property Ramal As String
    Public Property pk As Double
    Public Property IDNode As String
    Public Property Red As String
    Public Property DN As Integer
    Public Property sLabelPerfil As String
    Public Property oPuntoAplicacion As IPoint
    ''' <summary>
    ''' Tipo and OBJECTID have no declared type, so they are Object and keep the raw field value
    ''' without conversion.
    ''' </summary>
    Public Property Tipo
    Public Property ID_PerfilPT As Long
    Public Property IDArc As String
    Public Property OBJECTID
    ''' <summary>
    ''' The loader never sets AddToPlanta or IdFuncion, so every loaded object keeps True and "SEC".
    ''' </summary>
    Public Property AddToPlanta As Boolean = True
    Public Property Tag As String
    Public Property Tag_Obra As String
    Public Property Obs As String
    Public Property PN As String
    Public Property IdEstacion As Integer
    Public Property IdFuncion As String = "SEC"

    Public Overrides Function ToString() As String
        ' DN is an Integer that is converted implicitly to text, so DN 200 displays as "200".
        Return Me.DN
    End Function
#Region "Seccionament generation"

    ''' <summary>
    ''' Returns one object per feature whose RED equals aRed. The result is empty when nothing
    ''' matches, and Nothing when any error occurs. Each named field must exist in the feature
    ''' class.
    ''' </summary>
    Function GetListOfSeccionaments(aRed As String) As List(Of cSeccionament)
        Dim oSeccionament As cSeccionament
        Dim lSeccionament As List(Of cSeccionament)
        lSeccionament = New List(Of cSeccionament)

        Dim oFeatCursor As IFeatureCursor = Nothing
        Try
            Dim oQF As IQueryFilter = New QueryFilter
            ' Single quotes in the network name are doubled so the SQL literal stays closed, so
            ' O'Brien becomes 'O''Brien'.
            oQF.WhereClause = " RED = " & "'" & Replace(aRed, "'", "''") & "'"

            ' With recycling set to False, each NextFeature call returns a separate feature
            ' object, so values read from it stay valid after the cursor moves on.
            oFeatCursor = g_oGlobalsArcGis.oSecFClass.Search(oQF, False)
            Dim oFeature As IFeature = oFeatCursor.NextFeature
            lSeccionament.Clear()
            Do While Not oFeature Is Nothing
                oSeccionament = New cSeccionament
                ' Each attribute is copied only when it is not DBNull. A null field leaves the
                ' property at its default, which is 0 for numbers and Nothing for strings.
                If oFeature.Value(oFeature.Fields.FindField("OBJECTID")).GetType().ToString <> "System.DBNull" Then oSeccionament.OBJECTID = oFeature.Value(oFeature.Fields.FindField("OBJECTID"))
                If oFeature.Value(oFeature.Fields.FindField("X")).GetType().ToString() <> "System.DBNull" Then oSeccionament.X = CDbl(oFeature.Value(oFeature.Fields.FindField("X")))
                If oFeature.Value(oFeature.Fields.FindField("Y")).GetType().ToString() <> "System.DBNull" Then oSeccionament.Y = CDbl(oFeature.Value(oFeature.Fields.FindField("Y")))
                If oFeature.Value(oFeature.Fields.FindField("Z")).GetType().ToString() <> "System.DBNull" Then oSeccionament.Z = CDbl(oFeature.Value(oFeature.Fields.FindField("Z")))
                If oFeature.Value(oFeature.Fields.FindField("IDNode")).GetType().ToString() <> "System.DBNull" Then oSeccionament.IDNode = CStr(oFeature.Value(oFeature.Fields.FindField("IDNode")))
                If oFeature.Value(oFeature.Fields.FindField("IDRamal")).GetType().ToString() <> "System.DBNull" Then oSeccionament.IDRamal = CInt(oFeature.Value(oFeature.Fields.FindField("IDRamal")))
                If oFeature.Value(oFeature.Fields.FindField("Ramal")).GetType().ToString() <> "System.DBNull" Then oSeccionament.Ramal = CStr(oFeature.Value(oFeature.Fields.FindField("Ramal")))
                If oFeature.Value(oFeature.Fields.FindField("pk")).GetType().ToString() <> "System.DBNull" Then oSeccionament.pk = CDbl(oFeature.Value(oFeature.Fields.FindField("pk")))
                If oFeature.Value(oFeature.Fields.FindField("Red")).GetType().ToString() <> "System.DBNull" Then oSeccionament.Red = CStr(oFeature.Value(oFeature.Fields.FindField("Red")))
                If oFeature.Value(oFeature.Fields.FindField("DN")).GetType().ToString() <> "System.DBNull" Then oSeccionament.DN = CInt(oFeature.Value(oFeature.Fields.FindField("DN")))
                If oFeature.Value(oFeature.Fields.FindField("TIPO")).GetType().ToString() <> "System.DBNull" Then oSeccionament.Tipo = oFeature.Value(oFeature.Fields.FindField("TIPO"))
                If oFeature.Value(oFeature.Fields.FindField("Tag")).GetType().ToString() <> "System.DBNull" Then oSeccionament.Tag = CStr(oFeature.Value(oFeature.Fields.FindField("Tag")))
                If oFeature.Value(oFeature.Fields.FindField("Tag_Obra")).GetType().ToString() <> "System.DBNull" Then oSeccionament.Tag_Obra = CStr(oFeature.Value(oFeature.Fields.FindField("Tag_Obra")))
                If oFeature.Value(oFeature.Fields.FindField("Obs")).GetType().ToString() <> "System.DBNull" Then oSeccionament.Obs = CStr(oFeature.Value(oFeature.Fields.FindField("Obs")))
                If oFeature.Value(oFeature.Fields.FindField("PN")).GetType().ToString() <> "System.DBNull" Then oSeccionament.PN = CStr(oFeature.Value(oFeature.Fields.FindField("PN")))
                If oFeature.Value(oFeature.Fields.FindField("ID_PerfilPT")).GetType().ToString() <> "System.DBNull" Then oSeccionament.ID_PerfilPT = CLng(oFeature.Value(oFeature.Fields.FindField("ID_PerfilPT")))
                If oFeature.Value(oFeature.Fields.FindField("IDEstacion")).GetType().ToString() <> "System.DBNull" Then oSeccionament.IdEstacion = CInt(oFeature.Value(oFeature.Fields.FindField("IDEstacion")))
                ' The next feature is fetched before the current object is added. The loop ends
                ' when NextFeature returns Nothing.
                oFeature = oFeatCursor.NextFeature
                lSeccionament.Add(oSeccionament)
            Loop
            ' The COM cursor is released at once instead of waiting for garbage collection.
            If IsComObject(oFeatCursor) Then FinalReleaseComObject(oFeatCursor)

        Catch ex As Exception
            If oFeatCursor IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oFeatCursor) Then FinalReleaseComObject(oFeatCursor)
            oSeccionament = Nothing
            ' After a failure the caller receives Nothing rather than an empty list, so callers
            ' must test for Nothing.
            lSeccionament = Nothing
            MessageBox.Show("Could not recover the Seccionamientos list: " & ex.Message & ex.StackTrace, "SIGOPRAM")
        End Try

        Return lSeccionament
    End Function

#End Region

End Class
