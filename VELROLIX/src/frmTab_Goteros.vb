Option Compare Text

Public Class frmTab_Goteros

    Private Sub frmTab_Goteros_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Clearing the shared reference lets the next opening create a new form. The main window
        ' is shown again once this one closes.
        theTab_GoterosForm.Dispose()
        g_App.Visible = True
        theTab_GoterosForm = Nothing
    End Sub

    ''' <summary>
    ''' A left double-click on the form opens the regional text dialog for this form.
    ''' </summary>
    Private Sub Form(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDoubleClick

        If e.Button = Windows.Forms.MouseButtons.Left Then

            Dim theForm As New FrmRegional
            theForm.m_FormName = Me.Name
            theForm.m_theForm = Me

            theForm.ShowDialog(g_oGlobalsArcGis.ArcMapOwner)
            theForm.Dispose()

        End If
    End Sub

    Private Sub frmTab_Goteros_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Cambiar la cadena internacional
        g_oRegional.UpdateControlText("", Me)
        ' Buscar los datos
        Dim theTab_GoterosList As List(Of cTab_Goteros)

        Dim theTab_GoterosClass As New cTab_Goteros(g_oGlobals.sConnString)

        theTab_GoterosList = theTab_GoterosClass.GetListOfTab_Goteros

        ' The list is already loaded, so the data class can be released before the grid is filled.
        theTab_GoterosClass.Dispose()
        ' Actualizar el DGrid
        FillDGrid(theTab_GoterosList)
    End Sub

    Public Sub ConfiGrid()
        With Me.DataGridView1
            .ColumnHeadersHeight = 60
            .AllowUserToAddRows = True
            .AllowUserToDeleteRows = True
            .AllowUserToResizeColumns = True
            .Columns.Item("OBJECTID").Visible = False
            .Columns.Item("Modelo").HeaderText = "Modelo"
            .Columns.Item("Modelo").Width = 200
            .Columns.Item("Autocompensante").HeaderText = "AutoCompensante"
            .Columns.Item("Autocompensante").Visible = False
            .Columns.Item("Qn").HeaderText = "Qn (l/h)"
            .Columns.Item("Qn").Width = 75
            .Columns.Item("Material").HeaderText = "Material"
            .Columns.Item("Dinterior").HeaderText = "Diam. Int (mm)"
            .Columns.Item("Dinterior").Width = 50
            .Columns.Item("Fabricante").HeaderText = "Fabricante"
            .Columns.Item("Ks").HeaderText = "Ks"
            .Columns.Item("Ks").Width = 50
            .Columns.Item("DN").HeaderText = "DN"
            .Columns.Item("DN").Width = 50
            .Columns.Item("PN").HeaderText = "Pres. Nominal (m)"
            .Columns.Item("PN").Width = 50
            .Columns.Item("PMin").HeaderText = "Pres. Min (m)"
            .Columns.Item("PMin").Width = 50
            .Columns.Item("PMax").HeaderText = "Pres. Max (m)"
            .Columns.Item("PMax").Width = 50
            .Columns.Item("C").HeaderText = "C"
            .Columns.Item("C").Visible = False
            .Columns.Item("EXP").HeaderText = "Exp"
            .Columns.Item("EXP").Visible = False
            .Columns.Item("ID").HeaderText = "ID"
            .Columns.Item("ID").Visible = False
            .Columns.Item("Rugosidad").HeaderText = "Rugosidad (mm)"
            .Columns.Item("C_HW").HeaderText = "Coef. H-W"
        End With
    End Sub

    Private Sub FillDGrid(lTabGoteros As List(Of cTab_Goteros))

        ' Creamos la tabla a mano, para ponerle acentos a las columnas
        Dim theData As New DataTable

        ' Montamos las columnas
        theData.Columns.Add("OBJECTID")
        theData.Columns.Add("ID")
        theData.Columns.Add("Fabricante")
        theData.Columns.Add("Modelo")
        theData.Columns.Add("Autocompensante")
        theData.Columns.Add("Qn")
        theData.Columns.Add("Material")
        theData.Columns.Add("Dinterior")
        theData.Columns.Add("Ks")
        theData.Columns.Add("DN")
        theData.Columns.Add("PN")
        theData.Columns.Add("PMin")
        theData.Columns.Add("PMax")
        theData.Columns.Add("C")
        theData.Columns.Add("EXP")
        theData.Columns.Add("Rugosidad")
        theData.Columns.Add("C_HW")
        Dim i As Integer = 0
        ' Ponemos la propiedad del GRID para que creee las filas
        Me.DataGridView1.AutoGenerateColumns = True
        For Each TabGoteros In lTabGoteros
            ' Creamos la fila
            Dim miRow As DataRow = theData.NewRow
            ' Le ponemos los valores a las celdas
            ' Datos de la tabla
            miRow("OBJECTID") = TabGoteros.OBJECTID
            miRow("Modelo") = TabGoteros.Modelo
            miRow("Autocompensante") = TabGoteros.Autocompensante
            miRow("Qn") = TabGoteros.QnLH
            miRow("Material") = TabGoteros.Material
            ' Inner diameter is stored in metres and shown in millimetres. SaveData's caller
            ' divides it by 1000 again.
            miRow("Dinterior") = TabGoteros.Dint * 1000
            miRow("Fabricante") = TabGoteros.Fabricante
            miRow("Ks") = TabGoteros.Ks
            miRow("DN") = TabGoteros.DN
            miRow("PN") = TabGoteros.PN
            miRow("PMin") = TabGoteros.PMin
            miRow("PMax") = TabGoteros.PMax
            miRow("C") = TabGoteros.C
            miRow("Exp") = TabGoteros.Exp
            miRow("ID") = TabGoteros.ID
            ' Roughness is also kept in metres and shown in millimetres.
            miRow("Rugosidad") = TabGoteros.Rugosidad * 1000
            miRow("C_HW") = TabGoteros.C_HW
            ' La añadimos a la tabla
            theData.Rows.Add(miRow)
        Next

        ' Ahora asignamos el origen de datos a la tabla
        Me.DataGridView1.DataSource = theData
        ' Configuramos el GRID
        ConfiGrid()

    End Sub

    ''' <summary>
    ''' Deleting everything and inserting the full list share one transaction. A failure in either
    ''' step rolls back, so the table is never left empty or half written.
    ''' </summary>
    Private Function SaveData(ByVal lTabGoteros As List(Of cTab_Goteros)) As Boolean
        Dim theTab_GoterosClass As New cTab_Goteros(g_oGlobals.sConnString)
        ' Guardamos los cambios, primero borramos TODO y luego insertamos todos los datos
        Try
            ' Uso transacciones
            theTab_GoterosClass.vsql.useTransaction(IsolationLevel.Unspecified)

            ' Borramos todo
            If Not theTab_GoterosClass.DeleteSAllRecords Then
                ' Error --> Devolvemos error
                theTab_GoterosClass.vsql.rollbackTransaction()
                ' The connection is closed after the rollback so it is not kept open on the
                ' failure path.
                theTab_GoterosClass.vsql.closeConnection()
                Return False
            End If
            ' Insertamos todo
            If Not theTab_GoterosClass.SaveAll(lTabGoteros) Then
                ' Error --> Devolvemos error
                theTab_GoterosClass.vsql.rollbackTransaction()
                theTab_GoterosClass.vsql.closeConnection()
                Return False
            End If

            theTab_GoterosClass.vsql.commitTransaction()
            theTab_GoterosClass.vsql.closeConnection()
            theTab_GoterosClass.Dispose()

            Return True
        Catch ex As Exception
            theTab_GoterosClass.vsql.rollbackTransaction()
            theTab_GoterosClass.vsql.closeConnection()
            theTab_GoterosClass.Dispose()
            ' Si hay error lo mostramos
            MsgBox(ex.Message & ex.StackTrace)
            Return False
        End Try
    End Function

    Private Sub cmdGuardar_Click(sender As Object, e As System.EventArgs) Handles cmdGuardar.Click
        Try
            ' Guardamos los cambios, primero borramos TODO y luego insertamos todos los datos
            Dim lTab_Goteros As New List(Of cTab_Goteros) ' Lista de goteros a grabar
            Dim ObJectIDList As New List(Of Integer) ' Lista de Objectid's existentes para grabar
            Dim IDList As New List(Of Integer) ' Lista de ID's existentes para grabar
            ' Comprobamos el objectid más grande de las filas con objectid relleno
            Dim ObJectIDMax As Integer
            Dim IDMax As Integer
            With Me.DataGridView1
                ' The last grid row is the placeholder for adding a new row (AllowUserToAddRows is
                ' on), so it is skipped here and in the second pass.
                For Row As Integer = 0 To .RowCount - 2
                    ' Creamos un nuevo gotero
                    Dim theGotLin As New cTab_Goteros
                    ' Column names are looked up regardless of case, so "ObJectID" finds the
                    ' "OBJECTID" column created in FillDGrid.
                    If Not IsDBNull(.Rows(Row).Cells("ObJectID").Value) Then ObJectIDList.Add(.Rows(Row).Cells("ObJectID").Value)
                    If Not IsDBNull(.Rows(Row).Cells("ID").Value) Then IDList.Add(.Rows(Row).Cells("ID").Value)
                Next
            End With
            ' Max
            If ObJectIDList.Count > 0 Then ObJectIDMax = ObJectIDList.Max Else ObJectIDMax = 0
            If IDList.Count > 0 Then IDMax = IDList.Max Else IDMax = 0
            Dim sDecimal As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            With Me.DataGridView1
                For Row As Integer = 0 To .RowCount - 2
                    ' A row with no value at all is a new row left untouched, which Mono's grid keeps when Tab or Enter
                    ' leaves the last row (.NET drops it): it is no dripper.
                    If .Rows(Row).Cells.Cast(Of DataGridViewCell)().All(Function(c) Convert.ToString(c.Value) = "") Then Continue For
                    ' Creamos un nuevo gotero
                    Dim theGotLin As New cTab_Goteros
                    If Not IsDBNull(.Rows(Row).Cells("ObJectID").Value) Then
                        theGotLin.OBJECTID = .Rows(Row).Cells("ObJectID").Value
                    Else
                        ' If the stored OBJECTIDs are 1, 2 and 5, two new rows get 6 and then 7.
                        ObJectIDMax = ObJectIDMax + 1
                        theGotLin.OBJECTID = ObJectIDMax
                    End If
                    If Not IsDBNull(.Rows(Row).Cells("ID").Value) Then
                        theGotLin.ID = .Rows(Row).Cells("ID").Value
                    Else
                        IDMax = IDMax + 1
                        theGotLin.ID = IDMax
                    End If
                    theGotLin.Modelo = CStr(.Rows(Row).Cells("Modelo").Value)
                    ' Autocompensante, C and Exp are hidden columns and are read back. New rows
                    ' get these fixed values.
                    theGotLin.Autocompensante = If(IsDBNull(.Rows(Row).Cells("Autocompensante").Value), True, CBool(.Rows(Row).Cells("Autocompensante").Value))
                    ' A typed point becomes the system decimal separator before CDbl, so "2.5" is
                    ' read as 2.5. An empty cell makes CDbl throw.
                    theGotLin.QnLH = CDbl(Replace(CStr(.Rows(Row).Cells("Qn").Value), ".", sDecimal))
                    theGotLin.Material = CStr(.Rows(Row).Cells("Material").Value)
                    ' The grid shows millimetres and the record holds metres: 16 in the grid is
                    ' stored as 0.016.
                    theGotLin.Dint = CDbl(Replace(CStr(.Rows(Row).Cells("Dinterior").Value), ".", sDecimal)) / 1000
                    theGotLin.Fabricante = CStr(.Rows(Row).Cells("Fabricante").Value)
                    theGotLin.Ks = CDbl(Replace(CStr(.Rows(Row).Cells("Ks").Value), ".", sDecimal))
                    theGotLin.DN = CStr(.Rows(Row).Cells("DN").Value)
                    ' PN is stored as text, but it is parsed as a number first, so non-numeric
                    ' input throws.
                    theGotLin.PN = CStr(CDbl(Replace(CStr(.Rows(Row).Cells("PN").Value), ".", sDecimal)))
                    theGotLin.PMin = CDbl(Replace(CStr(.Rows(Row).Cells("PMin").Value), ".", sDecimal))
                    theGotLin.PMax = CDbl(Replace(CStr(.Rows(Row).Cells("PMax").Value), ".", sDecimal))
                    theGotLin.C = If(IsDBNull(.Rows(Row).Cells("C").Value), 1, CDbl(Replace(CStr(.Rows(Row).Cells("C").Value), ".", sDecimal)))
                    theGotLin.Exp = If(IsDBNull(.Rows(Row).Cells("Exp").Value), 0, CDbl(Replace(CStr(.Rows(Row).Cells("Exp").Value), ".", sDecimal)))
                    theGotLin.Rugosidad = CDbl(Replace(CStr(.Rows(Row).Cells("Rugosidad").Value), ".", sDecimal)) / 1000
                    ' CInt rounds half to even: 140.5 becomes 140 and 141.5 becomes 142.
                    theGotLin.C_HW = CInt(CDbl(Replace(CStr(.Rows(Row).Cells("C_HW").Value), ".", sDecimal)))
                    ' El gotero
                    lTab_Goteros.Add(theGotLin)
                Next
            End With
            ' This runs only after every row has converted. One bad cell jumps to the Catch below,
            ' and nothing is deleted or written.
            SaveData(lTab_Goteros)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Cancelling throws away unsaved grid edits by reloading the stored list.
    ''' </summary>
    Private Sub cmdCancelar_Click(sender As Object, e As System.EventArgs) Handles cmdCancelar.Click

        ' Buscar los datos
        Dim theTab_GoterosList As List(Of cTab_Goteros)

        Dim theTab_GoterosClass As New cTab_Goteros(g_oGlobals.sConnString)

        theTab_GoterosList = theTab_GoterosClass.GetListOfTab_Goteros

        theTab_GoterosClass.Dispose()
        ' Actualizar el DGrid
        FillDGrid(theTab_GoterosList)

    End Sub

    Private Sub DataGridView1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit
        ' Mono's grid drops the pending edit of a row when Tab or Enter leaves it for the new row: each cell edit
        ' goes into its row at once (.NET commits it when the row is left).
        BindingContext(DataGridView1.DataSource).EndCurrentEdit()
    End Sub

    Private Sub DataGridView1_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles DataGridView1.DataBindingComplete
        EndGridNewRowMode(DataGridView1)
    End Sub

    Private Sub DataGridView1_MouseDown(sender As Object, e As MouseEventArgs) Handles DataGridView1.MouseDown
        AddGridNewRowOnClick(DataGridView1, e)
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub
End Class
