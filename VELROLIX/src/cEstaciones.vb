' Loads station point features from the "Estaciones" feature class of a geodatabase into
' cEstaciones objects, optionally limited to one value of the RED field. Both loaders follow the
' same path: open a non-recycling search cursor, build one new instance per feature with its
' non-null attributes copied in, append it, and release the cursor on both success and error. On
' error they show a message box and return Nothing instead of a partial list. GetEstaciones reads
' from the path given to the constructor and can attach related items from caller-supplied lists,
' while GetListOfEstaciones reads from the global geodatabase path. Option Compare Text makes
' every string = and <> comparison in the file case-insensitive, including the "System.DBNull"
' checks.
Option Compare Text

Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Public Class cEstaciones
    ''' <summary>
    ''' Only the string constructor sets this path, and only GetEstaciones reads it;
    ''' GetListOfEstaciones ignores it and uses the global path.
    ''' </summary>
    Private Property sGeoPath As String
    Public Property Shape As IPoint
    ''' <summary>
    ''' Holds the raw OBJECTID field value without conversion, so its runtime type is whatever the
    ''' geodatabase returns.
    ''' </summary>
    Public Property OBJECTID As Object
    Public Property x As Double
    Public Property y As Double
    Public Property ID As Integer
    Public Property IDRamal As Integer
    Public Property pk As Double
    Public Property tag As String
    Public Property tag_obra As String
    Public Property Ramal As String
    ''' <summary>
    ''' The three related-item lists stay Nothing unless the matching list was passed to
    ''' GetEstaciones.
    ''' </summary>
    Public Property lSeccionaments As List(Of cSeccionament)
    Public Property lVentosas As List(Of cVentosas)
    Public Property lDesagues As List(Of cDesagues)
    Public Property Red As String
    Public Property NEquips As Integer
    Public Property IDFuncion As String
    ''' <summary>
    ''' Typed as Object, so Orden keeps the field's own value type and stays Nothing when the field
    ''' is null.
    ''' </summary>
    Public Property Orden As Object
    Public Property clave_obra As String
    Public Property contratista As String
    Public Property projecte As String
    Public Property obra As String
    Public Property sguid As String

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Use this constructor before calling GetEstaciones, because that method searches the
    ''' geodatabase at this path.
    ''' </summary>
    Public Sub New(ByVal aGeoPath As String)
        sGeoPath = aGeoPath
    End Sub

    ''' <summary>
    ''' An empty aRed loads every station. The optional lists are shared pools, and each station
    ''' receives the subset belonging to it.
    ''' </summary>
    Friend Function GetEstaciones(ByVal aRed As String, Optional ByVal lVent As List(Of cVentosas) = Nothing, Optional ByVal lDes As List(Of cDesagues) = Nothing, Optional ByVal lSec As List(Of cSeccionament) = Nothing) As List(Of cEstaciones)
        Dim Estacion As cEstaciones
        Dim Estaciones As New List(Of cEstaciones)
        Dim pFeatureCursor As IFeatureCursor = Nothing
        Dim sSQLWhere As String
        If aRed = "" Then
            sSQLWhere = System.String.Empty
        Else
            ' Apostrophes are doubled so the value stays inside the SQL literal, e.g. aRed "O'B"
            ' gives RED='O''B'.
            sSQLWhere = "RED='" & Replace(aRed, "'", "''") & "'"


        End If
        Estaciones.Clear()
        Try
            Dim oEstaciones As IFeatureClass
            Dim pQueryFilter As IQueryFilter
            pQueryFilter = New QueryFilterClass
            pQueryFilter.WhereClause = sSQLWhere
            oEstaciones = g_oGlobalsArcGis.GetFClassFromGeoDataBase(sGeoPath, "Estaciones", True)
            'Execute the query using a search cursor.
            ' Recycling is False, so each NextFeature call returns its own feature object. This
            ' keeps the Shape stored on each station valid after the cursor moves on.
            pFeatureCursor = oEstaciones.Search(pQueryFilter, False)
            Dim pFeature As IFeature
            pFeature = pFeatureCursor.NextFeature
            'Loop through the features.
            While Not pFeature Is Nothing

                Estacion = New cEstaciones
                ' OBJECTID, X and Y are read without a null check, so every feature must have
                ' values there, or the conversion to Double throws and the whole load ends in the
                ' Catch.
                Estacion.OBJECTID = pFeature.Value(pFeature.Fields.FindField("OBJECTID"))
                Estacion.x = pFeature.Value(pFeature.Fields.FindField("X"))
                Estacion.y = pFeature.Value(pFeature.Fields.FindField("Y"))
                Estacion.sGeoPath = sGeoPath
                ' Safe to keep only because the cursor above does not recycle, so each feature's
                ' geometry object outlives the loop step.
                Estacion.Shape = pFeature.Shape

                ' Null fields come back as DBNull, detected here by type name; a skipped field
                ' leaves the property at its default, Nothing for strings and 0 for numbers.
                If pFeature.Value(pFeature.Fields.FindField("TAG")).GetType.ToString <> "System.DBNull" Then
                    Estacion.tag = pFeature.Value(pFeature.Fields.FindField("TAG")) & ""
                End If
                If pFeature.Value(pFeature.Fields.FindField("TAG_OBRA")).GetType.ToString <> "System.DBNull" Then
                    Estacion.tag_obra = pFeature.Value(pFeature.Fields.FindField("TAG_Obra")) & ""
                End If
                If pFeature.Value(pFeature.Fields.FindField("NEquips")).GetType.ToString <> "System.DBNull" Then
                    ' Appending "" turns the value into a string, and assigning it to a numeric
                    ' property converts it back, so NEquips, pk and ID take a round trip through
                    ' text.
                    Estacion.NEquips = pFeature.Value(pFeature.Fields.FindField("NEquips")) & ""
                End If
                If pFeature.Value(pFeature.Fields.FindField("Red")).GetType.ToString <> "System.DBNull" Then
                    Estacion.Red = pFeature.Value(pFeature.Fields.FindField("Red"))
                End If
                If pFeature.Value(pFeature.Fields.FindField("Ramal")).GetType.ToString <> "System.DBNull" Then
                    Estacion.Ramal = pFeature.Value(pFeature.Fields.FindField("Ramal"))
                End If
                If pFeature.Value(pFeature.Fields.FindField("pk")).GetType.ToString <> "System.DBNull" Then
                    Estacion.pk = pFeature.Value(pFeature.Fields.FindField("pk")) & ""
                End If
                If pFeature.Value(pFeature.Fields.FindField("IDRamal")).GetType.ToString <> "System.DBNull" Then
                    Estacion.IDRamal = pFeature.Value(pFeature.Fields.FindField("IDRamal"))
                End If
                If pFeature.Value(pFeature.Fields.FindField("ID")).GetType.ToString <> "System.DBNull" Then
                    Estacion.ID = pFeature.Value(pFeature.Fields.FindField("ID")) & ""
                End If

                If pFeature.Value(pFeature.Fields.FindField("Orden")).GetType.ToString <> "System.DBNull" Then
                    Estacion.Orden = pFeature.Value(pFeature.Fields.FindField("Orden"))
                End If
                If pFeature.Value(pFeature.Fields.FindField("IDFuncion")).GetType.ToString <> "System.DBNull" Then
                    Estacion.IDFuncion = pFeature.Value(pFeature.Fields.FindField("IDFuncion"))
                End If


                'relateix elements
                If Not lVent Is Nothing Then Estacion.lVentosas = lVent.FindAll(Function(w) w.Red = Estacion.Red And w.IdEstacion = Estacion.ID)
                ' Like the lVent line above, these keep only the items whose Red and IdEstacion
                ' equal this station's Red and ID, which is why the relations must stay after both
                ' fields are read. FindAll returns a new list, empty when nothing matches.
                If Not lDes Is Nothing Then Estacion.lDesagues = lDes.FindAll(Function(w) w.Red = Estacion.Red And w.IdEstacion = Estacion.ID)
                If Not lSec Is Nothing Then Estacion.lSeccionaments = lSec.FindAll(Function(w) w.Red = Estacion.Red And w.IdEstacion = Estacion.ID)

                ' The contractor, project, work and guid fields are loaded only by this method,
                ' not by GetListOfEstaciones.
                If pFeature.Value(pFeature.Fields.FindField("contratista")).GetType.ToString <> "System.DBNull" Then
                    Estacion.contratista = pFeature.Value(pFeature.Fields.FindField("contratista"))
                End If
                If pFeature.Value(pFeature.Fields.FindField("projecte")).GetType.ToString <> "System.DBNull" Then
                    Estacion.projecte = pFeature.Value(pFeature.Fields.FindField("projecte"))
                End If
                If pFeature.Value(pFeature.Fields.FindField("obra")).GetType.ToString <> "System.DBNull" Then
                    Estacion.obra = pFeature.Value(pFeature.Fields.FindField("obra"))
                End If
                If pFeature.Value(pFeature.Fields.FindField("sguid")).GetType.ToString <> "System.DBNull" Then
                    Estacion.sguid = pFeature.Value(pFeature.Fields.FindField("sguid"))
                End If
                Estaciones.Add(Estacion)
                ' Advancing before the next loop test ends the loop when NextFeature returns
                ' Nothing after the last feature.
                pFeature = pFeatureCursor.NextFeature
            End While
            'Clean up.
            If System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursor)
        Catch ex As Exception
            ' The cursor may still be Nothing if the failure came before Search, hence the extra
            ' check that the success path does not need.
            If pFeatureCursor IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursor)
            MessageBox.Show("Could not GetEstacioness " & ex.Message & ex.StackTrace, "SIGOPRAM")
            Estacion = Nothing
            ' Callers get Nothing, not the stations read before the error, so they must test the
            ' result before using it.
            Estaciones = Nothing
        End Try

        Return Estaciones

    End Function

    ''' <summary>
    ''' Lighter loader that reads from the global geodatabase path: no shape, no related items, and
    ''' no project fields. X and Y are null-checked here, so features without coordinates keep 0.
    ''' </summary>
    Friend Function GetListOfEstaciones(ByVal sRed As String) As List(Of cEstaciones)
        Dim lEstaciones As New List(Of cEstaciones), Estacion As cEstaciones
        Dim ifc As IFeatureCursor = Nothing
        Try
            Dim qf As IQueryFilter = New QueryFilterClass
            If sRed = "" Then
                ' An empty where clause applies no filter, so every station in the feature class
                ' is returned.
                qf.WhereClause = ""
            Else
                ' Same quoting as GetEstaciones, e.g. "O'B" becomes RED = 'O''B'.
                qf.WhereClause = "RED = '" & Replace(sRed, "'", "''") & "'"
            End If
            Dim fc = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Estaciones", True)
            ifc = fc.Search(qf, False)
            Dim feat = ifc.NextFeature
            While Not IsNothing(feat)
                Estacion = New cEstaciones
                ' OBJECTID is the only field read without a null check in this loop.
                Estacion.OBJECTID = feat.Value(feat.Fields.FindField("OBJECTID"))
                If feat.Value(feat.Fields.FindField("X")).GetType.ToString <> "System.DBNull" Then
                    Estacion.x = feat.Value(feat.Fields.FindField("X"))
                End If
                If feat.Value(feat.Fields.FindField("Y")).GetType.ToString <> "System.DBNull" Then
                    Estacion.y = feat.Value(feat.Fields.FindField("Y"))
                End If
                If feat.Value(feat.Fields.FindField("IDRamal")).GetType.ToString <> "System.DBNull" Then
                    Estacion.IDRamal = feat.Value(feat.Fields.FindField("IDRamal"))
                End If
                If feat.Value(feat.Fields.FindField("Ramal")).GetType.ToString <> "System.DBNull" Then
                    Estacion.Ramal = feat.Value(feat.Fields.FindField("Ramal"))
                End If
                If feat.Value(feat.Fields.FindField("pk")).GetType.ToString <> "System.DBNull" Then
                    ' Assigned directly rather than through a string, unlike pk in GetEstaciones.
                    Estacion.pk = feat.Value(feat.Fields.FindField("pk"))
                End If
                If feat.Value(feat.Fields.FindField("Red")).GetType.ToString <> "System.DBNull" Then
                    Estacion.Red = feat.Value(feat.Fields.FindField("Red"))
                End If
                If feat.Value(feat.Fields.FindField("id")).GetType.ToString <> "System.DBNull" Then
                    Estacion.ID = feat.Value(feat.Fields.FindField("id"))
                End If
                If feat.Value(feat.Fields.FindField("NEquips")).GetType.ToString <> "System.DBNull" Then
                    Estacion.NEquips = feat.Value(feat.Fields.FindField("NEquips"))
                End If
                If feat.Value(feat.Fields.FindField("IDFuncion")).GetType.ToString <> "System.DBNull" Then
                    Estacion.IDFuncion = feat.Value(feat.Fields.FindField("IDFuncion"))
                End If
                If feat.Value(feat.Fields.FindField("orden")).GetType.ToString <> "System.DBNull" Then
                    Estacion.Orden = feat.Value(feat.Fields.FindField("orden"))
                End If
                If feat.Value(feat.Fields.FindField("Tag")).GetType.ToString <> "System.DBNull" Then
                    Estacion.tag = feat.Value(feat.Fields.FindField("Tag"))
                End If
                If feat.Value(feat.Fields.FindField("Tag_obra")).GetType.ToString <> "System.DBNull" Then
                    Estacion.tag_obra = feat.Value(feat.Fields.FindField("Tag_obra"))
                End If

                If feat.Value(feat.Fields.FindField("contratista")).GetType.ToString <> "System.DBNull" Then
                    Estacion.contratista = feat.Value(feat.Fields.FindField("contratista"))
                End If
                ' The order of the list follows the cursor order, as no sort is applied in either
                ' loader.
                lEstaciones.Add(Estacion)
                feat = ifc.NextFeature
            End While
            ' FinalReleaseComObject frees the cursor's COM reference immediately, instead of
            ' waiting for garbage collection to let go of the underlying geodatabase resources.
            If System.Runtime.InteropServices.Marshal.IsComObject(ifc) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(ifc)
        Catch ex As Exception
            If ifc IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(ifc) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(ifc)
            Estacion = Nothing
            ' As in GetEstaciones, an error discards every station already read, and the method
            ' returns Nothing.
            lEstaciones = Nothing
            MessageBox.Show("Could not read get Desagues List: " & ex.Message & ex.StackTrace, "SIGOPRAM")
        End Try

        Return lEstaciones
    End Function

End Class
