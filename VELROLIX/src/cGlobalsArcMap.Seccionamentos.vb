Option Compare Text

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Sectioning valves of one branch (the per-branch step of SaveSeccionamentos) and a moved valve.
''' </summary>
Partial Public Class cGlobalsArcMap

    ''' <summary>
    ''' Same sync as saveElementosGenericos, applied to Seccionamientos for one network and branch:
    ''' features of the list (by OBJECTID) are updated, the branch's other features deleted and the
    ''' items left over inserted. DN, PN and TIPO of existing features change only with
    ''' bUpdateAtributes.
    ''' </summary>
    Public Sub SaveSeccionamentos(ByVal lSec As List(Of cSeccionament), ByVal aRed As String, ByVal oTabRamal As cTab_Ramals, ByVal bUpdateAtributes As Boolean)
        Try
            Dim pFC As IFeatureClass = GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Seccionamientos", True)
            Dim pQF As IQueryFilter = New QueryFilter
            pQF.WhereClause = "RED='" & Replace(aRed, "'", "''") & "' and IDRamal=" & oTabRamal.IDRamal
            Dim lPendientes As New List(Of cSeccionament)(lSec)
            Dim pFCursor As IFeatureCursor = pFC.Update(pQF, False)
            Dim pFeature As IFeature = pFCursor.NextFeature
            Do While Not pFeature Is Nothing
                Dim ObjectID As Object = pFeature.OID
                Dim oSec As cSeccionament = lPendientes.Find(Function(ob) Not ob.OBJECTID Is Nothing AndAlso Not IsDBNull(ob.OBJECTID) AndAlso CLng(ob.OBJECTID) = CLng(ObjectID))
                If oSec Is Nothing Then
                    pFCursor.DeleteFeature()
                Else
                    lPendientes.Remove(oSec)
                    SetSeccionamentoValues(pFeature, oSec, aRed, oTabRamal, bUpdateAtributes)
                    pFCursor.UpdateFeature(pFeature)
                End If
                pFeature = pFCursor.NextFeature
            Loop
            If Marshal.IsComObject(pFCursor) Then Marshal.FinalReleaseComObject(pFCursor)

            pFCursor = pFC.Insert(True)
            For Each oSec As cSeccionament In lPendientes
                Dim pFeatureBuffer As IFeatureBuffer = pFC.CreateFeatureBuffer
                SetSeccionamentoValues(pFeatureBuffer, oSec, aRed, oTabRamal, True)
                pFCursor.InsertFeature(pFeatureBuffer)
            Next
            pFCursor.Flush()
            If Marshal.IsComObject(pFCursor) Then Marshal.FinalReleaseComObject(pFCursor)
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Stores a sectioning valve that was moved: its feature (by OBJECTID) takes the item's point, node,
    ''' branch and PK.
    ''' </summary>
    Public Sub moveSeccionamento(ByVal oSec As cSeccionament)
        If oSec Is Nothing OrElse oSec.OBJECTID Is Nothing OrElse IsDBNull(oSec.OBJECTID) Then Exit Sub
        Dim pFC As IFeatureClass = GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Seccionamientos", True)
        If pFC Is Nothing Then Exit Sub
        Dim pFeature As IFeature = pFC.GetFeature(CInt(oSec.OBJECTID))
        If pFeature Is Nothing Then Exit Sub
        Dim pPoint As IPoint = New PointClass
        pPoint.X = oSec.X
        pPoint.Y = oSec.Y
        pFeature.Shape = pPoint
        SetValue(pFeature, "X", oSec.X)
        SetValue(pFeature, "Y", oSec.Y)
        SetValue(pFeature, "IDNode", oSec.IDNode)
        SetValue(pFeature, "IDRamal", oSec.IDRamal)
        SetValue(pFeature, "Ramal", oSec.Ramal)
        SetValue(pFeature, "pk", oSec.pk)
        pFeature.Store()
    End Sub

    Private Sub SetSeccionamentoValues(ByVal pRow As IRowBuffer, ByVal oSec As cSeccionament, ByVal aRed As String, ByVal oTabRamal As cTab_Ramals, ByVal bAtributos As Boolean)
        Dim pPoint As IPoint = New PointClass
        pPoint.X = oSec.X
        pPoint.Y = oSec.Y
        If TypeOf pRow Is IFeatureBuffer Then CType(pRow, IFeatureBuffer).Shape = pPoint Else CType(pRow, IFeature).Shape = pPoint
        SetValue(pRow, "IDRamal", oTabRamal.IDRamal)
        SetValue(pRow, "Ramal", oTabRamal.NomRamal)
        SetValue(pRow, "X", oSec.X)
        SetValue(pRow, "Y", oSec.Y)
        SetValue(pRow, "Z", oSec.Z)
        SetValue(pRow, "pk", oSec.pk)
        SetValue(pRow, "RED", aRed)
        SetValue(pRow, "IDNode", oSec.IDNode)
        SetValue(pRow, "IDArc", oSec.IDArc)
        SetValue(pRow, "ID_PerfilPT", oSec.ID_PerfilPT)
        SetValue(pRow, "TAG", oSec.Tag)
        SetValue(pRow, "TAG_Obra", oSec.Tag_Obra)
        SetValue(pRow, "OBS", oSec.Obs)
        SetValue(pRow, "IDEstacion", oSec.IdEstacion)
        If bAtributos Then
            SetValue(pRow, "DN", oSec.DN)
            SetValue(pRow, "PN", oSec.PN)
            SetValue(pRow, "TIPO", oSec.Tipo)
        End If
    End Sub

    ''' <summary>Sets a field when the class has it (Nothing is stored as a null).</summary>
    Private Shared Sub SetValue(ByVal pRow As IRowBuffer, ByVal sField As String, ByVal v As Object)
        Dim i As Integer = pRow.Fields.FindField(sField)
        If i < 0 Then Exit Sub
        pRow.Value(i) = IIf(v Is Nothing, DBNull.Value, v)
    End Sub

End Class
