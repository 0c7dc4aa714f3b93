' Loads the line features of the "Tomas_lin" feature class from a geodatabase into memory, one
' object per feature. The same class serves as both loader and record: an instance built with a
' geodatabase path runs GetTomasLin, which creates a fresh parameterless instance for each feature
' and copies its attribute values in. The results go into a list, and optionally into a
' caller-supplied dictionary keyed by IDNode. Option Compare Text makes the string comparisons
' here case-insensitive, including the RED filter test and the DBNull type-name checks.
Option Compare Text
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports System.Collections.Generic

Public Class cTomas_Lin
    ''' <summary>
    ''' GetTomasLin uses this path to locate the feature class; only the constructor that takes a
    ''' path sets it.
    ''' </summary>
    Public Property sGeoPath As String
    Public Property ObjectID As Long
    Public Property Shape As IGeometry
    Public Property IDNode As String
    Public Property EXPLOTACIO As String
    Public Property AGRUPACIO As String
    Public Property Q_ls As Double
    Public Property Q_m3h As Double
    Public Property Q_Min As Double
    Public Property Q_Max As Double
    Public Property DToma As String
    Public Property DTomaMM As String
    Public Property ColocaToma As String
    Public Property RED As String
    Public Property dH3ria As Double
    Public Property dZ3ria As Double
    Public Property PDinHid As Double
    Public Property PEstHid As Double
    Public Property PReqToma As Double
    Public Property PServToma As Double
    Public Property PTarado As Double
    Public Property RelPDinPTarat As Double
    Public Property RelPEstPTarat As Double
    Public Property Instalada As String
    Public Property DNForzado As String
    ''' <summary>
    ''' Stays 0 when the TAG_NExplot column is null, because the loader skips assignment for null
    ''' values.
    ''' </summary>
    Public Property TAG_NExplot As Integer = 0
    Public Property VAgulla As String
    Public Property VPort As String
    Public Property dicTomasLin As Dictionary(Of String, cTomas_Lin)
    Public Property contratista As String
    ''' <summary>
    ''' These defaults ("NO", "NO", "") survive whenever the matching column is null, since null
    ''' values are never assigned.
    ''' </summary>
    Public Property terciaria As String = "NO"
    Public Property Perico_VV As String = "NO"
    Public Property IDSiglaToma As String = ""
    ''' <summary>
    ''' The hydrant the outlet hangs on (column ID_HID), and the arc and node the outlet is drawn to.
    ''' </summary>
    Public Property codiHidrantFK As String
    Public Property iArcId As Integer
    Public Property sGUID_Arco As String
    Public Property sGUID_Nodo As String

    ''' <summary>
    ''' Builds a filter and opens a cursor, then turns each feature into a new cTomas_Lin. It
    ''' returns the list of all rows read. When a dictionary is passed, it is filled as a side
    ''' effect; the method never creates one, so the caller must. On any exception it shows a
    ''' message and returns Nothing, not a partial list.
    ''' </summary>
    Public Function GetTomasLin(Optional sRed As String = "", Optional ByRef dicTomaLin As Dictionary(Of String, cTomas_Lin) = Nothing) As List(Of cTomas_Lin)
        Dim oFC As IFeatureClass
        Dim oFeat As IFeature
        Dim oQF As IQueryFilter
        Dim oFilConjuge As IFeatureCursor
        Dim oCTomaLin As cTomas_Lin
        Dim objTomasLin As List(Of cTomas_Lin)
        Dim lOBJECTID As Long
        Try
            oQF = New QueryFilter
            ' An empty WhereClause reads every feature. Otherwise single quotes are doubled so the
            ' value stays one SQL literal: sRed = O'Bra gives RED='O''Bra'.
            If sRed = "" Then
                oQF.WhereClause = ""
            Else
                oQF.WhereClause = "RED='" & Replace(sRed, "'", "''") & "'"
            End If

            oFC = g_oGlobalsArcGis.GetFClassFromGeoDataBase(sGeoPath, "Tomas_lin", True)
            ' The second argument turns recycling off, so each NextFeature returns a distinct
            ' feature object. The Shape stored in each record is then not overwritten by the next
            ' row.
            oFilConjuge = oFC.Search(oQF, False)


            oFeat = oFilConjuge.NextFeature
            objTomasLin = New List(Of cTomas_Lin)()
            While Not oFeat Is Nothing
                oCTomaLin = New cTomas_Lin
                With oCTomaLin
                    ' Kept in a variable declared outside the loop so the Catch block can report
                    ' which feature was being read.
                    lOBJECTID = oFeat.Value(oFeat.Fields.FindField("ObjectID"))
                    .ObjectID = lOBJECTID
                    .Shape = oFeat.Shape
                    ' IDNode is the key used for the optional dictionary below.
                    .IDNode = CStr(oFeat.Value(oFeat.Fields.FindField("IDNode")))

                    .EXPLOTACIO = CStr(oFeat.Value(oFeat.Fields.FindField("EXPLOTACIO")))
                    .AGRUPACIO = CStr(oFeat.Value(oFeat.Fields.FindField("AGRUPACIO")))
                    .Q_ls = oFeat.Value(oFeat.Fields.FindField("Q_ls"))
                    .Q_m3h = oFeat.Value(oFeat.Fields.FindField("Q_m3h"))
                    .Q_Min = oFeat.Value(oFeat.Fields.FindField("Q_Min"))
                    .Q_Max = oFeat.Value(oFeat.Fields.FindField("Q_Max"))
                    .DToma = oFeat.Value(oFeat.Fields.FindField("DToma"))
                    ' Derived on every row by passing the DToma text through PolegadasToValue with
                    ' ToMM, so the two stay paired.
                    .DTomaMM = PolegadasToValue(.DToma, ModF.TipoConversion.ToMM)

                    ' Each guarded column is assigned only when its value is not DBNull, detected
                    ' by comparing the runtime type name. A null leaves the property at its
                    ' declared default: 0 for numbers, Nothing for strings, or the explicit
                    ' defaults above.
                    If oFeat.Value(oFeat.Fields.FindField("ColocaToma")).GetType().ToString() <> "System.DBNull" Then
                        .ColocaToma = oFeat.Value(oFeat.Fields.FindField("ColocaToma"))
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("RED")).GetType().ToString() <> "System.DBNull" Then
                        .RED = oFeat.Value(oFeat.Fields.FindField("RED"))
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("dH3ria")).GetType().ToString() <> "System.DBNull" Then
                        .dH3ria = oFeat.Value(oFeat.Fields.FindField("dH3ria"))
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("dZ3ria")).GetType().ToString() <> "System.DBNull" Then
                        .dZ3ria = oFeat.Value(oFeat.Fields.FindField("dZ3ria"))
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("PDinHid")).GetType().ToString() <> "System.DBNull" Then
                        .PDinHid = oFeat.Value(oFeat.Fields.FindField("PDinHid"))
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("PEstHid")).GetType().ToString() <> "System.DBNull" Then
                        .PEstHid = oFeat.Value(oFeat.Fields.FindField("PEstHid"))
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("PReqToma")).GetType().ToString() <> "System.DBNull" Then
                        .PReqToma = oFeat.Value(oFeat.Fields.FindField("PReqToma"))
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("PServToma")).GetType().ToString() <> "System.DBNull" Then
                        .PServToma = oFeat.Value(oFeat.Fields.FindField("PServToma"))
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("PTarado")).GetType().ToString() <> "System.DBNull" Then
                        .PTarado = oFeat.Value(oFeat.Fields.FindField("PTarado"))
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("RelPDinPTarat")).GetType().ToString() <> "System.DBNull" Then
                        .RelPDinPTarat = oFeat.Value(oFeat.Fields.FindField("RelPDinPTarat"))
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("RelPEstPTarat")).GetType().ToString() <> "System.DBNull" Then
                        .RelPEstPTarat = oFeat.Value(oFeat.Fields.FindField("RelPEstPTarat"))
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("Instalada")).GetType().ToString() <> "System.DBNull" Then
                        .Instalada = oFeat.Value(oFeat.Fields.FindField("Instalada"))
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("DNForzado")).GetType().ToString() <> "System.DBNull" Then
                        .DNForzado = oFeat.Value(oFeat.Fields.FindField("DNForzado"))
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("TAG_NExplot")).GetType().ToString() <> "System.DBNull" Then
                        ' CInt converts whatever numeric type the column returns to the Integer
                        ' property.
                        .TAG_NExplot = CInt(oFeat.Value(oFeat.Fields.FindField("TAG_NExplot")))
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("VALV_AGULLA")).GetType().ToString() <> "System.DBNull" Then
                        ' Concatenating with "" forces the field value into a String before
                        ' assignment.
                        .VAgulla = oFeat.Value(oFeat.Fields.FindField("VALV_AGULLA")) & ""
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("V_PORT")).GetType().ToString() <> "System.DBNull" Then
                        .VPort = oFeat.Value(oFeat.Fields.FindField("V_PORT")) & ""
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("contratista")).GetType().ToString() <> "System.DBNull" Then
                        .contratista = oFeat.Value(oFeat.Fields.FindField("contratista")) & ""
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("terciaria")).GetType().ToString() <> "System.DBNull" Then
                        .terciaria = oFeat.Value(oFeat.Fields.FindField("terciaria")) & ""
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("Perico_VV")).GetType().ToString() <> "System.DBNull" Then
                        .Perico_VV = oFeat.Value(oFeat.Fields.FindField("Perico_VV")) & ""
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("idSiglaToma")).GetType().ToString() <> "System.DBNull" Then
                        .IDSiglaToma = oFeat.Value(oFeat.Fields.FindField("idSiglaToma")) & ""
                    End If

                    If oFeat.Value(oFeat.Fields.FindField("ID_HID")).GetType().ToString() <> "System.DBNull" Then
                        .codiHidrantFK = oFeat.Value(oFeat.Fields.FindField("ID_HID")) & ""
                    End If
                End With
                ' Every row goes into the list, including rows whose IDNode is already in the
                ' dictionary.
                objTomasLin.Add(oCTomaLin)
                If dicTomaLin IsNot Nothing Then
                    ' The dictionary uses its default key comparer, which Option Compare Text does
                    ' not affect. So "A1" and "a1" are separate keys.
                    If Not dicTomaLin.ContainsKey(oCTomaLin.IDNode) Then
                        dicTomaLin.Add(oCTomaLin.IDNode, oCTomaLin)
                    Else
                        ' On a duplicate IDNode the first record seen stays in the dictionary, and
                        ' the user is told about the later one. Reading continues.
                        MsgBox("Tomas_lin con IdNode " & oCTomaLin.IDNode & " repetido")
                    End If
                End If

                oFeat = oFilConjuge.NextFeature
            End While
            ' Releases the cursor's COM object right away instead of waiting for garbage
            ' collection.
            If Not oFilConjuge Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(oFilConjuge) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFilConjuge)
            End If
            ' Reached only when the whole cursor was read without an exception.
            GetTomasLin = objTomasLin
        Catch ex As Exception
            ' The cursor is released on the error path too before the message is shown.
            If Not oFilConjuge Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(oFilConjuge) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFilConjuge)
            End If
            ' Shows the ObjectID of the last feature whose ID was read. If the failure happens
            ' before the first feature, this is 0. Exit Function then leaves the return value as
            ' Nothing.
            MsgBox("Error leyendo Toma_Lin OBJECTID=" & lOBJECTID & vbCrLf & ex.StackTrace)
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Loader form: supplies the geodatabase path that GetTomasLin needs.
    ''' </summary>
    Public Sub New(aGeoPath As String)
        sGeoPath = aGeoPath
    End Sub

    ''' <summary>
    ''' Record form used for each row. sGeoPath stays unset, so such an instance is not meant to
    ''' call GetTomasLin.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
