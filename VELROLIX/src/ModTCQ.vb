' Rebuilds Tab_AvanceObra_tuberias in an Access database by splitting each stretch of
' Tab_AvanceObra at the material-change points returned by QRY_TCQ__AuxNodosCambiosMaterial,
' writing one row per sub-stretch with its pipe material and section id. It also copies a fixed
' list of saved query definitions from one Access database into another as views.
' SplitAvanceObraPorMaterial first rewrites the idramalglobal key in both source tables, then
' empties the target and processes the stretches one by one on a single shared connection. The two
' views it reads are among those that CargaQrysLogicaTCQ creates by pairing ObtenerConsultaSql
' with CrearVistaEnGeodatabasePersonal. ValorSeccion converts the section value for every insert,
' and Option Compare Text makes = string comparisons ignore case.
Option Compare Text

Imports ADODB
Imports System.Data.Odbc

Module ModTCQ
    ''' <summary>
    ''' Función que, apartir de las tablas Tab_AvanceObra y EJES_ZM plantea una tabla de Tab_AvanceObra_tuberias definitiva
    ''' (Sin Duplicados y con valores de Tub_US y sec_US correcto)
    ''' La tabla de tab_AvanceObra_tuberias se escribe en la misma base de datos especificada por parámetro
    ''' </summary>
    ''' <param name="db_path">Path de la base de datos donde se generará tab_avanceobra_tuberias</param>
    ''' <remarks></remarks>
    Public Sub SplitAvanceObraPorMaterial(ByVal db_path As String)
        Console.WriteLine("    Creando Tab_AvanceObraMaterial en " + db_path)
        Dim conn As New ADODB.Connection
        ' Every command below shares this Jet OLE DB connection. It is closed either by the setup
        ' Catch or by the Finally at the end.
        conn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & db_path)
        Dim rAvance As ADODB.Recordset
        ' The setup block needs its own handler because rAvance is not open yet. On failure it
        ' closes only the connection and rethrows, so the later Finally, which closes rAvance, is
        ' never reached.
        Try

        Dim command As New ADODB.Command
        command.ActiveConnection = conn
        ' Rebuilds the key from three columns joined by underscores, so clave_obra "A1", red "R"
        ' and idramal "7" give "A1_R_7". Both tables get the same format because each
        ' Tab_AvanceObra key is later matched against idramalGlobal in the views.
        command.CommandText = "UPDATE TAB_AvanceObra Set idramalglobal = clave_obra & '_' & red & '_' & idramal"
        command.Execute()
        command.CommandText = "UPDATE Ejes_ZM Set idramalglobal = clave_obra & '_' & red & '_' & idramal"
        command.Execute()

        Dim rConsulta_Avance, insertar_tuberia As New ADODB.Command
        rConsulta_Avance.ActiveConnection = conn

        insertar_tuberia.ActiveConnection = conn
        insertar_tuberia.CommandText = "INSERT INTO Tab_AvanceObra_tuberias (idramalGlobal, pkIni, pkFin, Estat, tub_material) VALUES (?, ?, ?, ?, ?)"
        
        Dim consulta_borrar_Tab_AvanceObra_Tuberias As New ADODB.Command
        consulta_borrar_Tab_AvanceObra_Tuberias.ActiveConnection = conn
        ' Empties the target first, so each run rebuilds the table instead of appending to the
        ' rows of an earlier run.
        consulta_borrar_Tab_AvanceObra_Tuberias.CommandText = "DELETE * FROM Tab_AvanceObra_tuberias"
        consulta_borrar_Tab_AvanceObra_Tuberias.Execute()

        ' Only the key, both chainages and Estat are read from each stretch. Everything else comes
        ' from the views.
        rConsulta_Avance.CommandText = "SELECT IDRamalGlobal, pkIni, pkFin, Estat FROM Tab_AvanceObra"
        rAvance = rConsulta_Avance.Execute()
        Catch
            conn.Close()
            Throw
        End Try

        Dim IDRamalGlbl As String
        Dim pkIni, pkFin As Double
        Dim Estat As String
        Try
            While Not rAvance.EOF
                IDRamalGlbl = rAvance.Fields("IDRamalGlobal").Value.ToString
                ' A stretch with either chainage null is skipped and writes no row at all.
                If IsDBNull(rAvance.Fields("pkIni").Value) OrElse IsDBNull(rAvance.Fields("pkFin").Value) Then
                    rAvance.MoveNext()
                    Continue While
                End If
                ' Rounding to three decimals sets both the BETWEEN bounds and the stored values,
                ' so 12.34567 becomes 12.346.
                pkIni = Math.Round(Convert.ToDouble(rAvance.Fields("pkIni").Value), 3)
                pkFin = Math.Round(Convert.ToDouble(rAvance.Fields("pkFin").Value), 3)
                Estat = rAvance.Fields("Estat").Value.ToString
                
                Dim claveobra, red, ramal As String
                ' A three-part key maps straight to red and ramal. Any other part count joins
                ' parts 1 and 2 back into red, so "A1_R_X_7" gives red "R_X" and ramal "7".
                Dim cadenaseparada() As String = IDRamalGlbl.Split(New Char() {"_"c})
                claveobra = cadenaseparada(0)
                If cadenaseparada.Length = 3 Then
                    red = cadenaseparada(1)
                    ramal = cadenaseparada(2)
                Else
                    red = cadenaseparada(1) + "_" + cadenaseparada(2)
                    ramal = cadenaseparada(3)
                End If
                Dim consulta_tub_material As New ADODB.Command
                consulta_tub_material.ActiveConnection = conn
                ' Returns the change points inside the stretch, inclusive at both ends and ordered
                ' by pk, so consecutive entries bound consecutive sub-stretches. The _US and _DS
                ' columns supply the values the loop below assigns before and after each point.
                consulta_tub_material.CommandText = "SELECT pk, Tub_US, Tub_DS, Sec_US, Sec_DS" & _
                " FROM QRY_TCQ__AuxNodosCambiosMaterial" & _
                " WHERE idramalGlobal = ? and pk BETWEEN ? AND ?" & _
                " ORDER BY pk"
                consulta_tub_material.Parameters.Append(consulta_tub_material.CreateParameter("idramalGlobal", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 255, IDRamalGlbl))
                consulta_tub_material.Parameters.Append(consulta_tub_material.CreateParameter("pkIni", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , pkIni))
                consulta_tub_material.Parameters.Append(consulta_tub_material.CreateParameter("pkFin", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , pkFin))
                Dim rTub_Material As ADODB.Recordset = consulta_tub_material.Execute
                Dim pks As New List(Of Double)
                Dim tub_us As New List(Of String)
                Dim tub_ds As New List(Of String)
                Dim sec_us As New List(Of String)
                Dim sec_ds As New List(Of String)
                ' These five lists are parallel and share the same index. A null field is stored
                ' as an empty string because DBNull.ToString returns one.
                While Not rTub_Material.EOF
                    pks.Add(rTub_Material.Fields("pk").Value)
                    tub_us.Add(rTub_Material.Fields("Tub_US").Value.ToString)
                    tub_ds.Add(rTub_Material.Fields("Tub_DS").Value.ToString)
                    sec_us.Add(rTub_Material.Fields("sec_US").Value.ToString)
                    sec_ds.Add(rTub_Material.Fields("sec_DS").Value.ToString)
                    rTub_Material.MoveNext()
                End While
                rTub_Material.Close()

                Dim consulta_cambios_material As New ADODB.Command
                consulta_cambios_material.ActiveConnection = conn
                ' One insert command is reused for every output row, and each row reassigns only
                ' the parameters it needs. The rest keep their previous values, so the first row
                ' still has the stretch start in pkIni. id_Seccion starts at -1 and tub_material
                ' starts with no value.
                consulta_cambios_material.CommandText = "INSERT INTO Tab_AvanceObra_tuberias (idramalGlobal, pkIni, pkFin, Estat, tub_material, id_Seccion) VALUES (?, ?, ?, ?, ?,?)"
                consulta_cambios_material.Parameters.Append(consulta_cambios_material.CreateParameter("idramalGlobal", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 255, IDRamalGlbl))
                consulta_cambios_material.Parameters.Append(consulta_cambios_material.CreateParameter("pkIni", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , pkIni))
                consulta_cambios_material.Parameters.Append(consulta_cambios_material.CreateParameter("pkFin", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , pkFin))
                consulta_cambios_material.Parameters.Append(consulta_cambios_material.CreateParameter("Estat", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 255, Estat))
                consulta_cambios_material.Parameters.Append(consulta_cambios_material.CreateParameter("tub_material", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 255))
                consulta_cambios_material.Parameters.Append(consulta_cambios_material.CreateParameter("id_Seccion", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , -1))
                ' Example: with pkIni 0, pkFin 100 and points at 30 and 70, the rows are 0-30 with
                ' tub_us(0), 30-70 with tub_us(1) and 70-100 with tub_ds(1). A point exactly at
                ' pkIni gives a zero-length first row.
                If pks.Count > 0 Then 'existen cambios de material en ese rango
                    For indice As Integer = 0 To pks.Count - 1
                        ' The first row runs from the stretch start to the first change point and
                        ' takes that point's _US values.
                        If indice = 0 Then
                            consulta_cambios_material.Parameters("pkFin").Value = pks(indice)
                            consulta_cambios_material.Parameters("tub_material").Value = tub_us(indice)
                            consulta_cambios_material.Parameters("id_Seccion").Value = ValorSeccion(sec_us(indice))
                            consulta_cambios_material.Execute()
                        End If
                        ' The last point closes the stretch with its _DS values. With a single
                        ' point, index 0 runs both this block and the one above, giving two rows
                        ' split at that point. Every other point opens a row up to the next point,
                        ' using the next point's _US values.
                        If indice = pks.Count - 1 Then
                            consulta_cambios_material.Parameters("pkIni").Value = pks(indice)
                            consulta_cambios_material.Parameters("pkFin").Value = pkFin
                            consulta_cambios_material.Parameters("tub_material").Value = tub_ds(indice)
                            consulta_cambios_material.Parameters("id_Seccion").Value = ValorSeccion(sec_ds(indice))
                            consulta_cambios_material.Execute()
                        Else
                            consulta_cambios_material.Parameters("pkIni").Value = pks(indice)
                            consulta_cambios_material.Parameters("pkFin").Value = pks(indice + 1)
                            consulta_cambios_material.Parameters("tub_material").Value = tub_us(indice + 1)
                            consulta_cambios_material.Parameters("id_Seccion").Value = ValorSeccion(sec_us(indice + 1))
                            consulta_cambios_material.Execute()
                        End If
                    Next
                    pkIni = pks(0)
                    pkFin = pkFin
                Else 'No hay cambios en material, calculamos el Tub_US y pasamos a añadirlo
                    ' With no change point, the whole stretch becomes one row. Its material is
                    ' found by checking nodes inside the stretch first, then the nearest node
                    ' before it, then the nearest node after its start.
                    Dim consulta_SINCambios As New ADODB.Command
                    consulta_SINCambios.ActiveConnection = conn
                    ' There is no ORDER BY here, so when several nodes fall inside the stretch,
                    ' the first row the provider returns is the one used.
                    consulta_SINCambios.CommandText = "SELECT Tub_US, sec_us" & _
                " FROM QRY_TCQ__AuxNodos" & _
                " WHERE idramalGlobal = ? and pk BETWEEN ? AND ?"
                    consulta_SINCambios.Parameters.Append(consulta_SINCambios.CreateParameter("idramalGlobal", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 255, IDRamalGlbl))
                    consulta_SINCambios.Parameters.Append(consulta_SINCambios.CreateParameter("pkIni", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , pkIni))
                    consulta_SINCambios.Parameters.Append(consulta_SINCambios.CreateParameter("pkFin", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , pkFin))
                    Dim rSINCambios As ADODB.Recordset = consulta_SINCambios.Execute
                    Dim Tub_US_SINCambios As New List(Of String)
                    Dim Sec_US_SINCambios As New List(Of String)
                    While Not rSINCambios.EOF
                        Tub_US_SINCambios.Add(rSINCambios.Fields("Tub_US").Value.ToString)
                        Sec_US_SINCambios.Add(rSINCambios.Fields("sec_US").Value.ToString)
                        rSINCambios.MoveNext()
                    End While
                    rSINCambios.Close()
                    Dim Tub_US_SINCambios_def, Sec_US_SINCambios_def As String
                    If Tub_US_SINCambios.Count > 0 Then 'Ha encontrado al menos un tubo tal que entre su PKini y su PKFin incluyen los PKs del Ramal Global
                        Tub_US_SINCambios_def = Tub_US_SINCambios(0)
                        Sec_US_SINCambios_def = Sec_US_SINCambios(0)
                    Else 'No ha encontrado ningun tubo tal que entre su PKini y su PKFin incluyen los PKs del Ramal Global
                        Dim consulta_SINCambios_SinTub_US_antiguo As New ADODB.Command
                        consulta_SINCambios_SinTub_US_antiguo.ActiveConnection = conn
                        ' ORDER BY pk DESC puts the node closest before the stretch start in the
                        ' first row, and only that row is read.
                        consulta_SINCambios_SinTub_US_antiguo.CommandText = "SELECT Tub_US, sec_us" & _
                    " FROM QRY_TCQ__AuxNodos" & _
                    " WHERE idramalGlobal = ? and pk < ?" & _
                    " ORDER BY pk DESC"
                        consulta_SINCambios_SinTub_US_antiguo.Parameters.Append(consulta_SINCambios_SinTub_US_antiguo.CreateParameter("idramalGlobal", DataTypeEnum.adVarChar, _
                                                                                                                                 ParameterDirectionEnum.adParamInput, 255, IDRamalGlbl))
                        consulta_SINCambios_SinTub_US_antiguo.Parameters.Append(consulta_SINCambios_SinTub_US_antiguo.CreateParameter("pk", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , pkIni))
                        Dim rSINCambios_TubSecUS_antiguo As ADODB.Recordset = consulta_SINCambios_SinTub_US_antiguo.Execute
                        If rSINCambios_TubSecUS_antiguo.EOF Then 'No hay nada hacia atrás, intentamos buscar hacia delante
                            ' Empty values here are what trigger the forward search below.
                            Tub_US_SINCambios_def = ""
                            Sec_US_SINCambios_def = "-1"
                        Else
                            Tub_US_SINCambios_def = rSINCambios_TubSecUS_antiguo.Fields("Tub_US").Value.ToString
                            Sec_US_SINCambios_def = rSINCambios_TubSecUS_antiguo.Fields("Sec_US").Value.ToString
                        End If
                        rSINCambios_TubSecUS_antiguo.Close()
                    End If
                    ' The forward search runs when nothing was found before the stretch, and also
                    ' when the chosen node's Tub_US was empty or null. It searches after pkIni,
                    ' not pkFin, so nodes inside the stretch also qualify.
                    If Tub_US_SINCambios_def = "" Then
                        Dim consulta_SINCambios_SinTub_US_siguiente As New ADODB.Command
                        consulta_SINCambios_SinTub_US_siguiente.ActiveConnection = conn
                        consulta_SINCambios_SinTub_US_siguiente.CommandText = "SELECT Tub_US, sec_us" & _
                    " FROM QRY_TCQ__AuxNodos" & _
                    " WHERE idramalGlobal = ? and pk > ?" & _
                    " ORDER BY pk ASC"
                        consulta_SINCambios_SinTub_US_siguiente.Parameters.Append(consulta_SINCambios_SinTub_US_siguiente.CreateParameter("idramalGlobal", DataTypeEnum.adVarChar, _
                                                                                                                                 ParameterDirectionEnum.adParamInput, 255, IDRamalGlbl))
                        consulta_SINCambios_SinTub_US_siguiente.Parameters.Append(consulta_SINCambios_SinTub_US_siguiente.CreateParameter("pk", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , pkIni))
                        Dim rSINCambios_TubSecUS_siguiente As ADODB.Recordset = consulta_SINCambios_SinTub_US_siguiente.Execute
                        If rSINCambios_TubSecUS_siguiente.EOF Then 'No hay nada hacia delante, añadimos el tramo a la tabla Tab_AvanceObra_Tuberias con Tub_US = ""
                            ' If no node is found in either direction, the row is still written,
                            ' with an empty material and section -1.
                            Tub_US_SINCambios_def = ""
                            Sec_US_SINCambios_def = "-1"
                        Else
                            Tub_US_SINCambios_def = rSINCambios_TubSecUS_siguiente.Fields("Tub_US").Value.ToString
                            Sec_US_SINCambios_def = rSINCambios_TubSecUS_siguiente.Fields("Sec_US").Value.ToString
                        End If
                        rSINCambios_TubSecUS_siguiente.Close()
                    End If
                    ' The single row spans the whole rounded stretch, and Estat keeps the value
                    ' set when the command was built.
                    consulta_cambios_material.Parameters("pkIni").Value = pkIni
                    consulta_cambios_material.Parameters("pkFin").Value = pkFin
                    consulta_cambios_material.Parameters("tub_material").Value = Tub_US_SINCambios_def
                    consulta_cambios_material.Parameters("id_seccion").Value = ValorSeccion(Sec_US_SINCambios_def)
                    consulta_cambios_material.Execute()
                End If

                ' The cursor advances only here or at the skip above. Every path through the body
                ' reaches one of the two, so the loop always moves forward.
                rAvance.MoveNext()
            End While

            ' This message appears only after every stretch is processed. Any error goes to the
            ' Catch, which shows the message and stack trace and rethrows, and the Finally closes
            ' the recordset and connection in both cases.
            System.Windows.Forms.MessageBox.Show("Tabla de Tab_Avance_Obra_Tuberias creada correctamente!", "SIGOPRAM", MessageBoxButtons.OK)
            
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message & vbCrLf & ex.StackTrace)
            Throw
        Finally
            rAvance.Close()
            conn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' An empty string, including a null field read through ToString, becomes the integer -1 for
    ''' the adInteger id_Seccion parameter. Any other text, such as "12" or "-1", is passed as a
    ''' string for the provider to convert.
    ''' </summary>
    Private Function ValorSeccion(ByVal sec As String) As Object
        If sec = "" Then Return -1
        Return sec
    End Function
    Public Sub CrearVistaEnGeodatabasePersonal(ByVal GeoPath As String, ByVal nombreVista As String, ByVal consultaSQL As String)

        ' This uses the ODBC Access driver, not the Jet OLE DB provider used elsewhere in the
        ' module. The view name and query text are concatenated into the statement unchanged.
        Dim connectionString As String = "Driver={Microsoft Access Driver (*.mdb)};Dbq=" & GeoPath

        ' consulta a crear
        Dim nuevaConsulta As String = "CREATE VIEW " & nombreVista & " AS " & consultaSQL

        Using connection As New OdbcConnection(connectionString)
            Try
                ' abre la conexion a la base de datos
                connection.Open()

                ' Any existing object with the view's name is removed first. The empty Catch
                ' ignores failures such as the name not existing yet, so creation still goes
                ' ahead.
                Try
                    Dim dropCommand As New OdbcCommand("DROP TABLE " & nombreVista, connection)
                    dropCommand.ExecuteNonQuery()
                Catch
                Finally

                End Try

                ' The drop has already run, so if the view cannot be created, for instance because
                ' consultaSQL is Nothing, the object is left absent. That failure is shown below.
                Dim command As New OdbcCommand(nuevaConsulta, connection)
                command.ExecuteNonQuery()           'ejecuta la consulta

            Catch ex As Exception
                ' Errors are shown and then swallowed, not rethrown, so a caller creating several
                ' views moves on to the next one.
                MessageBox.Show("Error al crear la vista " & nombreVista & ": " & ex.Message)
            Finally
                ' cierra la conexión con la base de datos
                connection.Close()
            End Try
        End Using

    End Sub
    ''' <summary>
    ''' Returns the stored SQL of a saved query, or Nothing if the query is not found or an error
    ''' occurs.
    ''' </summary>
    Public Function ObtenerConsultaSql(ByVal baseDeDatos As String, ByVal vista As String) As String
        Dim consultaSql As String = Nothing
        Dim connectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & baseDeDatos

        Using connection As New OleDb.OleDbConnection(connectionString)
            Try
                connection.Open()
                ' The restriction array fills only the third slot, TABLE_NAME, so just the named
                ' view is returned, with catalog and schema left open.
                Dim schema As DataTable = connection.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Views, New Object() {Nothing, Nothing, vista})
                ' If no view matches, consultaSql stays Nothing, and the create call then fails
                ' and reports it.
                If schema.Rows.Count > 0 Then
                    Dim datos As DataRow = schema.Rows(0)
                    consultaSql = datos("VIEW_DEFINITION").ToString()
                End If
            Catch ex As Exception
                ' The error is shown and the function still returns, giving Nothing.
                MessageBox.Show("Error al obtener la consulta SQL: " & ex.Message)
            Finally
                connection.Close()
            End Try
        End Using

        Return consultaSql
    End Function

    Friend Sub CargaQrysLogicaTCQ()
        ' Definitions are read from geo.mdb under the DefSimul folder of the data path and created
        ' in the database at the geo path.
        Dim mdbDefSimul As String = g_oGlobals.sDatosPath + "/DefSimul/geo.mdb"
        Dim mdbPath As String = g_oGlobals.sGeoPath
        ' Each line copies one view from source to target. Because every create drops the name
        ' first, rerunning this replaces the views instead of failing on existing names.
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_IDNODE_NumArcoHijos", ObtenerConsultaSql(mdbDefSimul, "QRY_IDNODE_NumArcoHijos"))

        ' SplitAvanceObraPorMaterial reads this view when a stretch has no change point.
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ__AuxNodos", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ__AuxNodos"))

        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_Escomesa_FinalRamal", ObtenerConsultaSql(mdbDefSimul, "QRY_Escomesa_FinalRamal"))
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_Acometidas", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_Acometidas"))
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_Tuberies", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_Tuberies"))
        ' SplitAvanceObraPorMaterial reads this view as its source of change points.
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ__AuxNodosCambiosMaterial", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ__AuxNodosCambiosMaterial"))

        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_0MTerresBase1", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_0MTerresBase1"))
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_0MTerresBase2", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_0MTerresBase2"))
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_0MTerresBase2Agregadas", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_0MTerresBase2Agregadas"))
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_1_RetiradaTV", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_1_RetiradaTV"))
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_2_Excavacio_Rasa", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_2_Excavacio_Rasa"))
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_3_Reblert_2", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_3_Reblert_2"))
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_3_Reblert_Grava", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_3_Reblert_Grava"))
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_4_Reblert_20", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_4_Reblert_20"))
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_5_RestitucioTV", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_5_RestitucioTV"))

        ' This name was already created above, so this call drops it and rebuilds it from the same
        ' source definition. QRY_TCQ_Tuberies below is repeated the same way.
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_Acometidas", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_Acometidas"))

        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_Hidrants", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_Hidrants"))

        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_Terciaries", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_Terciaries"))
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_Tuberies", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_Tuberies"))
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_ZanjaPK_Reblert2", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_ZanjaPK_Reblert2"))
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_ZanjaPK_Reblert20", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_ZanjaPK_Reblert20"))
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_ZanjaPK_ReblertGrava", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_ZanjaPK_ReblertGrava"))
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_ZanjaPK_Tvegetal", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_ZanjaPK_Tvegetal"))
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_ZanjaPK_ZanjaTot", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_ZanjaPK_ZanjaTot"))
        CrearVistaEnGeodatabasePersonal(mdbPath, "QRY_TCQ_HidrantsV3", ObtenerConsultaSql(mdbDefSimul, "QRY_TCQ_HidrantsV3"))

    End Sub
End Module
