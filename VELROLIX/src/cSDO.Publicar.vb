' Builds and drops batch scripts that run ArcGIS Pro Python tools to publish, compare or logically
' delete SDO data for the work codes found in the Ejes_ZM layer. It also copies the Publicar flag
' from Estaciones_SDO onto the as-built layers that reference each station. The publish and
' compare methods work the same way: they collect distinct Clave_obra values from
' createList_SDO_EjesZM into an OR filter, append one propy.bat call per step, write the .bat file
' and open its folder in Explorer. Nothing is uploaded here; the user runs the script. Text
' comparison makes sModo and the "True" flag checks case-insensitive.
Option Compare Text
Imports System.Text
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Newtonsoft.Json
Imports System.Net.Http
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.Security.Cryptography
Imports ESRI.ArcGIS.Carto
Imports RestSharp
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Framework
Imports System.Diagnostics.Eventing.Reader
Imports System.Management
Imports ESRI.ArcGIS.SystemUI
Partial Public Class cSDO


#Region "SDO-ASBUILT"

    Sub PublicarSDO(sModo As String)
        ' Refreshes the shared lEjesZM list. Duplicate work codes are collapsed in first-seen
        ' order, and that order gives the menu numbers.
        lEjesZM = createList_SDO_EjesZM()
        Dim red As String = Me.Red
        Dim oEjePto As cSDO_Ejes_ZM
        Dim lClavesObra As List(Of String) = New List(Of String)
        For Each oEjePto In lEjesZM
            If Not lClavesObra.Contains(oEjePto.Clave_obra) Then
                lClavesObra.Add(oEjePto.Clave_obra)
            End If
        Next

        Dim Claves_Obra_user As String
        Dim ClaveObra As String
        Dim clave_obra_actualizar As String
        Dim iSelecOpcion As Integer

        If lClavesObra.Count = 0 Then
            MsgBox("Informe Capa Ejes_ZM", vbExclamation, "SIGOPRAM")
            Exit Sub
        End If
        Dim iLinea As Integer = 1
        For Each clave_obra_actualizar In lClavesObra
            ' Each code adds a trailing " OR ", which is stripped later. The menu text numbers
            ' codes from 1 so the typed choice maps to index choice-1.
            Claves_Obra_user = Claves_Obra_user & "Clave_obra='" & clave_obra_actualizar & "' OR "
            ClaveObra = ClaveObra & iLinea & " - " & clave_obra_actualizar & vbCrLf
            iLinea = iLinea + 1
        Next
        iSelecOpcion = 1
        If lClavesObra.Count > 1 Then
            ' Only asked when there are several codes; with one code the choice stays 1. Cancel
            ' or a text that is no number gives 0.
            iSelecOpcion = Val(InputBox("Indique la clave_obra a subir: " & vbCrLf & ClaveObra, "SIGOPRAM-SDO", 1))

        End If
        If iSelecOpcion > 0 And iSelecOpcion <= lClavesObra.Count Then
            ' Only the chosen code feeds the delete query. The upload filter Claves_Obra_user
            ' still covers every code in the layer.
            clave_obra_actualizar = lClavesObra.Item(iSelecOpcion - 1)

        Else
            MsgBox("Selección incorrecta", vbExclamation, "SIGOPRAM")
            Exit Sub
        End If

        ' Removes the last 4 characters, the trailing " OR ". For codes A and B the result is
        ' "Clave_obra='A' OR Clave_obra='B'".
        Claves_Obra_user = Mid(Claves_Obra_user, 1, Len(Claves_Obra_user) - 4)
        Dim workspace As IWorkspace = oSDOFWS
        Dim sbScript As StringBuilder = New StringBuilder
        ' Flags are the strings "True"/"False" because they are pasted straight into the batch
        ' command line as script arguments.
        Dim sBorrarEjes As String = "False"
        Dim sBorrarParcelas As String = "False"
        Dim sBorraHidrantes As String = "False"
        Dim sBorrarPPIs As String = "False"
        Dim sBorrarAsBuilt As String = "False"
        Dim bPublicarPPIs As String = "False"
        Dim cSDO_Version As Integer

        cSDO_Version = "1"

        Dim oRes As DialogResult = MessageBox.Show("Desea borrar las capas de CONTEXTO EJES, PKs y Tramos de tuberia al SDO? Son capas comuns a todos los SDOs (PPIs y As-Built)", "SIGOPRAM_SDO", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
        If oRes = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub

        ElseIf oRes = vbYes Then
            sBorrarEjes = "True"
        End If

        Dim oRes2 As DialogResult = vbNo

        If oRes2 = DialogResult.Cancel Then
            Exit Sub

        ElseIf oRes2 = DialogResult.Yes Then
            sBorrarParcelas = "True"

        End If

            ' Any sModo other than "AB" or "PPI" skips both blocks, so only the context and
            ' grouping steps are written.
            If sModo = "AB" Then
                Dim oResBorra As DialogResult = MessageBox.Show("Desea BORRAR el contenido de las capas operativas al SDO-AsBuilt? Se hará BORRADO LÓGICO las capas Hidrantes, Tomas, Desagues, Ventosas, Seccionamientos y Genéricas al SDO-AsBuild", "SIGOPRAM_SDO", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If oResBorra = vbCancel Then Exit Sub
                If oResBorra = vbYes Then
                    sBorraHidrantes = "True"
                End If
                sBorrarAsBuilt = "True"
            ElseIf sModo = "PPI" Then
                ' Val turns a non-numeric entry into 0. Any value other than 1 or 2 writes no
                ' delete call below, and the PPI upload then takes the SDOv2 script through the
                ' Else branch.
                cSDO_Version = Val(InputBox("Entre version SDO. (1 o 2)", "SIGOPRAM", cSDO_Version))

                Dim oResBorra As DialogResult = MessageBox.Show("Desea BORRAR los PPIs exsitent al SDO? Se hará BORRADO LÓGICO de los PPIs existentes en la Web.", "SIGOPRAM_SDO", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If oResBorra = vbCancel Then Exit Sub
                If oResBorra = vbYes Then

                    sBorrarPPIs = "True"
                End If
                bPublicarPPIs = "True"
            End If
            Dim sWclauseBorrarExistente As String
            ' "1=2" matches no rows, so the delete script removes nothing by query unless a
            ' hydrant or PPI delete was chosen.
            sWclauseBorrarExistente = "1=2"
        If sBorraHidrantes = "True" Or sBorrarPPIs = "True" Then sWclauseBorrarExistente = DefinirQueryParaBorrarExistente(clave_obra_actualizar)

        sbScript.AppendLine("echo ========== Actualizando SDO ===============")
        sbScript.AppendLine("echo Argumentos True/False: 1-BorraEjes, 2-BorraParcelas, 3-BorraPPIs, 4-BorraAsBuilt")
        If cSDO_Version = 1 Then
            ' Arguments are the where clause, then the context, parcel, PPI and hydrant flags in
            ' that order. The SDOv2 variant takes the same list.
            sbScript.AppendLine("Call ""c:\Progra~1\ArcGIS\Pro\bin\Python\scripts\propy.bat "" """ & sPathSDOPyFolder & "\SDO_GeneralLogicDelete.py"" """ & sWclauseBorrarExistente & """ " & sBorrarEjes & " " & sBorrarParcelas & " " & sBorrarPPIs & " " & sBorraHidrantes)
        ElseIf cSDO_Version = 2 Then
            sbScript.AppendLine("Call ""c:\Progra~1\ArcGIS\Pro\bin\Python\scripts\propy.bat "" """ & sPathSDOPyFolder & "\SDO_GeneralLogicDelete_SDOv2.py"" """ & sWclauseBorrarExistente & """ " & sBorrarEjes & " " & sBorrarParcelas & " " & sBorrarPPIs & " " & sBorraHidrantes)
        End If
        sbScript.AppendLine("echo Espere...")
        If sBorrarEjes = "True" Then
            ' Context layers are uploaded only after they were chosen for deletion, so the delete
            ' line above always comes first in the script.
            sbScript.AppendLine("Call ""c:\Progra~1\ArcGIS\Pro\bin\Python\scripts\propy.bat "" """ & sPathSDOPyFolder & "\Contexto_Upload.py"" """ & sPathSDOgdb & """ """ & Claves_Obra_user & """")
            sbScript.AppendLine("echo Espere...")
        End If
        If sBorrarParcelas = "True" Then
            sbScript.AppendLine("Call ""c:\Progra~1\ArcGIS\Pro\bin\Python\scripts\propy.bat "" """ & sPathSDOPyFolder & "\ContextoParcelas_Upload.py"" """ & sPathSDOgdb & """ """ & Claves_Obra_user & """")
            sbScript.AppendLine("echo Espere...")
        Else
            ' When parcels are not re-uploaded, this grouping update runs in their place.
            sbScript.AppendLine("Call ""c:\Progra~1\ArcGIS\Pro\bin\Python\scripts\propy.bat "" """ & sPathSDOPyFolder & "\ActualizarAgrupacionesExplotaciones.py"" """ & Claves_Obra_user & """")
            sbScript.AppendLine("echo Espere...")
        End If

        If sBorrarAsBuilt = "True" Then
            sbScript.AppendLine("Call ""c:\Progra~1\ArcGIS\Pro\bin\Python\scripts\propy.bat "" """ & sPathSDOPyFolder & "\SDO_Upload_AsBuiltV2.py"" """ & sPathSDOgdb & """  """ & Claves_Obra_user & """")
        End If

        If bPublicarPPIs = "True" Then
            If cSDO_Version = 1 Then
                ' The PPI filter wraps the OR list in parentheses so "Publicar='SI' and" applies
                ' to every work code, not just the first.
                sbScript.AppendLine("Call ""c:\Progra~1\ArcGIS\Pro\bin\Python\scripts\propy.bat "" """ & sPathSDOPyFolder & "\SDO_UpLoad_PPI.py"" """ & sPathSDOgdb & """ ""Publicar='SI' and (" & Claves_Obra_user & ")""")
            Else
                sbScript.AppendLine("Call ""c:\Progra~1\ArcGIS\Pro\bin\Python\scripts\propy.bat "" """ & sPathSDOPyFolder & "\SDO_UpLoad_PPI_SDOv2.py"" """ & sPathSDOgdb & """ ""Publicar='SI' and (" & Claves_Obra_user & ")""")
            End If
        End If

        sbScript.AppendLine("echo Todo el proceso ha llegado al final!")
        ' Keeps the console window open at the end so the user can read the output.
        sbScript.AppendLine("pause 9999")
        Dim oFs As System.IO.FileStream
        ' File.Create makes or truncates the file and needs the Publicar_SDO folder to exist. The
        ' stream is closed at once so WriteLineInFile can open the same path.
        oFs = System.IO.File.Create(sPathSDOGeoFolder & "\py\Publicar_SDO\PublicarSDO.bat")
        oFs.Close()
        WriteLineInFile(sPathSDOGeoFolder & "\py\Publicar_SDO\PublicarSDO.bat", sbScript.ToString, "ASCII")
        ' Only opens the folder. The user has to start PublicarSDO.bat by hand.
        Process.Start("explorer.exe", sPathSDOGeoFolder & "\py\Publicar_SDO")
    End Sub

    ''' <summary>
    ''' Deletes only the files directly inside the folder, not subfolders. Does nothing if the
    ''' folder does not exist. The parameter has no declared type, so any value that converts to a
    ''' path is accepted.
    ''' </summary>
    Sub borrarContenidoCarpeta(carpeta)
        'Borrar archivos de la carpeta:
        If System.IO.Directory.Exists(carpeta) Then
            Dim files() As String = System.IO.Directory.GetFiles(carpeta)

            For Each file As String In files
                System.IO.File.Delete(file)
                Console.WriteLine(String.Format("Archivo {0} eliminado", file))

            Next

        End If
    End Sub
    ''' <summary>
    ''' Writes CompararSDO.bat to compare the remote SDO with the local geodatabase for every work
    ''' code in Ejes_ZM. With moverGeo set, it also passes "True" and the distance dMax to the
    ''' compare script and then refreshes groupings.
    ''' </summary>
    Sub CompararSDOAsBuild(Optional moverGeo As Boolean = False, Optional dMax As Double = 20)
        lEjesZM = createList_SDO_EjesZM()
        Dim oEjePto As cSDO_Ejes_ZM
        Dim lClavesObra As List(Of String) = New List(Of String)
        For Each oEjePto In lEjesZM
            If Not lClavesObra.Contains(oEjePto.Clave_obra) Then
                lClavesObra.Add(oEjePto.Clave_obra)
            End If
        Next

        Dim Claves_Obra_user As String
        Dim workspace As IWorkspace
        Dim clave_obra As String

        If lClavesObra.Count = 0 Then
            MsgBox("Informe Capa Ejes_ZM", vbExclamation, "SIGOPRAM")
            Exit Sub
        End If
        ' Unlike PublicarSDO, there is no menu here: all distinct codes go into the filter.
        Claves_Obra_user = ""
        For Each clave_obra In lClavesObra
            Claves_Obra_user = Claves_Obra_user & "Clave_obra='" & clave_obra & "' OR "
        Next

        Claves_Obra_user = Mid(Claves_Obra_user, 1, Len(Claves_Obra_user) - 4)
        workspace = oSDOFWS

        Dim sbScript As StringBuilder = New StringBuilder
        sbScript.AppendLine("echo ========== Comparando SDO remoto con local ===============")
        If Not moverGeo Then
            sbScript.AppendLine("Call ""c:\Progra~1\ArcGIS\Pro\bin\Python\scripts\propy.bat "" """ & sPathSDOPyFolder & "\SDO_ComparaSDOLocal.py"" """ & sPathSDOgdb & """  """ & Claves_Obra_user & """")
        Else
            ' dMax is converted to text with the current culture, so a value such as 2.5 may be
            ' written with a comma under a Spanish locale.
            sbScript.AppendLine("Call ""c:\Progra~1\ArcGIS\Pro\bin\Python\scripts\propy.bat "" """ & sPathSDOPyFolder & "\SDO_ComparaSDOLocal.py"" """ & sPathSDOgdb & """  """ & Claves_Obra_user & """ ""True""  """ & dMax & """")
            sbScript.AppendLine("Call ""c:\Progra~1\ArcGIS\Pro\bin\Python\scripts\propy.bat "" """ & sPathSDOPyFolder & "\ActualizarAgrupacionesExplotaciones.py"" """ & Claves_Obra_user & """")
        End If
        sbScript.AppendLine("echo Todo el proceso ha llegado al final!")
        sbScript.AppendLine("pause 9999")

        ' The Actualizar_SDO folder is created when it is missing, so File.Create below can
        ' succeed.
        If Not System.IO.Directory.Exists(sPathSDOGeoFolder & "\py\Actualizar_SDO") Then
            System.IO.Directory.CreateDirectory(sPathSDOGeoFolder & "\py\Actualizar_SDO")
        End If

        Dim oFs As System.IO.FileStream
        oFs = System.IO.File.Create(sPathSDOGeoFolder & "\py\Actualizar_SDO\CompararSDO.bat")
        oFs.Close()
        WriteLineInFile(sPathSDOGeoFolder & "\py\Actualizar_SDO\CompararSDO.bat", sbScript.ToString, "ASCII")
        Process.Start("explorer.exe", sPathSDOGeoFolder & "\py\Actualizar_SDO")
    End Sub

#Region "Publicar_PPIs_VersionAsBuit"


    ''' <summary>
    ''' Copies the Publicar value row by row with cursors. For each target layer it scans every
    ''' station again and updates the matching rows one at a time.
    ''' </summary>
    Public Sub Actualiza_AsBuit_Publicar_from_Estaciones3()
        Dim sAsBuiltLayer_Estaciones As String = "Estaciones_SDO"
        Dim sAsBuiltLayerList() As String = {"Ventosas_SDO", "Desagues_SDO", "Seccionamientos_SDO", "Genericas_SDO"}
        Dim sCampo As String = "Publicar"

        Try
            ' Abrir el espacio de trabajo de la geodatabase
            Dim geodatabase As IFeatureWorkspace = Me.oSDOFWS

            ' Abrir la primera capa de entidades
            Dim featureClass1 As IFeatureClass = geodatabase.OpenFeatureClass(sAsBuiltLayer_Estaciones)

            ' Y abrir la segunda capa de entidades
            For Each oAsBuiltLayer In sAsBuiltLayerList
                ' Each target layer gets a new station cursor, because the previous one was used
                ' up by the inner loop.
                Dim featureClass2 As IFeatureClass = geodatabase.OpenFeatureClass(oAsBuiltLayer)
                Dim featureCursor1 As IFeatureCursor = featureClass1.Search(Nothing, False)
                Dim feature1 As IFeature = featureCursor1.NextFeature()

                ' Recorrer la primera capa de entidades
                While feature1 IsNot Nothing
                    ' Obtener el valor del campo ID en la primera capa
                    Dim id As Object = feature1.Value(feature1.Fields.FindField("id"))

                    ' Crear un objeto QueryFilter para buscar en la segunda capa
                    Dim queryFilter As IQueryFilter = New QueryFilterClass()
                    ' id is appended without quotes, so IDEstacion is treated as numeric. Doubling
                    ' single quotes in Red keeps the value inside the SQL literal. The red filter
                    ' applies to the target layer's rows.
                    queryFilter.WhereClause = "IDEstacion = " & id & " AND red = '" & Replace(Me.Red, "'", "''") & "'"

                    ' Buscar las entidades correspondientes en la segunda capa
                    Dim featureCursor2 As IFeatureCursor = featureClass2.Search(queryFilter, False)
                    Dim feature2 As IFeature = featureCursor2.NextFeature()

                    ' Actualizar el valor del campo Publicar en la segunda capa
                    While feature2 IsNot Nothing
                        ' FindField returns -1 for a missing field, which makes Value throw. The
                        ' Catch then stops work on all remaining layers.
                        feature2.Value(feature2.Fields.FindField(sCampo)) = feature1.Value(feature1.Fields.FindField(sCampo))
                        ' Store writes each row as soon as it changes. Rows updated before an
                        ' exception stay written.
                        feature2.Store()
                        feature2 = featureCursor2.NextFeature()
                    End While

                    ' Continuar con la siguiente entidad en la primera capa
                    feature1 = featureCursor1.NextFeature()
                End While
            Next

            Console.WriteLine("Actualización completada.")
        Catch ex As Exception
            Console.WriteLine("Error: " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Does the same copy as the cursor version, with one set-based UPDATE per layer run through
    ''' ExecuteSQL. Here the red filter is on Estaciones_SDO, not on the target layer.
    ''' </summary>
    Public Sub Actualiza_AsBuit_Publicar_from_Estaciones()
        Dim sAsBuiltLayer_Estaciones As String = "Estaciones_SDO"
        Dim sAsBuiltLayerList() As String = {"Ventosas_SDO", "Desagues_SDO", "Seccionamientos_SDO", "Genericas_SDO"}
        Dim sCampo As String = "Publicar"

        Try
            ' Abrir el espacio de trabajo de la geodatabase
            Dim geodatabase As IFeatureWorkspace = Me.oSDOFWS
            Dim wsp As IWorkspace = Me.oSDOFWS

            For Each oAsBuiltLayer In sAsBuiltLayerList
                ' Actualizar el valor del campo Publicar en la segunda capa
                Dim sSQL As String = "UPDATE " & oAsBuiltLayer & " INNER JOIN Estaciones_SDO ON " & oAsBuiltLayer & ".IDEstacion = Estaciones_SDO.id SET " & oAsBuiltLayer & ".publicar = Estaciones_SDO.publicar Where Estaciones_SDO.red='" & Replace(Me.Red, "'", "''") & "'"

                wsp.ExecuteSQL(sSQL)

            Next

            Console.WriteLine("Actualización completada.")
        Catch ex As Exception
            Console.WriteLine("Error: " & ex.Message)
        End Try

    End Sub

#End Region

#End Region
End Class
