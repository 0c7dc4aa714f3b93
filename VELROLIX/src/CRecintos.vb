' Two record classes load geodatabase rows into lists of plain objects. cRecintos.GetListaRecintos
' reads the enclosure features of one network and fills each one with branch, chainage, grouping
' and contractor data. It takes that data from hydrant, tap and station lists the caller has
' already loaded, choosing the list by the shape of the feature's Tag.
' cTab_AvanceObra.GetTab_AvanceObra copies the rows of the Tab_AvanceObra table into objects. Both
' methods read through the shared g_oGlobalsArcGis objects and release their cursor after the
' loop. On an exception inside the Try, each shows a message box and returns Nothing instead of a
' list. Option Compare Text makes the "=" string tests below case-insensitive.
Option Compare Text

Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Location

Imports System.Web
Imports System.Web.Services
Imports RestSharp
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class cRecintos
    Property shape As IGeometry
    Property OBJECTID As Long

    Property IDRamal As Short
    Property Ramal As String
    Property pk As Double
    Property tipo As String
    Property Red As String
    Property Tag As String
    Property Agrupacio As String
    Property Explotacio As String
    Property Contratista As String
    Property clave_obra As String

    ''' <summary>
    ''' Get the list of Recintos of one selected Red
    ''' </summary>
    Function GetListaRecintos(aRed As String, lHid As List(Of cHidrantes), lTomas As List(Of cTomas_Lin), lEst As List(Of cEstaciones)) As List(Of cRecintos)
        Dim oRecinto As cRecintos
        Dim Recintos As List(Of cRecintos) = New List(Of cRecintos)
        Dim oQueryFilter As IQueryFilter
        Dim pRequiredCursor As IFeatureCursor
        Dim rowp As IFeature
        Try
            oQueryFilter = New QueryFilter
            ' Doubling apostrophes keeps a network name that contains a quote inside one SQL
            ' literal, so O'X becomes 'O''X'.
            oQueryFilter.WhereClause = " RED = '" & Replace(aRed, "'", "''") & "'"
            ' The second argument False asks for a non-recycling cursor, so each feature is a
            ' separate object. This matters because its Shape is kept in the list after the cursor
            ' moves on.
            pRequiredCursor = g_oGlobalsArcGis.oRecintosFClass.Search(oQueryFilter, False)
            rowp = pRequiredCursor.NextFeature
            Recintos.Clear()

            Do While Not rowp Is Nothing

                oRecinto = New cRecintos()
                oRecinto.shape = rowp.Shape
                ' Fields that hold DBNull are skipped, so those properties keep their defaults: 0
                ' for numbers and Nothing for strings.
                If (rowp.Value(rowp.Fields.FindField("OBJECTID")).GetType.ToString) <> "System.DBNull" Then
                    oRecinto.OBJECTID = rowp.Value(rowp.Fields.FindField("OBJECTID"))
                End If
                If (rowp.Value(rowp.Fields.FindField("Tag")).GetType.ToString) <> "System.DBNull" Then
                    oRecinto.Tag = rowp.Value(rowp.Fields.FindField("Tag"))
                End If

                ' A "H" in the fourth character of the Tag sends the enclosure down the hydrant
                ' path. Any other Tag is matched against the station list.
                If Mid(oRecinto.Tag, 4, 1) = "H" Then
                    Dim oTOM As cHidrantes
                    ' Tag length decides the kind. Exactly 7 characters gives "HID", more than 7
                    ' gives "TOM", and fewer leaves tipo unset. For example, "ABCH001" is HID and
                    ' "ABCH001VH3" is TOM.
                    If Len(oRecinto.Tag) = 7 Then
                        oRecinto.tipo = "HID"
                    Else
                        If Len(oRecinto.Tag) > 7 Then
                            oRecinto.tipo = "TOM"
                        End If
                    End If
                    ' The hydrant is matched on the first seven characters of the Tag. A TOM
                    ' enclosure therefore finds the same hydrant as the HID enclosure it hangs
                    ' from.
                    oTOM = lHid.Find(Function(h) h.TAG = Left(oRecinto.Tag, 7))


                    If oTOM IsNot Nothing Then
                        oRecinto.IDRamal = oTOM.idRamal
                        oRecinto.Ramal = oTOM.Ramal
                        oRecinto.pk = oTOM.pK
                        oRecinto.Red = aRed
                        oRecinto.Agrupacio = oTOM.Agrupacio

                        oRecinto.Contratista = oTOM.contratista

                        If oRecinto.tipo = "TOM" Then

                            Dim lENumb As Integer
                            ' Removing the hydrant tag plus "VH" leaves the tap number, which is
                            ' converted implicitly to Integer. For example, "ABCH001VH3" minus
                            ' "ABCH001VH" gives "3", then 3. If the remainder is not numeric, the
                            ' conversion throws, and the catch makes the whole result Nothing.
                            lENumb = Replace(oRecinto.Tag, oTOM.TAG & "VH", "")

                            ' The tap is matched by the hydrant's grouping together with the tap
                            ' number. Its EXPLOTACIO is the only value taken from this match.
                            Dim oEst As cTomas_Lin = lTomas.Find(Function(h) h.AGRUPACIO = oTOM.Agrupacio And h.TAG_NExplot = lENumb)

                            If oEst Is Nothing Then
                                ' A missing match only raises a warning. The enclosure is still
                                ' added below, with Explotacio left unset.
                                MsgBox("Estación del recinto con TAG='" & oRecinto.Tag & "' no encontrada!", MsgBoxStyle.Exclamation, "SIGOPRAM")
                            Else
                                oRecinto.Explotacio = oEst.EXPLOTACIO
                            End If
                        End If

                    Else
                        MsgBox("Estación del recinto con TAG='" & oRecinto.Tag & "' no encontrada!", MsgBoxStyle.Exclamation, "SIGOPRAM")
                    End If
                Else
                    ' For tags without the "H", the station must match the whole Tag. The
                    ' station's IDFuncion becomes tipo, and grouping and operation are set to
                    ' empty strings.
                    Dim oEstacion As cEstaciones = lEst.Find(Function(h) h.tag = oRecinto.Tag)
                    If oEstacion Is Nothing Then
                        MsgBox("Estación del recinto con TAG='" & oRecinto.Tag & "' no encontrada!", MsgBoxStyle.Exclamation, "SIGOPRAM")
                    Else
                        oRecinto.IDRamal = oEstacion.IDRamal
                        oRecinto.Ramal = oEstacion.Ramal
                        oRecinto.pk = oEstacion.pK
                        oRecinto.Red = aRed
                        oRecinto.tipo = oEstacion.IDFuncion
                        oRecinto.Agrupacio = ""
                        oRecinto.Explotacio = ""
                        oRecinto.Contratista = oEstacion.contratista
                    End If
                End If

                ' Each feature the cursor returns is added, even when a lookup failed, so the list
                ' has one entry per matched feature.
                Recintos.Add(oRecinto)

                rowp = pRequiredCursor.NextFeature
            Loop


            ' Releasing the COM cursor straight away frees it now instead of leaving it until
            ' garbage collection.
            If System.Runtime.InteropServices.Marshal.IsComObject(pRequiredCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pRequiredCursor)

        Catch ex As Exception
            If pRequiredCursor IsNot Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(pRequiredCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pRequiredCursor)
            End If
            oRecinto = Nothing
            ' On failure the method returns Nothing rather than a partial list, so callers must
            ' test for Nothing before using the result.
            Recintos = Nothing
            MessageBox.Show("Could not recover the Recintos list: " & ex.Message & ex.StackTrace, "SIGOPRAM")
        End Try

        Return Recintos

    End Function

End Class

Public Class cTab_AvanceObra
    Property OBJECTID As Integer
    Property IDRamalGlobal As String
    Property red As String
    Property IDRamal As Integer
    Property pkIni As Double
    Property pKfin As Double
    Property Estat As Integer
    Property clave_obra As String

    ''' <summary>
    ''' Get the list of cTab_AvanceObra
    ''' </summary>
    Function GetTab_AvanceObra() As List(Of cTab_AvanceObra)
        Dim oTab_AvanceObra As cTab_AvanceObra
        Dim lTab_AvanceObra As List(Of cTab_AvanceObra) = New List(Of cTab_AvanceObra)

        Try
            ' The cursor comes from the shared helper, opened on the geodatabase at
            ' g_oGlobals.sGeoPath with two empty arguments.
            Dim pRequiredCursor As ICursor = g_oGlobalsArcGis.getTabCursorFromGeodatabase2(g_oGlobals.sGeoPath, "Tab_AvanceObra", "", "")
            Dim row As IRow = pRequiredCursor.NextRow()
            lTab_AvanceObra.Clear()

            Do While Not row Is Nothing
                oTab_AvanceObra = New cTab_AvanceObra()
                ' The same DBNull guard is used for each column. A null column leaves 0 or Nothing
                ' in the matching property.
                If (row.Value(row.Fields.FindField("OBJECTID")).GetType.ToString) <> "System.DBNull" Then
                    oTab_AvanceObra.OBJECTID = row.Value(row.Fields.FindField("OBJECTID"))
                End If
                If (row.Value(row.Fields.FindField("IDRamalGlobal")).GetType.ToString) <> "System.DBNull" Then
                    oTab_AvanceObra.IDRamalGlobal = row.Value(row.Fields.FindField("IDRamalGlobal"))
                End If
                If (row.Value(row.Fields.FindField("red")).GetType.ToString) <> "System.DBNull" Then
                    oTab_AvanceObra.red = row.Value(row.Fields.FindField("red"))
                End If
                If (row.Value(row.Fields.FindField("IDRamal")).GetType.ToString) <> "System.DBNull" Then
                    oTab_AvanceObra.IDRamal = row.Value(row.Fields.FindField("IDRamal"))
                End If
                If (row.Value(row.Fields.FindField("pkIni")).GetType.ToString) <> "System.DBNull" Then
                    oTab_AvanceObra.pkIni = row.Value(row.Fields.FindField("pkIni"))
                End If
                If (row.Value(row.Fields.FindField("pKfin")).GetType.ToString) <> "System.DBNull" Then
                    oTab_AvanceObra.pKfin = row.Value(row.Fields.FindField("pKfin"))
                End If
                If (row.Value(row.Fields.FindField("Estat")).GetType.ToString) <> "System.DBNull" Then
                    oTab_AvanceObra.Estat = row.Value(row.Fields.FindField("Estat"))
                End If
                If (row.Value(row.Fields.FindField("clave_obra")).GetType.ToString) <> "System.DBNull" Then
                    oTab_AvanceObra.clave_obra = row.Value(row.Fields.FindField("clave_obra"))
                End If

                ' The next row is fetched before Add. This is harmless because oTab_AvanceObra
                ' already holds the current row's values.
                row = pRequiredCursor.NextRow
                lTab_AvanceObra.Add(oTab_AvanceObra)
            Loop

            If System.Runtime.InteropServices.Marshal.IsComObject(pRequiredCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pRequiredCursor)

        Catch ex As Exception
            ' As in GetListaRecintos, an exception makes the method return Nothing, so callers
            ' must check before iterating.
            oTab_AvanceObra = Nothing
            lTab_AvanceObra = Nothing
            MessageBox.Show("Could not recover the Tab_Tab_AvanceObra List: " & ex.Message & ex.StackTrace, "SIGOPRAM")
        End Try

        Return lTab_AvanceObra

    End Function

End Class
