' Two classes load rows from ArcGIS feature classes into plain .NET objects. cElementosGenericos
' reads every feature of the "ElementosGenericos" feature class, located through g_oGlobalsArcGis
' and g_oGlobals.sGeoPath. cPerfilsPT reads the features of g_oGlobalsArcGis.oPerfilPT whose RED
' field matches a given value. Both methods open a cursor, walk it with NextFeature, copy each
' non-null field into a new instance and then release the cursor. On any exception they show a
' message box and return Nothing instead of a partial list, so callers must test for Nothing.
' Option Compare Text makes the "System.DBNull" type-name comparisons below case-insensitive.
Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Xml.Serialization
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data.OleDb
Imports ESRI.ArcGIS.DataSourcesGDB
Imports System.Runtime.InteropServices

#Region "CLASS_ELEMENTOS_GENERICOS"
''' <summary>
''' Holds one generic element: its coordinates, branch and profile references, text tags and up to
''' 100 free-form PROPn values. AddToPlanta defaults to True and IdFuncion to "EST" for every new
''' instance.
''' </summary>
Public Class cElementosGenericos
    Public Property OBJECTID As Object
    Public Property X As Double
    Public Property Y As Double
    Public Property Z As Double
    Public Property IDRamal As Integer
    Public Property pK As Double
    Public Property Ramal As String
    Public Property ID_PerfilPT As Long
    Public Property Red As String
    Public Property IDArc As String
    Public Property Obs As String
    Public Property Tag As String
    Public Property Tag_Obra As String
    ''' <summary>
    ''' Keys are "PROP1" to "PROP100". The constructor fills them all, so code that reads or assigns
    ''' by key never meets a missing key.
    ''' </summary>
    Public Property dicProps As New Dictionary(Of String, String)
    Public Property AddToPlanta As Boolean = True
    Public Property IdEstacion As Integer
    Public Property IdFuncion As String = "EST"

    ''' <summary>
    ''' Builds the 100 empty PROPn entries and replaces the dictionary created by the property
    ''' initializer. Every instance, including each one made inside GetListOfElements, starts with
    ''' all 100 keys set to "".
    ''' </summary>
    Public Sub New()
        Dim oDic As New Dictionary(Of String, String)
        For i As Integer = 1 To 100
            Dim sProp As String = "PROP" & i
            oDic.Add(sProp, "")
        Next
        dicProps = oDic
    End Sub

    ''' <summary>
    ''' Uses no state of the instance it is called on and returns new objects. It yields an empty
    ''' list when the feature class has no rows, and Nothing if any read fails.
    ''' </summary>
    Public Function GetListOfElements() As List(Of cElementosGenericos)

        Dim oElementGen As cElementosGenericos
        Dim oList As New List(Of cElementosGenericos)
        Dim iFeatCur As IFeatureCursor = Nothing

        Try

            Dim oQfilter As IQueryFilter = New QueryFilter
            ' An empty where clause applies no filter, so every feature in the class is returned.
            oQfilter.WhereClause = ""

            Dim ofclass As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "ElementosGenericos", True)
            ' With recycling set to False, each NextFeature call returns its own IFeature object
            ' rather than reusing one buffer.
            iFeatCur = ofclass.Search(oQfilter, False)
            Dim oFeat As IFeature = iFeatCur.NextFeature

            Do While Not oFeat Is Nothing

                oElementGen = New cElementosGenericos

                ' OBJECTID is copied as the raw field value, with no null check and no type
                ' conversion.
                oElementGen.OBJECTID = oFeat.Value(oFeat.Fields.FindField("OBJECTID"))

                ' A null field leaves the property at its default: 0 for numbers and Nothing for
                ' strings. The check compares the runtime type name of the value, not the value
                ' itself.
                If Not oFeat.Value(oFeat.Fields.FindField("X")).GetType().ToString() = "System.DBNull" Then
                    oElementGen.X = CDbl(oFeat.Value(oFeat.Fields.FindField("X")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("Y")).GetType().ToString() = "System.DBNull" Then
                    oElementGen.Y = CDbl(oFeat.Value(oFeat.Fields.FindField("Y")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("Z")).GetType().ToString() = "System.DBNull" Then
                    oElementGen.Z = CDbl(oFeat.Value(oFeat.Fields.FindField("Z")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("IDRamal")).GetType().ToString() = "System.DBNull" Then
                    oElementGen.IDRamal = CInt(oFeat.Value(oFeat.Fields.FindField("IDRamal")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("Ramal")).GetType().ToString() = "System.DBNull" Then
                    oElementGen.Ramal = CStr(oFeat.Value(oFeat.Fields.FindField("Ramal")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("pk")).GetType().ToString() = "System.DBNull" Then
                    oElementGen.pK = CDbl(oFeat.Value(oFeat.Fields.FindField("pk")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("ID_PerfilPT")).GetType().ToString() = "System.DBNull" Then
                    oElementGen.ID_PerfilPT = CLng(oFeat.Value(oFeat.Fields.FindField("ID_PerfilPT")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("Red")).GetType().ToString() = "System.DBNull" Then
                    oElementGen.Red = CStr(oFeat.Value(oFeat.Fields.FindField("Red")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("IDArc")).GetType().ToString() = "System.DBNull" Then
                    oElementGen.IDArc = CStr(oFeat.Value(oFeat.Fields.FindField("IDArc")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("Tag")).GetType().ToString() = "System.DBNull" Then
                    oElementGen.Tag = CStr(oFeat.Value(oFeat.Fields.FindField("Tag")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("Tag_Obra")).GetType().ToString() = "System.DBNull" Then
                    oElementGen.Tag_Obra = CStr(oFeat.Value(oFeat.Fields.FindField("Tag_Obra")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("obs")).GetType().ToString() = "System.DBNull" Then
                    oElementGen.Obs = CStr(oFeat.Value(oFeat.Fields.FindField("obs")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("IDEstacion")).GetType().ToString() = "System.DBNull" Then
                    oElementGen.IdEstacion = CInt(oFeat.Value(oFeat.Fields.FindField("IDEstacion")))
                End If

                'INI - OBTENER PROPIEDADES OBJ --------------------------------------------------------
                For i As Integer = 1 To 100
                    Dim sProp As String = "PROP" & i

                    If Not oFeat.Fields.FindField(sProp) = -1 Then
                        If Not oFeat.Value(oFeat.Fields.FindField(sProp)).GetType().ToString() = "System.DBNull" Then
                            ' CStr turns numeric or date PROP columns into text, so dicProps
                            ' always holds strings.
                            oElementGen.dicProps(sProp) = CStr(oFeat.Value(oFeat.Fields.FindField(sProp)))
                        End If
                    End If
                Next
                'FIN - OBTENER PROPIEDADES OBJ --------------------------------------------------------

                oList.Add(oElementGen)

                ' The element is added before advancing, so the final Nothing from NextFeature
                ' ends the loop without adding an empty element.
                oFeat = iFeatCur.NextFeature
            Loop

            ' FinalReleaseComObject drops the runtime-callable wrapper at once rather than waiting
            ' for garbage collection.
            If Marshal.IsComObject(iFeatCur) Then Marshal.FinalReleaseComObject(iFeatCur)

        Catch ex As Exception

            ' Whatever was read before the failure is discarded. The caller gets Nothing, not a
            ' partial list.
            oElementGen = Nothing
            oList = Nothing

            ' The message includes the stack trace, so the user sees where in the read loop the
            ' failure happened.
            MessageBox.Show("Could not read get Elementos Genericos List: " & ex.Message & ex.StackTrace, "SIGOPRAM")

            If Marshal.IsComObject(iFeatCur) Then Marshal.FinalReleaseComObject(iFeatCur)

        End Try

        Return oList

    End Function

End Class
#End Region

#Region "cPerfilsPT"


''' <summary>
''' Holds one profile point of a network: its chainage (pk), node and branch identifiers,
''' coordinates and descriptive text fields.
''' </summary>
Public Class cPerfilsPT

    Public Property pk As Double
    Public Property IDNode As String
    Public Property IDRamal As Integer
    Public Property Ramal As String
    Public Property X As Double
    Public Property Y As Double
    Public Property Z As Double
    Public Property Red As String
    ''' <summary>
    ''' Kept as Object, so it holds whatever type the IDArc field returns.
    ''' </summary>
    Public Property idArc As Object
    Public Property ID As Long
    Public Property Label As String
    Public Property Layer As String
    Public Property Tipo As String
    Public Property DN As String
    Public Property OBS As String


    ''' <summary>
    ''' Returns every profile point whose RED field equals aRed. The feature class in
    ''' g_oGlobalsArcGis.oPerfilPT must already be open before this is called. The result is an
    ''' empty list when nothing matches and Nothing on error.
    ''' </summary>
    Public Function GetListOfPerfilPT(ByVal aRed As String) As List(Of cPerfilsPT)

        Dim oPerfP As cPerfilsPT
        Dim oList As New List(Of cPerfilsPT)
        Dim oCursor As IFeatureCursor = Nothing

        Try

            Dim oQfilter As IQueryFilter = New QueryFilter
            ' Doubling single quotes keeps the value inside the SQL string literal. For example,
            ' aRed = "A'B" gives the clause RED = 'A''B'.
            oQfilter.WhereClause = " RED = '" & Replace(aRed, "'", "''") & "'"

            ' Searches the shared feature class held in the globals, not one opened here.
            oCursor = g_oGlobalsArcGis.oPerfilPT.Search(oQfilter, False)
            Dim oFeat As IFeature = oCursor.NextFeature
            oList.Clear()
            Do While Not oFeat Is Nothing

                oPerfP = New cPerfilsPT

                If Not oFeat.Value(oFeat.Fields.FindField("X")).GetType().ToString() = "System.DBNull" Then
                    oPerfP.X = CDbl(oFeat.Value(oFeat.Fields.FindField("X")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("Y")).GetType().ToString() = "System.DBNull" Then
                    oPerfP.Y = CDbl(oFeat.Value(oFeat.Fields.FindField("Y")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("Z")).GetType().ToString() = "System.DBNull" Then
                    oPerfP.Z = CDbl(oFeat.Value(oFeat.Fields.FindField("Z")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("IDNode")).GetType().ToString() = "System.DBNull" Then
                    oPerfP.IDNode = CStr(oFeat.Value(oFeat.Fields.FindField("IDNode")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("IDRamal")).GetType().ToString() = "System.DBNull" Then
                    oPerfP.IDRamal = CInt(oFeat.Value(oFeat.Fields.FindField("IDRamal")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("Ramal")).GetType().ToString() = "System.DBNull" Then
                    oPerfP.Ramal = CStr(oFeat.Value(oFeat.Fields.FindField("Ramal")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("pk")).GetType().ToString() = "System.DBNull" Then
                    oPerfP.pk = CDbl(oFeat.Value(oFeat.Fields.FindField("pk")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("Red")).GetType().ToString() = "System.DBNull" Then
                    oPerfP.Red = CStr(oFeat.Value(oFeat.Fields.FindField("Red")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("IDArc")).GetType().ToString() = "System.DBNull" Then
                    ' Stored without conversion, unlike the typed fields around it.
                    oPerfP.idArc = oFeat.Value(oFeat.Fields.FindField("IDArc"))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("ID")).GetType().ToString() = "System.DBNull" Then
                    oPerfP.ID = CLng(oFeat.Value(oFeat.Fields.FindField("ID")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("Label")).GetType().ToString() = "System.DBNull" Then
                    oPerfP.Label = CStr(oFeat.Value(oFeat.Fields.FindField("Label")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("Layer")).GetType().ToString() = "System.DBNull" Then
                    oPerfP.Layer = CStr(oFeat.Value(oFeat.Fields.FindField("Layer")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("TIPO")).GetType().ToString() = "System.DBNull" Then
                    oPerfP.Tipo = CStr(oFeat.Value(oFeat.Fields.FindField("TIPO")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("Obs")).GetType().ToString() = "System.DBNull" Then
                    oPerfP.OBS = CStr(oFeat.Value(oFeat.Fields.FindField("Obs")))
                End If

                If Not oFeat.Value(oFeat.Fields.FindField("DN")).GetType().ToString() = "System.DBNull" Then
                    oPerfP.DN = CStr(oFeat.Value(oFeat.Fields.FindField("DN")))
                End If

                ' Advancing before the Add is harmless, because oPerfP already holds copies of the
                ' field values of the previous feature.
                oFeat = oCursor.NextFeature
                oList.Add(oPerfP)
            Loop

            If Marshal.IsComObject(oCursor) Then Marshal.FinalReleaseComObject(oCursor)


        Catch ex As Exception
            ' The Nothing test covers a failure raised before Search assigned the cursor.
            If oCursor IsNot Nothing AndAlso Marshal.IsComObject(oCursor) Then Marshal.FinalReleaseComObject(oCursor)

            ' As in GetListOfElements, partial results are discarded and Nothing is returned.
            oPerfP = Nothing
            oList = Nothing

            MessageBox.Show("Could not recover the PerfilesPT list: " & ex.Message & ex.StackTrace, "SIGOPRAM")

        End Try

        ' Returns either the complete filtered list or Nothing, never a partly filled list.
        Return oList
    End Function

End Class
#End Region
