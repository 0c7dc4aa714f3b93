' Builds cross-sections of a branch at chosen chainages (PK) and stores them in the PerfilesTrans
' layer, plus one point per layer in PerfilesTrans_pt. CalculaPerfilTransversal builds one
' cPerfilesT at a PK, using InterpolaZporPK for ground height. GetPKList merges evenly spaced PKs
' with PKs stored in a table to decide where profiles go. GuardaPerfilesTrans writes features
' shifted by an offset that depends on the plot configuration, and CalculaVolumenes fills
' per-material excavation and fill volumes between consecutive PKs. InsertaPerfilTrans chains
' these: it writes one profile, reloads the branch, recomputes volumes and rewrites volumes and
' Orden in the layer.
Option Compare Text

Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI

Partial Public Class cPerfilesL

    ''' <summary>
    ''' Crea los puntos de posicion de los perfiles transversales en la capa PerfilesTrans
    ''' </summary>
    ''' <param name="lPerfilesTrans"></param>
    ''' <remarks></remarks>
    Friend Sub GuardaPerfilesTrans(lPerfilesTrans As List(Of cPerfilesT), Optional oPlotConfig As cPerfilTransPlotConfig = Nothing)
        ' Reused for every geometry. Casting a geometry to ITransform2D gives the same object, so
        ' Move shifts the camada's own geometry in place, and saving the same profiles twice would
        ' add the offset twice.
        Dim mT As ITransform2D
        ' Starting at -999 makes the first profile reset the grid counters. Counters restart
        ' whenever IDRamal differs from the previous item, so the list should be grouped by branch
        ' for one continuous grid.
        Dim lastPerfilRamalID As Integer = -999

        Dim mPerfilesTrans As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "PerfilesTrans", True)


        'Featureclass de perfilestrans_pt
        Dim m_PerfilesTrans_pts As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "PerfilesTrans_pt", True)

        Dim pFeature As IFeatureBuffer
        ' Both insert cursors buffer their rows; the rows reach the feature classes on the Flush
        ' calls after the loop.
        Dim pFeatureBuffer As IFeatureCursor = mPerfilesTrans.Insert(True)
        Dim pFeatureBufferPt As IFeatureCursor = m_PerfilesTrans_pts.Insert(True)


        ' Column, row and block of the current profile in the Agrupados grid, counted per branch.
        Dim idxColumn As Integer = 0
        Dim idxRow As Integer = 0
        Dim idxBlock As Integer = 0

        '**********************************

        g_oGlobalsArcGis.oStatusBar.ShowProgressBar("Guardando perfiles transversales", 0, 1, 1, True)
        g_oGlobalsArcGis.oStatusBar.PlayProgressAnimation(True)


        ' One more than the number of profiles, so the bar does not reach its end inside the loop;
        ' it is reset and hidden after flushing.
        g_oGlobalsArcGis.oStatusBar.ProgressBar.MaxRange = lPerfilesTrans.Count + 1
        g_oGlobalsArcGis.oStatusBar.ProgressBar.Position = 0

        For Each oPerfilesTrans As cPerfilesT In lPerfilesTrans
            g_oGlobalsArcGis.oStatusBar.StepProgressBar()

            If Not oPerfilesTrans.IDRamal = lastPerfilRamalID Then
                idxColumn = 0
                idxRow = 0
                idxBlock = 0
                lastPerfilRamalID = oPerfilesTrans.IDRamal
            End If

            Dim OffsetX, OffsetY As Double
            If Not oPlotConfig Is Nothing Then

                ' A new row starts after PlotNCol profiles, and a new block starts after PlotNLin
                ' rows.
                If oPlotConfig.PlotTipo = cPerfilTransPlotConfig.PlotType.Agrupados Then
                    If idxColumn >= oPlotConfig.PlotNCol Then
                        idxRow = idxRow + 1
                        idxColumn = 0
                        If idxRow >= oPlotConfig.PlotNLin Then
                            idxColumn = 0
                            idxRow = 0
                            idxBlock = idxBlock + 1
                        End If
                    End If

                    ' Each block is PlotNCol+2 widths wide, which leaves two empty columns between
                    ' blocks. Rows step down by Plotdx, and each branch is raised by
                    ' Plotdx*PlotNLin*10 per IDRamal unit. Example with PlotNCol 3, PlotNLin 2,
                    ' Plotdx 100 and IDRamal 1: the 1st profile goes to (0,2000), the 4th to
                    ' (0,1900), and the 7th starts block 1 at (500,2000).
                    OffsetX = idxColumn * oPlotConfig.Plotdx + idxBlock * (oPlotConfig.PlotNCol + 2) * oPlotConfig.Plotdx
                    OffsetY = idxRow * oPlotConfig.Plotdx * -1 + oPlotConfig.Plotdx * oPlotConfig.PlotNLin * oPerfilesTrans.IDRamal * 10

                    idxColumn = idxColumn + 1

                ElseIf oPlotConfig.PlotTipo = cPerfilTransPlotConfig.PlotType.Horizontales Then

                    ' Profiles line up along X by chainage, with one band per branch at
                    ' IDRamal*10.
                    OffsetX = oPerfilesTrans.PK
                    OffsetY = oPerfilesTrans.IDRamal * 10

                ElseIf oPlotConfig.PlotTipo = cPerfilTransPlotConfig.PlotType.SobrePerfilLongitudinal Then

                    ' The anchors are computed in CalculaPerfilTransversal.
                    OffsetX = oPerfilesTrans.AnchorPerfilX
                    OffsetY = oPerfilesTrans.AnchorPerfilY

                ElseIf oPlotConfig.PlotTipo = cPerfilTransPlotConfig.PlotType.SobrePlanta Then

                    OffsetX = oPerfilesTrans.AnchorPlantaX
                    OffsetY = oPerfilesTrans.AnchorPlantaY

                End If
            Else

                OffsetX = 0
                OffsetY = 0
            End If

            'GUARDAMOS INFO CAPA PERFICESTRANS
            pFeature = mPerfilesTrans.CreateFeatureBuffer
            ' The first row of each profile is the camada with index 0. It carries the
            ' profile-level attributes that later rows inherit from this same buffer.
            pFeature.Value(pFeature.Fields.FindField("Orden")) = oPerfilesTrans.Orden
            pFeature.Value(pFeature.Fields.FindField("Ramal")) = oPerfilesTrans.Ramal
            pFeature.Value(pFeature.Fields.FindField("PK")) = oPerfilesTrans.PK
            pFeature.Value(pFeature.Fields.FindField("IDRamal")) = oPerfilesTrans.IDRamal
            pFeature.Value(pFeature.Fields.FindField("RED")) = oPerfilesTrans.Red
            pFeature.Value(pFeature.Fields.FindField("dPK")) = oPerfilesTrans.dPK

            ' Index 0 is written with IDMaterial -1, zero fill volumes and ComputaV 1, unlike the
            ' layers with index above 0.
            Dim oCamada As cCamada = oPerfilesTrans.oSecTipo.lCamadas.Find(Function(w) w.index = 0)
            mT = oCamada.pGeometry
            mT.Move(OffsetX, OffsetY)
            pFeature.Shape = mT
            pFeature.Value(pFeature.Fields.FindField("ID_Seccion")) = oPerfilesTrans.oSecTipo.ID
            pFeature.Value(pFeature.Fields.FindField("IndexCamada")) = oCamada.index
            pFeature.Value(pFeature.Fields.FindField("IDMaterial")) = -1

            pFeature.Value(pFeature.Fields.FindField("SExcavacion")) = oCamada.SExcavacion
            pFeature.Value(pFeature.Fields.FindField("SRelleno")) = oCamada.SRelleno

            pFeature.Value(pFeature.Fields.FindField("DNExt")) = oPerfilesTrans.oSecTipo.DExt_mm
            pFeature.Value(pFeature.Fields.FindField("ZMin")) = oCamada.ZMin
            pFeature.Value(pFeature.Fields.FindField("ZMax")) = oCamada.Zmax

            pFeature.Value(pFeature.Fields.FindField("VolExcavacion")) = oCamada.VolExcavacion
            pFeature.Value(pFeature.Fields.FindField("VolRelleno")) = 0
            pFeature.Value(pFeature.Fields.FindField("VolExcavacionOr")) = oCamada.VolExcavacionOrigen
            pFeature.Value(pFeature.Fields.FindField("VolRellenoOr")) = 0

            pFeature.Value(pFeature.Fields.FindField("AnchorPerfilX")) = oPerfilesTrans.AnchorPerfilX
            pFeature.Value(pFeature.Fields.FindField("AnchorPerfilY")) = oPerfilesTrans.AnchorPerfilY
            pFeature.Value(pFeature.Fields.FindField("AnchorPlantaX")) = oPerfilesTrans.AnchorPlantaX
            pFeature.Value(pFeature.Fields.FindField("AnchorPlantaY")) = oPerfilesTrans.AnchorPlantaY

            pFeature.Value(pFeature.Fields.FindField("ComputaV")) = 1

            pFeatureBuffer.InsertFeature(pFeature)

            'GUARDAMOS INFO CAPA PERFICESTRANS
            For Each oCamadaV As cCamada In oPerfilesTrans.oSecTipo.lCamadas.FindAll(Function(w) w.index > 0)
                ' The buffer from the index-0 row is reused, so the fields not set again here
                ' (Orden, Ramal, PK, IDRamal, RED, dPK, DNExt) keep that profile's values. Layers
                ' without geometry produce no row.
                If Not oCamadaV.pGeometry Is Nothing Then
                    mT = oCamadaV.pGeometry
                    mT.Move(OffsetX, OffsetY)

                    pFeature.Shape = oCamada.pGeometry

                    pFeature.Shape = mT

                    pFeature.Value(pFeature.Fields.FindField("ID_Seccion")) = oPerfilesTrans.oSecTipo.ID
                    pFeature.Value(pFeature.Fields.FindField("IndexCamada")) = oCamadaV.index

                    pFeature.Value(pFeature.Fields.FindField("SExcavacion")) = oCamadaV.SExcavacion
                    pFeature.Value(pFeature.Fields.FindField("SRelleno")) = oCamadaV.SRelleno
                    ' Under Option Compare Text this comparison ignores case; a material of "?" is
                    ' stored as -1.
                    pFeature.Value(pFeature.Fields.FindField("IDMaterial")) = IIf(oCamadaV.IDMaterial = "?", -1, oCamadaV.IDMaterial)
                    pFeature.Value(pFeature.Fields.FindField("ZMin")) = oCamadaV.ZMin
                    pFeature.Value(pFeature.Fields.FindField("ZMax")) = oCamadaV.Zmax
                    pFeature.Value(pFeature.Fields.FindField("VolExcavacion")) = oCamadaV.VolExcavacion
                    pFeature.Value(pFeature.Fields.FindField("VolRelleno")) = oCamadaV.VolRelleno
                    pFeature.Value(pFeature.Fields.FindField("VolExcavacionOr")) = oCamadaV.VolExcavacionOrigen
                    pFeature.Value(pFeature.Fields.FindField("VolRellenoOr")) = oCamadaV.VolRellenoOrigen

                    pFeature.Value(pFeature.Fields.FindField("AnchorPerfilX")) = oPerfilesTrans.AnchorPerfilX
                    pFeature.Value(pFeature.Fields.FindField("AnchorPerfilY")) = oPerfilesTrans.AnchorPerfilY
                    pFeature.Value(pFeature.Fields.FindField("AnchorPlantaX")) = oPerfilesTrans.AnchorPlantaX
                    pFeature.Value(pFeature.Fields.FindField("AnchorPlantaY")) = oPerfilesTrans.AnchorPlantaY

                    pFeature.Value(pFeature.Fields.FindField("ComputaV")) = oCamadaV.computaV

                    pFeatureBuffer.InsertFeature(pFeature)
                End If
            Next


            ' A second pass over the same layers writes one point each to PerfilesTrans_pt, using
            ' a fresh buffer per point.
            For Each oCamadaPt As cCamada In oPerfilesTrans.oSecTipo.lCamadas.FindAll(Function(w) w.index > 0)
                If Not oCamadaPt.pGeometry Is Nothing Then
                    'GUARDAMOS INFO CAPA PERFICESTRANS_pt
                    Dim pFeatureBufferPt1 As IFeatureBuffer
                    pFeatureBufferPt1 = m_PerfilesTrans_pts.CreateFeatureBuffer

                    pFeatureBufferPt1.Value(pFeatureBufferPt1.Fields.FindField("PK")) = oPerfilesTrans.PK
                    pFeatureBufferPt1.Value(pFeatureBufferPt1.Fields.FindField("IDRamal")) = oPerfilesTrans.IDRamal
                    pFeatureBufferPt1.Value(pFeatureBufferPt1.Fields.FindField("Orden")) = oPerfilesTrans.Orden
                    pFeatureBufferPt1.Value(pFeatureBufferPt1.Fields.FindField("Ramal")) = oPerfilesTrans.Ramal
                    pFeatureBufferPt1.Value(pFeatureBufferPt1.Fields.FindField("ID_Seccion")) = oPerfilesTrans.oSecTipo.ID
                    pFeatureBufferPt1.Value(pFeatureBufferPt1.Fields.FindField("RED")) = oPerfilesTrans.Red
                    ' The Z attribute takes the layer's ZMin, not a coordinate of the chosen
                    ' vertex.
                    pFeatureBufferPt1.Value(pFeatureBufferPt1.Fields.FindField("Z")) = oCamadaPt.ZMin
                    pFeatureBufferPt1.Value(pFeatureBufferPt1.Fields.FindField("IndexCamada")) = oCamadaPt.index

                    Dim newPointPt As IPoint = New PointClass
                    Dim mPointColl As IPointCollection = oCamadaPt.pGeometry
                    Dim pointcount As Integer = mPointColl.PointCount
                    ' Layers with fewer than two vertices get no point; the buffer filled above is
                    ' simply dropped.
                    If pointcount < 2 Then
                        Continue For
                    End If
                    ' The second vertex of the layer's geometry is used, shifted by the same
                    ' offset as the profile.
                    mPointColl.QueryPoint(1, newPointPt)
                    mT = newPointPt
                    mT.Move(OffsetX, OffsetY)
                    pFeatureBufferPt1.Shape = mT
                    pFeatureBufferPt.InsertFeature(pFeatureBufferPt1)
                End If

            Next


        Next

        ' Flush pushes the buffered inserts before the cursor's COM reference is released.
        pFeatureBuffer.Flush()
        If System.Runtime.InteropServices.Marshal.IsComObject(pFeatureBuffer) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureBuffer)

        pFeatureBufferPt.Flush()
        If System.Runtime.InteropServices.Marshal.IsComObject(pFeatureBufferPt) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureBufferPt)

        g_oGlobalsArcGis.oStatusBar.ProgressBar.Position = 0
        g_oGlobalsArcGis.oStatusBar.PlayProgressAnimation(False)
        g_oGlobalsArcGis.oStatusBar.HideProgressBar()

    End Sub

    Private Function GetPkListFromTable(m_aRed As String, ramalID As Integer) As List(Of Double)

        'Obtiene lista de PK's referenciado a la tabla 
        Try
            ' Returns the PKs stored for one network and branch, sorted ascending; duplicates in
            ' the table are kept.
            Dim pTable As ITable = g_oGlobalsArcGis.GetTableFromGeoDataBase(g_oGlobalsArcGis.oGlobals.sGeoPath, "TAB_PerfilesTrans_Pks")

            Dim qf As IQueryFilter = New QueryFilterClass
            ' Quotes in the network name are doubled so the string literal in the where clause
            ' stays closed.
            qf.WhereClause = "IDRamal=" & ramalID & " And red='" & Replace(m_aRed, "'", "''") & "'"
            Dim iCursor1 As ICursor
            iCursor1 = pTable.Search(qf, False)
            Dim iRow1 As IRow
            iRow1 = iCursor1.NextRow

            Dim iPKList As New List(Of Double)
            Dim pk As Double


            Do Until iRow1 Is Nothing
                pk = iRow1.Value(iRow1.Fields.FindField("pk"))
                iPKList.Add(pk)
                iRow1 = iCursor1.NextRow
            Loop
            If System.Runtime.InteropServices.Marshal.IsComObject(iCursor1) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(iCursor1)

            iPKList.Sort()

            Return iPKList

        Catch ex As Exception
            ' On any error the message and stack trace are shown and Nothing is returned instead
            ' of a list.
            MsgBox(ex.Message & ex.StackTrace)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Merges the evenly spaced PKs with the stored ones, removes duplicates through the HashSet
    ''' and sorts. Equality is exact on Double, so 100 and 100.0001 both stay.
    ''' </summary>
    Friend Function GetPKList(dPK As Double) As List(Of Double)
        ' dPK is narrowed to Integer by implicit conversion, which rounds to nearest with ties to
        ' even, so 12.5 becomes 12.
        Dim iPKs As List(Of Double) = ComputePkList(dPK)
        Dim irPKsFromTable As List(Of Double) = GetPkListFromTable(Me.oProjecte.sRED, Me.RamalID)

        Dim pksunion As New List(Of Double)(iPKs)
        pksunion.AddRange(irPKsFromTable)
        Dim hash As New HashSet(Of Double)(pksunion)
        Dim list As New List(Of Double)(hash)

        list.Sort()
        Return list
    End Function

    Friend Sub InsertaPerfilTrans(oPerfilT As cPerfilesT, ReplaceExisting As Boolean, oPlotConfig As cPerfilTransPlotConfig)


        Dim m_oList As New List(Of cPerfilesT)
        m_oList.Add(oPerfilT)

        ' The new profile's features are written first, so the update cursor below also visits
        ' them.
        GuardaPerfilesTrans(m_oList, oPlotConfig)

        Dim m_DummyPerfilT As New cPerfilesT
        ' All profiles of the network and branch are loaded through a throwaway cPerfilesT, and
        ' their volumes are recomputed together.
        Dim m_ListPerfiles As List(Of cPerfilesT) = m_DummyPerfilT.GetListOfPerfilesT(oPerfilT.Red, oPerfilT.IDRamal)

        CalculaVolumenes(m_ListPerfiles)

        Dim listAllpks As List(Of Double) = (From w As cPerfilesT In m_ListPerfiles Select w.PK).ToList
        listAllpks.Sort()

        Dim pk0 As Double = oPerfilT.PK
        Dim pkm1 As Double
        Dim pkp1 As Double

        ' Position of the new PK in the sorted list; newOrder is its 1-based rank. Example: with
        ' PKs 0, 20, 30 and 40, where 30 is new, idx is 2 and newOrder is 3.
        Dim idx As Integer = listAllpks.IndexOf(pk0)

        If idx - 1 >= 0 Then
            pkm1 = listAllpks(listAllpks.IndexOf(pk0) - 1)
        Else
            pkm1 = pk0
        End If

        If idx + 1 <= listAllpks.Count - 1 Then
            pkp1 = listAllpks(listAllpks.IndexOf(pk0) + 1)
        Else
            pkp1 = pk0
        End If

        Dim newOrder As Integer = listAllpks.IndexOf(pk0) + 1
        Dim qf As IQueryFilter = New QueryFilterClass
        qf.WhereClause = "IDRamal= " & oPerfilT.IDRamal & " And Red='" & Replace(oPerfilT.Red, "'", "''") & "'"

        Dim mPerfilesTrans As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "PerfilesTrans", True)
        ' The update cursor visits every feature of the branch. Each feature is matched to its
        ' reloaded profile by Red and PK, and to the profile's layer by IndexCamada.
        Dim cFeatCursor As IFeatureCursor = mPerfilesTrans.Update(qf, True)
        Dim mFeature As IFeature = cFeatCursor.NextFeature
        Do Until mFeature Is Nothing

            Dim pk As Double = mFeature.Value(mFeature.Fields.FindField("PK"))
            Dim redValue As String = mFeature.Value(mFeature.Fields.FindField("Red"))
            Dim index As Integer = mFeature.Value(mFeature.Fields.FindField("IndexCamada"))

            ' The Red comparison ignores case under Option Compare Text; PK must match the stored
            ' Double exactly.
            Dim oPT As cPerfilesT = m_ListPerfiles.Find(Function(w As cPerfilesT) w.Red = redValue And w.PK = pk)
            Dim oCamada As cCamada = oPT.oSecTipo.lCamadas.Find(Function(w As cCamada) w.index = index)

            ' Only the new profile's rows get the new Orden; the other rows are shifted by the SQL
            ' below.
            If pk = pk0 Then
                mFeature.Value(mFeature.Fields.FindField("Orden")) = newOrder
            End If
            ' dPK, volumes and surfaces are rewritten on every row, because a new PK changes its
            ' neighbour's interval and every running total after it.
            mFeature.Value(mFeature.Fields.FindField("dPK")) = oPT.dPK
            mFeature.Value(mFeature.Fields.FindField("VolExcavacion")) = oCamada.VolExcavacion
            mFeature.Value(mFeature.Fields.FindField("VolExcavacionOR")) = oCamada.VolExcavacionOrigen
            mFeature.Value(mFeature.Fields.FindField("VolRelleno")) = oCamada.VolRelleno
            mFeature.Value(mFeature.Fields.FindField("VolRellenoOr")) = oCamada.VolRellenoOrigen

            mFeature.Value(mFeature.Fields.FindField("SExcavacion")) = oCamada.SExcavacion
            mFeature.Value(mFeature.Fields.FindField("SRelleno")) = oCamada.SRelleno
            cFeatCursor.UpdateFeature(mFeature)
            mFeature = cFeatCursor.NextFeature

        Loop

        If ReplaceExisting = False Then
            ' Raises Orden by one for rows at or after the new position, except those of the new
            ' PK. In the example, the profile at 40 goes from Orden 3 to 4. Any comma in the PK's
            ' text is turned into a dot so the SQL number parses under a comma-decimal culture.
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Update PerfilesTrans Set Orden=Orden+1 Where Orden>=" & newOrder & " and IDRamal= " & oPerfilT.IDRamal & " and Red='" & Replace(oPerfilT.Red, "'", "''") & "' And PK<> " & Replace(pk0, ",", "."))
        End If

        ' A one-item list restarts the grid counters in GuardaPerfilesTrans, so the new profile is
        ' not placed inside its group; the message tells the user.
        If oPlotConfig.PlotTipo = cPerfilTransPlotConfig.PlotType.Agrupados Then
            MsgBox("Atención. Está pendiente de implementar inserción correcta del nuevo perfil dentro del grupo de perfiles ya creados. El nuevo perfil ha sido insertado en el punto X=0 , Y=0", MsgBoxStyle.Exclamation, "SIGOPRAM")
        End If

        If System.Runtime.InteropServices.Marshal.IsComObject(cFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(cFeatCursor)

    End Sub


    Friend Sub CalculaVolumenes(lPerfilesT1 As List(Of cPerfilesT))

        'CALCULO VOLUMENES
        Dim lPerfilesTOrder As List(Of cPerfilesT) = (From w In lPerfilesT1 Order By w.PK Ascending).ToList

        ' Pairs each profile with the next one by PK. The first profile receives no volumes here,
        ' and the last one keeps its previous dPK.
        For i As Integer = 0 To lPerfilesTOrder.Count - 2
            Dim oPT_1 As cPerfilesT = lPerfilesTOrder(i)
            Dim oPT_2 As cPerfilesT = lPerfilesTOrder(i + 1)

            ' The distance to the next profile is stored on the earlier profile of the pair.
            Dim dPk As Double = oPT_2.PK - oPT_1.PK
            oPT_1.dPK = dPk

            ' Materials come from the earlier profile only; layers of a material found only in the
            ' later profile keep their previous volumes.
            Dim lmateriales As List(Of String) = (From w In oPT_1.oSecTipo.lCamadas Select w.IDMaterial).Distinct.ToList


            For Each IDMaterial As String In lmateriales
                Dim volumen, S1, S2 As Double

                Dim olCamada1 As List(Of cCamada) = oPT_1.oSecTipo.lCamadas.FindAll(Function(w As cCamada) w.IDMaterial = IDMaterial)
                Dim olCamada2 As List(Of cCamada) = oPT_2.oSecTipo.lCamadas.FindAll(Function(w As cCamada) w.IDMaterial = IDMaterial)


                'EXCAVACION
                S1 = olCamada1.Sum(Function(w As cCamada) w.SExcavacion)
                ' FindAll returns an empty list, not Nothing, when nothing matches, so S2 is
                ' always a sum and may be 0.
                If Not olCamada2 Is Nothing Then
                    S2 = olCamada2.Sum(Function(w As cCamada) w.SExcavacion)
                Else
                    S2 = 0
                End If
                ' Average end area method: with dPk 20, S1 3 and S2 5 the interval volume is 80.
                volumen = dPk * ((S1 + S2) / 2)

                Dim vOr1, vOr1plus2 As Double
                ' The running total from the origin is the earlier profile's origin totals for
                ' this material plus this interval.
                vOr1 = olCamada1.Sum(Function(w As cCamada) w.VolExcavacionOrigen)
                vOr1plus2 = vOr1 + volumen
                For Each oCamada As cCamada In olCamada2
                    ' The interval volume is split among the later profile's layers by their share
                    ' of S2. With surfaces 2 and 3 and volumen 80 they get 32 and 48; with vOr1
                    ' 100 their origin totals are 72 and 108. When S2 is 0 the Double division
                    ' yields NaN rather than an error.
                    oCamada.VolExcavacion = volumen * oCamada.SExcavacion / S2
                    ' For the first pair, the origin total is the interval volume alone, whatever
                    ' the first profile held.
                    If i = 0 Then
                        oCamada.VolExcavacionOrigen = oCamada.VolExcavacion
                    Else
                        oCamada.VolExcavacionOrigen = vOr1plus2 * oCamada.SExcavacion / S2
                    End If

                Next



                'RELLENO
                S1 = olCamada1.Sum(Function(w As cCamada) w.SRelleno)
                ' Fill repeats the excavation steps using SRelleno and the fill volume fields.
                If Not olCamada2 Is Nothing Then
                    S2 = olCamada2.Sum(Function(w As cCamada) w.SRelleno)
                Else
                    S2 = 0
                End If
                volumen = dPk * ((S1 + S2) / 2)

                vOr1 = olCamada1.Sum(Function(w As cCamada) w.VolRellenoOrigen)
                vOr1plus2 = vOr1 + volumen
                For Each oCamada As cCamada In olCamada2
                    oCamada.VolRelleno = volumen * oCamada.SRelleno / S2
                    If i = 0 Then
                        oCamada.VolRellenoOrigen = oCamada.VolRelleno
                    Else
                        oCamada.VolRellenoOrigen = vOr1plus2 * oCamada.SRelleno / S2
                    End If

                Next


            Next


        Next


    End Sub

    Friend Function ComputePkList(dPK As Integer) As List(Of Double)
        Dim lPkList As New List(Of Double)
        ' Int floors the maximum PK before stepping.
        Dim maxPk As Double = Int(dMaxPK)
        Dim lastPk As Integer
        Dim nPerfiles As Integer = CInt((maxPk - pkIniramal) / dPK)
        For j As Double = pkIniramal To maxPk Step dPK
            lPkList.Add(j)
            lastPk = CInt(j)
        Next
        ' lastPk is compared with the unfloored dMaxPK. With pkIniramal 0, dPK 20 and dMaxPK 105.7
        ' the list is 0, 20 … 100, 105. With dMaxPK 100 nothing is appended. With 100.4 a second
        ' 100 is appended, and GetPKList's HashSet removes it.
        If Not lastPk = dMaxPK Then
            lPkList.Add(maxPk)
        End If
        Return lPkList
    End Function

    ' Modula el Perfil Transversal en función del pk 
    Friend Function CalculaPerfilTransversal(lSecTipo As List(Of cTab_SeccionesTipo), aPK As Double, bAddTickToMap As Boolean,
                                            AddToFeatureClass As Boolean, FEscala As Double) As cPerfilesT
        ' v4-4 aI_115 Ampliamos con FEscala para poder escalar el perfil transversal en Acad

        ' Crea Linea con caracteristicas de terreno real (Linea terreno real según constructiblidad )
        ' Modula seccion de dimension y profundidad requerida a traves de la seccion tipo entrada
        ' Inserta modulación en dibujo existente 
        ' Ordena la posicion del perfil transversal con el perfil longitudinal (x + PK, y + PKY)

        ' Creamos instancia de la clase perfil transversal
        Dim oPerfil_T As New cPerfilesT()

        'Linea con caracteristicas de terreno natural
        Dim iZProf As Double
        Dim iZBase1 As Double

        ' calcula Z terreno conocido pk pasado y Z tuberia


        Dim oAVTuberia As cArcosVertices = GetMapPointFromPerfilPK(lTuberiaAV, aPK)

        ' Pipe Z at the PK, taken from the pipe vertices.
        Dim dZTubo As Double = oAVTuberia.Z  ' Precarga con z tubo

        ' Ground Z interpolated from the terrain vertices; it is -9999 when the PK lies outside
        ' them.
        Dim dZTerreno As Double = InterpolaZporPK(lMDTVertices, aPK)  ' Precarga con Z terreno convencional


        ' Depth of the pipe below the ground, kept so it can be reapplied in the profile's own
        ' vertical frame.
        Dim dZBaseTerreno As Double = dZTerreno - dZTubo  ' Precarga con Z basecama terreno convencional

        Dim oAV As cArcosVertices
        oAV = GetMapPointFromPerfilPK(lMDTVertices, aPK)

        ' The arc comes from the terrain point's IDArc. Without an arc, or with ID_Seccion -1, the
        ' returned profile has none of the fields below set.
        Dim oArco As cArcos = oProjecte.GetArco2(oAV.IDArc) ' buscamos arco asociado al punto de tuberia
        Debug.Assert(oArco IsNot Nothing, "No hay arco de buscar id_tubo")

        If oArco IsNot Nothing Then

            Dim id_seccion As Integer = oArco.ID_Seccion
            ' obtenemos la seccion asongnada en el arco de la tuberia, 
            'para situar la alineacion del perfil       


            If Not id_seccion = -1 Then

                oPerfil_T.oAVPerfilLong = oAV
                oPerfil_T.oAVPlanta = oProjecte.GetPointFromRamalPK(oArco.lVertices, aPK)
                oPerfil_T.oAVPlanta.oArco = oArco

                ' Creamos una instancia de la clase por seccion tipo
                oPerfil_T.oSecTipo = New cTab_SeccionesTipo(lSecTipo.Find(Function(w As cTab_SeccionesTipo) w.ID = id_seccion))
                ' ProfTotal and the pipe diameter are set on the new cTab_SeccionesTipo built from
                ' the matching list entry, not on the list entry itself.
                oPerfil_T.oSecTipo.ProfTotal = 10
                oPerfil_T.oSecTipo.DExt_mm = oArco.TUB_DExt  ' asignamos el tipo de tuberia

                With oPerfil_T
                    .IDRamal = Me.RamalID
                    .Ramal = Me.NomRamal
                    .PK = aPK
                    .Red = Me.oProjecte.sRED
                    .oMDT = Me.oMDT
                End With

                oPerfil_T.GetLineaTerrenoReal(False)

                ' generamos una nueva linea desde un punto situado a cota cero en la linea inicial, respecto al ZBaseTuberia
                Dim iZero As Object = oPerfil_T.lLineaTerrenoPts(4).Y  ' ok Z=0

                Dim hterreno As Double = dZTerreno - iZero  ' Altura respecto punto a cota cero
                ' Example: ground 105 and pipe 102 give a depth of 3. With iZero 10 the pipe moves
                ' to 7, BaseCama 0.2 puts the trench base at 6.8, and the trench depth iZProf is
                ' 3.2.
                dZTubo = iZero - dZBaseTerreno ' calculamos Z tubo desplazando el valor de la tuberia  

                iZBase1 = dZTubo - oPerfil_T.oSecTipo.BaseCama  ' Calculamos cota basecama ener los dos terrenos, la A y B
                iZProf = iZero - iZBase1

                ' Profundidad de la zanja 
                oPerfil_T.ZBaseZanja = iZBase1  ' guardamos basezanja

                oPerfil_T.ZMDTCentro = iZero     '  guardamos la z del punto central en la altura de la cota inicial


                ' The section is sized from the pipe diameter, the trench depth and the base
                ' height derived above.
                oPerfil_T.oSecTipo.CalcularSecTipo(oPerfil_T.oSecTipo, oPerfil_T.oSecTipo.DExt_mm, iZProf, iZBase1)

                ' el punto con cota cero
                oPerfil_T.ZBaseZanja = iZBase1
                oPerfil_T.HZanja = iZProf

                oPerfil_T.CalculaCamadaTVReal()

                ' colocamos en la identidad del grafico los atributos del perfil
                oPerfil_T.Titulo = "Ramal " & oPerfil_T.Ramal & "  Pk: " & aPK & "   Tuberia: " & oPerfil_T.oAVPlanta.oArco.TUB_Material

                'Guardamos valores OffsetX, OffsetY. Para ubicar el perfil transversal
                oPerfil_T.AnchorPerfilX = aPK - Me.pkIniramal
                ' Anchor for the SobrePerfilLongitudinal layout. X is the PK measured from the
                ' branch start; Y is the pipe's plotted height less BaseCama, scaled by
                ' OffsetYZFactor.
                oPerfil_T.AnchorPerfilY = ((oAVTuberia.OffsetYZ + oAVTuberia.Z) - oPerfil_T.oSecTipo.BaseCama) * oAVTuberia.OffsetYZFactor

                ' The plan anchor uses the terrain point's map coordinates, for the SobrePlanta
                ' layout.
                oPerfil_T.AnchorPlantaX = oAV.X
                oPerfil_T.AnchorPlantaY = oAV.Y


                ' creamos una nueva geometria para cada capa
                If AddToFeatureClass Then
                    ' Geometries are created at origin (0,0) and scaled by FEscala;
                    ' GuardaPerfilesTrans later moves them by the layout offset.
                    oPerfil_T.CreaGeometriasCamadas(0, 0, FEscala)
                End If

            End If

        End If

        Return oPerfil_T


    End Function

    ' Interpola Z desde Z a otro mediante un pk 
    Public Function InterpolaZporPK(ByVal lpervilAV As List(Of cArcosVertices), aPK As Double) As Double
        ' Inedxa el pk y se desplaza restando entre el gradiente los dos puntos por el offset del pk

        For i1 As Integer = 0 To lpervilAV.Count - 2
            ' Finds the first segment whose PK range, rounded to 3 decimals, contains aPK.
            ' Rounding lets a PK just past a vertex still match, and at a shared vertex the
            ' earlier segment wins.
            Dim oAVi1 As cArcosVertices = lpervilAV.Item(i1)
            Dim oAVi2 As cArcosVertices = lpervilAV.Item(i1 + 1)

            If Math.Round(oAVi1.pkIn, 3) <= Math.Round(aPK, 3) And Math.Round(oAVi2.pkIn, 3) >= Math.Round(aPK, 3) Then

                'dims gradiente 
                Dim ii As Integer = i1
                Dim zres As Double
                Dim deltaPk As Double = oAVi2.pkIn - oAVi1.pkIn
                Dim deltaZ As Double = oAVi2.Z - oAVi1.Z
                Dim gradient As Double = deltaZ / deltaPk

                ' Example: vertices at PK 100 with Z 50 and PK 120 with Z 54, and aPK 105, give a
                ' gradient of 0.2 and a Z of 51.
                zres = oAVi1.Z + ((aPK - oAVi1.pkIn) * gradient)
                Return zres

            End If

        Next

        ' Returned when no segment matches, including lists with fewer than two vertices.
        Return -9999
    End Function

End Class
