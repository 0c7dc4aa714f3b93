' Builds a report database for the current simulation and exports its reports as PDF files. The
' constructor works out every path from the globals: the template Reports.mdb in the DefSimul data
' folder, the simulation's own Reports.mdb and Geo.mdb, and a Report folder for the PDFs.
' UpdateReportTables can first replace the report database with the template, then drops a fixed
' set of tables from it and copies the same tables across from Geo.mdb. CreateDocument opens the
' report database in Access, writes seven named reports to PDF one after another, and can open
' each file through OpenDocument. The report command calls CopyDefSimulReports, then
' UpdateReportTables(False), then CreateDocument.
Imports ADODB
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Public Class cReporting

    Private Property oGlobals As cGlobals
    Private Property oProjecte As cProjecte
    ''' <summary>
    ''' Source database whose tables are copied into the report database.
    ''' </summary>
    Private Property sGeoDBpath As String
    ''' <summary>
    ''' Template report database that CopyDefSimulReports copies over the simulation's copy.
    ''' </summary>
    Private Property sReportsDefSimulPath As String
    ''' <summary>
    ''' Public so that callers can show the user where the report database was written.
    ''' </summary>
    Public Property sReportDBPath As String
    Public Property sPDFFileFolderPath As String

    Public Sub New(ByVal oGlobals As cGlobals, ByVal oprojecte As cProjecte)
        Me.oGlobals = oGlobals
        Me.oProjecte = oprojecte
        ' With a simulation folder S and a simulation name N, the report database is
        ' S\N\Reports.mdb, Geo.mdb sits in the same folder, and the PDFs go to S\N\Report.
        sReportsDefSimulPath = oGlobals.sDatosPath & "\DefSimul\Reports.mdb"
        sReportDBPath = oGlobals.sSimulPath & "\" & oGlobals.sSimulName & "\Reports.mdb"
        sGeoDBpath = oGlobals.sSimulPath & "\" & oGlobals.sSimulName & "\Geo.mdb"
        sPDFFileFolderPath = g_oGlobals.sSimulPath + "\" + g_oGlobals.sSimulName + "\Report"
        ' The folder is created here so that every OutputTo call in CreateDocument has an existing
        ' target folder.
        If Not FileFolderExists(sPDFFileFolderPath) Then
            System.IO.Directory.CreateDirectory(sPDFFileFolderPath)
        End If
    End Sub

    ''' <summary>
    ''' Copies Default Reports from DefSimul folder into the Current Simulation Folder
    ''' </summary>
    Public Sub CopyDefSimulReports()
        Try
            ' Overwrite is True, so any existing report database in the simulation folder is
            ' replaced by the template. Errors show only the stack trace and are not rethrown, so
            ' the caller carries on.
            File.Copy(Me.sReportsDefSimulPath, sReportDBPath, True)
        Catch ex As Exception
            MsgBox(ex.StackTrace, vbOKOnly, "SIGOPRAM")
        End Try
    End Sub

    ''' <summary>
    ''' Import tables from geodatabase into reports database
    ''' </summary>
    ''' <param name="CopiaReportsDBfromDefSimul">Copy reports database from DefSimul Folder</param>
    Public Sub UpdateReportTables(ByVal CopiaReportsDBfromDefSimul As Boolean)

        'Import Tables to Report Database
        Dim cnn As ADODB.Connection
        Try
            ' The report command passes False because it has already called CopyDefSimulReports
            ' itself.
            If CopiaReportsDBfromDefSimul Then
                CopyDefSimulReports()
            End If
            'List of tables to be references
            Dim sTabList As New List(Of String)
            'Tablas Parámetros
            sTabList.Add("Arcos")
            sTabList.Add("Hidrantes")
            sTabList.Add("Meta")
            sTabList.Add("MetaGeneral")
            sTabList.Add("Nodos")
            sTabList.Add("Nodos_Red")
            sTabList.Add("Parcelas")
            sTabList.Add("Patrones_reg")
            sTabList.Add("TAB_GS")
            sTabList.Add("Tab_NomFormulas")
            sTabList.Add("Tab_Ramals")
            sTabList.Add("Tab_TiposRed")
            sTabList.Add("Tab_Tuberias")
            sTabList.Add("Tomas_Lin")

            cnn = New ADODB.Connection
            cnn.Provider = "Microsoft.Jet.OLEDB.4.0;data Source = " & sReportDBPath
            cnn.Open()
            'Eliminar las tablas existentes
            For Each TabName As String In sTabList
                ' The drop has to come first because SELECT INTO creates its target table and
                ' fails if that table already exists. If any listed table is missing, Execute
                ' throws and control jumps to the Catch, so nothing is copied.
                cnn.Execute("DROP TABLE " & TabName, Reflection.Missing.Value)
            Next
            cnn.Close()
            ' FinalReleaseComObject frees the COM connection at once instead of leaving it to
            ' garbage collection, before the second connection starts writing to the report file.
            If Marshal.IsComObject(cnn) Then Marshal.FinalReleaseComObject(cnn)
            cnn = Nothing

            'Copiar las tablas de la geodatabase a la base de datos de Reporte
            cnn = New ADODB.Connection
            cnn.Provider = "Microsoft.Jet.OLEDB.4.0;data Source = " & sGeoDBpath
            cnn.Open()
            'Copiar las tablas existentes
            For Each TabName As String In sTabList
                ' The statement runs against Geo.mdb, and the IN clause creates a table of the
                ' same name inside the report database and fills it with every row.
                cnn.Execute("SELECT * INTO " & TabName & " IN '" & sReportDBPath & "' FROM " & TabName, Reflection.Missing.Value)
            Next
            cnn.Close()
            If Marshal.IsComObject(cnn) Then Marshal.FinalReleaseComObject(cnn)

        Catch ex As Exception
            ' The error is shown to the user and not rethrown, so the caller cannot tell whether
            ' the import succeeded.
            MsgBox("Error Importando tablas para informe" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "SIGOPRAM")
            If Not cnn Is Nothing Then
                cnn.Close()
                If Marshal.IsComObject(cnn) Then Marshal.FinalReleaseComObject(cnn)
            End If
        End Try


    End Sub
    ''' <summary>
    ''' Automates Access to export the reports. When bOpen is True, each PDF opens as soon as it is
    ''' written, before the next report is exported.
    ''' </summary>
    Public Sub CreateDocument(ByVal bOpen As Boolean)
        Dim myAccesApp As Access.Application = Nothing
        Try

            '
            ' Creating instance of the Class ApplicationClass
            '
            myAccesApp = New Access.ApplicationClass
            myAccesApp.OpenCurrentDatabase(Me.sReportDBPath)
            ' Turns off Access confirmation prompts so that the automated run does not stop to
            ' wait for input.
            myAccesApp.DoCmd.SetWarnings(False)

            '
            ' Acces Application Object created succesfully!
            '
            If Not myAccesApp Is Nothing Then
                'Exportar el Report General
                Dim sPDFFileName As String = "Report_General.pdf"
                ' Each export names a report that must exist in the report database. The first
                ' failure jumps to the Catch, so none of the later PDFs are written.
                myAccesApp.DoCmd.OutputTo(Access.AcOutputObjectType.acOutputReport, "REPORT GENERAL", ".pdf", sPDFFileFolderPath + "\" + sPDFFileName)
                If bOpen Then OpenDocument(sPDFFileFolderPath + "\" + sPDFFileName)

                'Datos Arcos
                sPDFFileName = "Datos_Arcos.pdf"
                myAccesApp.DoCmd.OutputTo(Access.AcOutputObjectType.acOutputReport, "QInf_Datos_Arcos", ".pdf", sPDFFileFolderPath + "\" + sPDFFileName)
                If bOpen Then OpenDocument(sPDFFileFolderPath + "\" + sPDFFileName)

                'Datos_Tuberias
                sPDFFileName = "Gama de Tuberias.pdf"
                myAccesApp.DoCmd.OutputTo(Access.AcOutputObjectType.acOutputReport, "QInf_GamaTuberias", ".pdf", sPDFFileFolderPath + "\" + sPDFFileName)
                If bOpen Then OpenDocument(sPDFFileFolderPath + "\" + sPDFFileName)

                'Hidrantes_Tomas group
                sPDFFileName = "Dimensionado Hidrantes.pdf"
                myAccesApp.DoCmd.OutputTo(Access.AcOutputObjectType.acOutputReport, "QInf_Hidrantes_Tomas", ".pdf", sPDFFileFolderPath + "\" + sPDFFileName)
                If bOpen Then OpenDocument(sPDFFileFolderPath + "\" + sPDFFileName)

                'Presion Arcos
                sPDFFileName = "Resultado Arcos.pdf"
                myAccesApp.DoCmd.OutputTo(Access.AcOutputObjectType.acOutputReport, "QInf_Resultados_Arcos", ".pdf", sPDFFileFolderPath + "\" + sPDFFileName)
                If bOpen Then OpenDocument(sPDFFileFolderPath + "\" + sPDFFileName)

                'Desglosado por ramal
                sPDFFileName = "Desglosado_Tuberias_Ramal.pdf"
                myAccesApp.DoCmd.OutputTo(Access.AcOutputObjectType.acOutputReport, "QINF_ResultadosRamalTuberias", ".pdf", sPDFFileFolderPath + "\" + sPDFFileName)
                If bOpen Then OpenDocument(sPDFFileFolderPath + "\" + sPDFFileName)

                'Desglosado por AÑO
                sPDFFileName = "Total_Tuberias.pdf"
                myAccesApp.DoCmd.OutputTo(Access.AcOutputObjectType.acOutputReport, "QINF_ResultadoTotalTuberias", ".pdf", sPDFFileFolderPath + "\" + sPDFFileName)
                If bOpen Then OpenDocument(sPDFFileFolderPath + "\" + sPDFFileName)

            End If

            '
            ' Close Acces Application
            '
            If Not myAccesApp Is Nothing Then
                myAccesApp.DoCmd.SetWarnings(False)
                myAccesApp.CloseCurrentDatabase()
                ' The argument 1 is acQuitSaveAll, so Access saves all open objects when it quits.
                myAccesApp.Quit(1)
                myAccesApp = Nothing
            End If

        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + ex.StackTrace)
            ' A failed export also quits Access, which closes the report database it holds.
            If Not myAccesApp Is Nothing Then myAccesApp.Quit(1)
        End Try
    End Sub
    ''' <summary>
    ''' The parameter has no type, so it is passed as Object. A missing file does nothing, and any
    ''' error from Process.Start is swallowed without a message.
    ''' </summary>
    Public Sub OpenDocument(ByVal sPDFFilePath)
        Try
            If System.IO.File.Exists(sPDFFilePath) Then
                Process.Start(sPDFFilePath)
            End If
        Catch ex As Exception
            'Error al abrir el documento, puede que esté abierto el documento
        End Try
    End Sub

End Class
