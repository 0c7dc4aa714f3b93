' Holds one drain point read from the "Desagues" feature class of a geodatabase. GetListOfDesagues
' opens a cursor on that class, optionally filtered by network name. It copies each non-null
' attribute into a new instance and returns the list, releasing the COM cursor when done.
' DimensionaDesague then sets DN and PN on one instance from its arc's inner diameter and a table
' of diameter ranges. Option Compare Text makes the = and <> string comparisons in this file
' ignore case.
Option Compare Text

Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geodatabase

Public Class cDesagues

    Public Property OBJECTID As Object
    Public Property X As Double
    Public Property Y As Double
    Public Property Z As Double
    Public Property IDRamal As Integer
    Public Property pK As Double
    Public Property oAV As cArcosVertices
    Public Property Ramal As Object
    ''' <summary>
    ''' Stays -1 when the source field is null, since the loader skips DBNull values.
    ''' </summary>
    Public Property ID_PerfilPT As Long = -1
    Public Property Red As String
    Public Property IDArc As String
    Public Property Obs As String
    Public Property DN As String
    Public Property PN As String
    Public Property Tipo As String
    Public Property Tag As String
    Public Property Tag_Obra As String
    Public Property AddToPlanta As Boolean = True
    Public Property IdEstacion As Integer
    ''' <summary>
    ''' Fixed default; GetListOfDesagues never reads it from the table, so every loaded instance
    ''' keeps "DES".
    ''' </summary>
    Public Property IdFuncion As String = "DES"
    Public Property sGeoPath As String

    Public Overrides Function ToString() As String
        ' Example: IDRamal 3, pK 12.5, Z 100 gives "Ramal:3 Pk=12.5Z=100", with no space before Z.
        Return "Ramal:" & IDRamal & " Pk=" & pK & "Z=" & Z
    End Function

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Only stores the path; neither method of this class reads sGeoPath, and the loader uses the
    ''' global geodatabase path instead.
    ''' </summary>
    Public Sub New(aGeoPath As String)
        sGeoPath = aGeoPath
    End Sub

    ''' <summary>
    ''' Uses no state of the calling instance, so any instance, even an empty one, can load the
    ''' list. On an error inside the loop it shows a message and returns Nothing rather than a
    ''' partial list. Errors from opening the class or cursor, before the Try, reach the caller.
    ''' </summary>
    Public Function GetListOfDesagues(Optional sRed As String = "") As List(Of cDesagues)

        Dim oDesague As cDesagues
        Dim lDesagues As New List(Of cDesagues)

        'Creamos opciones del cursor
        Dim oqf As IQueryFilter
        oqf = New QueryFilterClass

        If sRed = "" Then
            oqf.WhereClause = "" 'Búsqueda geodatabase
        Else
            ' Single quotes are doubled so the value stays a literal, e.g. A'B becomes RED =
            ' 'A''B'.
            oqf.WhereClause = "RED = '" & sRed.Replace("'", "''") & "'"
        End If

        'Insertamos cursor
        Dim oFeatureCursor As IFeatureCursor

        Dim oFClass As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Desagues", True)

        oFeatureCursor = oFClass.Search(oqf, False)

        Dim oFeature As IFeature = oFeatureCursor.NextFeature
        Try
            While Not oFeature Is Nothing

                oDesague = New cDesagues

                oDesague.OBJECTID = oFeature.Value(oFeature.Fields.FindField("OBJECTID"))

                ' Each field is copied only when it is not DBNull, so null fields keep the
                ' property defaults: 0, Nothing, or -1 for ID_PerfilPT. Assignment relies on
                ' implicit conversion, so a value that cannot convert throws and lands in the
                ' Catch.
                If oFeature.Value(oFeature.Fields.FindField("X")).GetType().ToString <> "System.DBNull" Then oDesague.X = oFeature.Value(oFeature.Fields.FindField("X"))
                If oFeature.Value(oFeature.Fields.FindField("Y")).GetType().ToString <> "System.DBNull" Then oDesague.Y = oFeature.Value(oFeature.Fields.FindField("Y"))
                If oFeature.Value(oFeature.Fields.FindField("Z")).GetType().ToString <> "System.DBNull" Then oDesague.Z = oFeature.Value(oFeature.Fields.FindField("Z"))
                If oFeature.Value(oFeature.Fields.FindField("IDRamal")).GetType().ToString <> "System.DBNull" Then oDesague.IDRamal = oFeature.Value(oFeature.Fields.FindField("IDRamal"))
                If oFeature.Value(oFeature.Fields.FindField("Ramal")).GetType().ToString <> "System.DBNull" Then oDesague.Ramal = oFeature.Value(oFeature.Fields.FindField("Ramal"))
                If oFeature.Value(oFeature.Fields.FindField("pk")).GetType().ToString <> "System.DBNull" Then oDesague.pK = oFeature.Value(oFeature.Fields.FindField("pk"))
                If oFeature.Value(oFeature.Fields.FindField("ID_PerfilPT")).GetType().ToString <> "System.DBNull" Then oDesague.ID_PerfilPT = oFeature.Value(oFeature.Fields.FindField("ID_PerfilPT"))
                If oFeature.Value(oFeature.Fields.FindField("Red")).GetType().ToString <> "System.DBNull" Then oDesague.Red = oFeature.Value(oFeature.Fields.FindField("Red"))
                If oFeature.Value(oFeature.Fields.FindField("IDArc")).GetType().ToString <> "System.DBNull" Then oDesague.IDArc = oFeature.Value(oFeature.Fields.FindField("IDArc"))
                If oFeature.Value(oFeature.Fields.FindField("DN")).GetType().ToString <> "System.DBNull" Then oDesague.DN = oFeature.Value(oFeature.Fields.FindField("DN"))
                If oFeature.Value(oFeature.Fields.FindField("PN")).GetType().ToString <> "System.DBNull" Then oDesague.PN = oFeature.Value(oFeature.Fields.FindField("PN"))
                If oFeature.Value(oFeature.Fields.FindField("obs")).GetType().ToString <> "System.DBNull" Then oDesague.Obs = oFeature.Value(oFeature.Fields.FindField("obs"))
                If oFeature.Value(oFeature.Fields.FindField("Tipo")).GetType().ToString <> "System.DBNull" Then oDesague.Tipo = oFeature.Value(oFeature.Fields.FindField("Tipo"))
                If oFeature.Value(oFeature.Fields.FindField("Tag")).GetType().ToString <> "System.DBNull" Then oDesague.Tag = oFeature.Value(oFeature.Fields.FindField("Tag"))
                If oFeature.Value(oFeature.Fields.FindField("Tag_Obra")).GetType().ToString <> "System.DBNull" Then oDesague.Tag_Obra = oFeature.Value(oFeature.Fields.FindField("Tag_Obra"))
                If oFeature.Value(oFeature.Fields.FindField("IDEstacion")).GetType().ToString <> "System.DBNull" Then oDesague.IdEstacion = oFeature.Value(oFeature.Fields.FindField("IDEstacion"))

                lDesagues.Add(oDesague)

                oFeature = oFeatureCursor.NextFeature
            End While

            ' Releases the cursor at once instead of waiting for garbage collection to free the
            ' COM object.
            If Marshal.IsComObject(oFeatureCursor) Then Marshal.FinalReleaseComObject(oFeatureCursor)

            Return lDesagues

        Catch ex As Exception
            ' Clearing the list makes the function end with Nothing; callers must check for it.
            oDesague = Nothing
            lDesagues = Nothing

            MessageBox.Show("Could not read get Desagues List: " & ex.Message & ex.StackTrace, "SIGOPRAM")
            If Marshal.IsComObject(oFeatureCursor) Then Marshal.FinalReleaseComObject(oFeatureCursor)
        End Try
    End Function

    ''' <summary>
    ''' Precondition: IDArc must match an arc in lArcos, or oArco is Nothing and the range lookup
    ''' below throws.
    ''' </summary>
    Friend Sub DimensionaDesague(lArcos As List(Of cArcos), lTabDes As List(Of cTab_Desagues))
        'Obtenemos los datos del arco
        Dim oArco As cArcos = lArcos.Find(Function(w) w.IDArc = IDArc)


        ' Each range includes its minimum and excludes its maximum. With rows 50–80 and 80–110, an
        ' inner diameter of 80 picks the second row. Find returns the first match, so with
        ' overlapping rows the earliest one wins.
        Dim oDat As cTab_Desagues = lTabDes.Find(Function(w) w.Tub_DintMin <= oArco.TUB_DInt And w.Tub_DintMax > oArco.TUB_DInt)

        If Not oDat Is Nothing Then
            DN = oDat.DN
            ' PN comes from the arc, not from the table row.
            PN = oArco.TUB_PN
        Else
            ' When no range fits, DN and PN keep their previous values.
            MsgBox("Error dimensionando desagüe OID= " & OBJECTID, MsgBoxStyle.Critical, "SIGOPRAM")
        End If

    End Sub
End Class
