' Load fills the dialog from stored settings, from the shared PAIS variable and from the SADEPO
' table, and cmdAceptar_Click writes it all back. The accept handler runs in a fixed order: it
' saves the country, price and visibility choices, then validates the timer and total label, then
' saves those. It then refreshes PAIS, MONEDA and varEtiquetaTotal and the viewer's title and
' labels, writes every grid row's active flag to SADEPO, clears the viewer's grid and calls
' CargarGrid1. Because GetSetting reads back what SaveSetting just wrote, the shared variables end
' up matching the stored values.
Namespace Visor
''' <summary>
''' Settings dialog for the price viewer. Each choice is stored with SaveSetting under
''' "Garrarix_Vysor"/"Counts" and is also pushed straight onto frmVisordePrecios. Load reads the same
''' keys back, so key names must match on both sides.
''' </summary>
Public Class frmParametros
    ''' <summary>
    ''' varCodigoDEPO, valor and varValor hold per-row values inside the SADEPO update loop of
    ''' cmdAceptar_Click; Load declares its own local varPrecio instead of using this field.
    ''' </summary>
    Dim varPrecio As String
    Dim varCodigoDEPO As String
    Dim valor As Integer
    Dim varValor As Integer

#Region "                Diseño"

    ''' <summary>
    ''' The Accept button swaps its background image for each mouse state: click image on press,
    ''' hover image on enter, and the active image again on leave or release.
    ''' </summary>
    Private Sub cmdAceptar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdAceptar.MouseDown
        cmdAceptar.BackgroundImage = My.Resources.button2_click
    End Sub
    Private Sub cmdAceptar_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.MouseEnter
        cmdAceptar.BackgroundImage = My.Resources.button2_hover
    End Sub
    Private Sub cmdAceptar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.MouseLeave
        cmdAceptar.BackgroundImage = My.Resources.button2_active
    End Sub
    Private Sub cmdAceptar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdAceptar.MouseUp
        cmdAceptar.BackgroundImage = My.Resources.button2_active
    End Sub
    ''' <summary>
    ''' The Cancel button uses the same image cycle as Accept.
    ''' </summary>
    Private Sub cmdCancelar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancelar.MouseDown
        cmdCancelar.BackgroundImage = My.Resources.button2_click
    End Sub
    Private Sub cmdCancelar_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.MouseEnter
        cmdCancelar.BackgroundImage = My.Resources.button2_hover
    End Sub
    Private Sub cmdCancelar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.MouseLeave
        cmdCancelar.BackgroundImage = My.Resources.button2_active
    End Sub
    Private Sub cmdCancelar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancelar.MouseUp
        cmdCancelar.BackgroundImage = My.Resources.button2_active
    End Sub

#End Region
    Dim sql As String
    ''' <summary>
    ''' Closes without saving, so neither the stored settings nor the viewer change.
    ''' </summary>
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Persists the dialog's choices, applies them at once to the open frmVisordePrecios, and
    ''' writes each warehouse's active flag to SADEPO.
    ''' </summary>
    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click


        ' Each country button stores the country name together with its currency symbol, so Pais
        ' and Moneda always change as a pair. If no country button is checked, the old values are
        ' kept.
        If rbVenezuela.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "Pais", "Venezuela")
            SaveSetting("Garrarix_Vysor", "Counts", "Moneda", "Bs.")
        End If
        If rbAruba.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "Pais", "Aruba")
            SaveSetting("Garrarix_Vysor", "Counts", "Moneda", "Afl")
        End If
        If rbColombia.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "Pais", "Colombia")
            SaveSetting("Garrarix_Vysor", "Counts", "Moneda", "$")
        End If
        If rbCostarica.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "Pais", "Costa Rica")
            SaveSetting("Garrarix_Vysor", "Counts", "Moneda", "₡")
        End If
        If rbCurazao.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "Pais", "Curazao")
            SaveSetting("Garrarix_Vysor", "Counts", "Moneda", "NAƒ")
        End If
        If rbEcuador.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "Pais", "Ecuador")
            SaveSetting("Garrarix_Vysor", "Counts", "Moneda", "$")
        End If
        If rbGuatemala.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "Pais", "Guatemala")
            SaveSetting("Garrarix_Vysor", "Counts", "Moneda", "Q")
        End If
        If rbHonduras.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "Pais", "Honduras")
            SaveSetting("Garrarix_Vysor", "Counts", "Moneda", "L")
        End If
        If rbPanama.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "Pais", "Panama")
            SaveSetting("Garrarix_Vysor", "Counts", "Moneda", "B/")
        End If
        If rbPeru.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "Pais", "Peru")
            SaveSetting("Garrarix_Vysor", "Counts", "Moneda", "S/")
        End If
        If rbDominicana.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "Pais", "Republica Dominicana")
            SaveSetting("Garrarix_Vysor", "Counts", "Moneda", "RD$")
        End If
        ' Precio is stored as 1, 2 or 3. Load reads it back into an Integer, and the viewer label
        ' below shows it as "Precio 1" and so on.
        If RadioButton1.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "Precio", 1)
        End If
        If RadioButton2.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "Precio", 2)
        End If
        If RadioButton3.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "Precio", 3)
        End If


        ' Each checkbox stores 1 or 0 and shows or hides the matching viewer field and caption.
        ' These choices, and the country and price choices above, are saved and applied before the
        ' timer and label checks further down. A failed check therefore keeps the dialog open but
        ' does not undo them.
        If CheckBox1.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "VerExistencia", 1)
            frmVisordePrecios.txtExistencia.Visible = True
            frmVisordePrecios.lblExistencia.Visible = True
        Else
            SaveSetting("Garrarix_Vysor", "Counts", "VerExistencia", 0)
            frmVisordePrecios.txtExistencia.Visible = False
            frmVisordePrecios.lblExistencia.Visible = False
        End If

        If CheckBox2.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "VerMarca", 1)
            frmVisordePrecios.txtMarca.Visible = True
            frmVisordePrecios.lblMarca.Visible = True
        Else
            SaveSetting("Garrarix_Vysor", "Counts", "VerMarca", 0)
            frmVisordePrecios.txtMarca.Visible = False
            frmVisordePrecios.lblMarca.Visible = False
        End If

        If CheckBox3.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "VerUnidad", 1)
            frmVisordePrecios.txtUnidad.Visible = True
            frmVisordePrecios.lblUnidad.Visible = True
        Else
            SaveSetting("Garrarix_Vysor", "Counts", "VerUnidad", 0)
            frmVisordePrecios.txtUnidad.Visible = False
            frmVisordePrecios.lblUnidad.Visible = False
        End If

        ' The taxable-base checkbox controls three viewer controls, including both price captions,
        ' not just a text box and one label.
        If CheckBox4.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "VerBaseImponible", 1)
            frmVisordePrecios.txtBaseImponible.Visible = True
            frmVisordePrecios.lblPrecio.Visible = True
            frmVisordePrecios.lblPrecioUsd.Visible = True
        Else
            SaveSetting("Garrarix_Vysor", "Counts", "VerBaseImponible", 0)
            frmVisordePrecios.txtBaseImponible.Visible = False
            frmVisordePrecios.lblPrecio.Visible = False
            frmVisordePrecios.lblPrecioUsd.Visible = False
        End If

        ' The tax checkbox also controls the two tax captions, lblImpuesto and lblImpuestoUsd.
        If CheckBox5.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "VerImpuesto", 1)
            frmVisordePrecios.txtImpuesto.Visible = True
            frmVisordePrecios.lblImpuesto.Visible = True
            frmVisordePrecios.lblImpuestoUsd.Visible = True
        Else
            SaveSetting("Garrarix_Vysor", "Counts", "VerImpuesto", 0)
            frmVisordePrecios.txtImpuesto.Visible = False
            frmVisordePrecios.lblImpuesto.Visible = False
            frmVisordePrecios.lblImpuestoUsd.Visible = False
        End If

        If CheckBox6.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "VerTotalDivisas", 1)
            frmVisordePrecios.txtDivisas.Visible = True
            frmVisordePrecios.lblDivisas.Visible = True
        Else
            SaveSetting("Garrarix_Vysor", "Counts", "VerTotalDivisas", 0)
            frmVisordePrecios.txtDivisas.Visible = False
            frmVisordePrecios.lblDivisas.Visible = False
        End If

        If CheckBox7.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "VerPrecioU", 1)
            frmVisordePrecios.txtPrecioU.Visible = True
            frmVisordePrecios.lblPrecioU.Visible = True
        Else
            SaveSetting("Garrarix_Vysor", "Counts", "VerPrecioU", 0)
            frmVisordePrecios.txtPrecioU.Visible = False
            frmVisordePrecios.lblPrecioU.Visible = False
        End If

        If CheckBox8.Checked = True Then
            SaveSetting("Garrarix_Vysor", "Counts", "VerPrecioUD", 1)
            frmVisordePrecios.txtPrecioUD.Visible = True
            frmVisordePrecios.lblPrecioUD.Visible = True
        Else
            SaveSetting("Garrarix_Vysor", "Counts", "VerPrecioUD", 0)
            frmVisordePrecios.txtPrecioUD.Visible = False
            frmVisordePrecios.lblPrecioUD.Visible = False
        End If

        ' OrElse stops CInt from running on an empty box. "0" is rejected, and "7" passes and
        ' later becomes a 7000 ms interval.
        If txtTimer.Text = "" OrElse CInt(txtTimer.Text) <= 0 Then
            MessageBox.Show("Debe colocar el timer a mostrar válido mayor a cero (0)", "Visor", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' The total label cannot be empty, because it is the caption placed before the currency
        ' symbol on the viewer.
        If txtEtiquetaTotal.Text = "" Then
            MessageBox.Show("Debe colocar una etiqueta para el Total a Pagar.", "Visor", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If


        ' These three values are saved only after both checks pass. The contact text may be empty.
        SaveSetting("Garrarix_Vysor", "Counts", "Timer", txtTimer.Text)
        SaveSetting("Garrarix_Vysor", "Counts", "EtiquetaTotal", txtEtiquetaTotal.Text)
        SaveSetting("Garrarix_Vysor", "Counts", "Contacto", txtContacto.Text)

        ' PAIS still holds the previously loaded country here. The same title is built again
        ' below, after PAIS is reloaded from the newly saved setting.
        frmVisordePrecios.Text = "Visor de Precios SAINT - " & PAIS.ToUpper & " - " & wi & " x " & he & IIf(txtContacto.Text <> "", " - " & txtContacto.Text, "")
        ' The timer is entered in seconds and the viewer's Timer1 expects milliseconds, so 5
        ' becomes 5000.
        frmVisordePrecios.Timer1.Interval = CInt(txtTimer.Text) * 1000
        varEtiquetaTotal = txtEtiquetaTotal.Text
        ' Reads back the Precio just saved, so the caption reads, for example, "Precio 2".
        frmVisordePrecios.lblNombrePrecio.Text = "Precio " & GetSetting("Garrarix_Vysor", "Counts", "Precio", "")
        ' PAIS and MONEDA are taken from storage rather than from the radio buttons, so they match
        ' exactly what was saved above.
        PAIS = GetSetting("Garrarix_Vysor", "Counts", "Pais", "")
        MONEDA = GetSetting("Garrarix_Vysor", "Counts", "Moneda", "")
        frmVisordePrecios.Text = "Visor de Precios SAINT - " & PAIS.ToUpper & " - " & wi & " x " & he & IIf(txtContacto.Text <> "", " - " & txtContacto.Text, "")
        frmVisordePrecios.Refresh()
        ' For example, the label "Total a Pagar" with Venezuela chosen shows "Total a Pagar Bs.".
        frmVisordePrecios.lblEtiqPrecioIva.Text = varEtiquetaTotal & " " & MONEDA


        ' Column 0 is the "active" checkbox and is stored inverted: checked writes Inactivo 0,
        ' unchecked writes 1. Column 1 is CodUbic. Every row is written whether or not it changed.
        If DataGridView1.Rows.Count > 0 Then
            For i As Integer = 0 To DataGridView1.Rows.Count - 1
                varCodigoDEPO = DataGridView1.Rows(i).Cells(1).Value
                valor = DataGridView1.Rows(i).Cells(3).Value
                If DataGridView1.Rows(i).Cells(0).Value = True Then
                    varValor = 0
                Else
                    varValor = 1
                End If
                Dim Maruja As New DataTable
                Maruja = New DataTable

                ' Single quotes in the warehouse code are doubled so the code stays inside its SQL
                ' string literal.
                Maruja = BaseDatos.HacerQuery("UPDATE SADEPO SET Inactivo='" & varValor & "' where CodUbic='" & Replace(varCodigoDEPO, "'", "''") & "'", CadenaConexTelreLia)
            Next
        End If
        ' The viewer's rows are cleared only after all warehouse flags are written, so CargarGrid1
        ' runs against the updated SADEPO.
        frmVisordePrecios.DataGridView1.Rows.Clear()
        CargarGrid1()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Loads the warehouse grid, then sets the controls from stored settings, falling back to
    ''' defaults where a key is absent.
    ''' </summary>
    Private Sub frmParametros_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim varPrecio As Integer
        ' GetSetting returns a string, and VB converts it to this local Integer, which hides the
        ' class field of the same name.
        varPrecio = GetSetting("Garrarix_Vysor", "Counts", "Precio", "")

        ' The grid is loaded before the other controls are set. It shows SADEPO's current state,
        ' not anything held in this form.
        cargargrid()

        ' The country comes from the shared PAIS variable, not from GetSetting. An empty PAIS
        ' selects Venezuela, matching the "Bs." currency that Accept stores for it.
        If PAIS = "Venezuela" Or PAIS = "" Then
            rbVenezuela.Checked = True
        End If
        If PAIS = "Aruba" Then
            rbAruba.Checked = True
        End If
        If PAIS = "Colombia" Then
            rbColombia.Checked = True
        End If
        If PAIS = "Costa Rica" Then
            rbCostarica.Checked = True
        End If
        If PAIS = "Curazao" Then
            rbCurazao.Checked = True
        End If
        If PAIS = "Ecuador" Then
            rbEcuador.Checked = True
        End If
        If PAIS = "Guatemala" Then
            rbGuatemala.Checked = True
        End If
        If PAIS = "Honduras" Then
            rbHonduras.Checked = True
        End If
        If PAIS = "Panama" Then
            rbPanama.Checked = True
        End If
        If PAIS = "Peru" Then
            rbPeru.Checked = True
        End If
        If PAIS = "Republica Dominicana" Then
            rbDominicana.Checked = True
        End If

        ' All three buttons are set explicitly. A stored value other than 1, 2 or 3 leaves the
        ' designer's default selection in place.
        If varPrecio = 1 Then
            RadioButton1.Checked = True
            RadioButton2.Checked = False
            RadioButton3.Checked = False
        End If
        If varPrecio = 2 Then
            RadioButton1.Checked = False
            RadioButton2.Checked = True
            RadioButton3.Checked = False
        End If
        If varPrecio = 3 Then
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = True
        End If

        ' Only an exact "1" checks a box, so a missing key ("" default) leaves that field
        ' unchecked.
        If GetSetting("Garrarix_Vysor", "Counts", "VerExistencia", "") = "1" Then
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If

        If GetSetting("Garrarix_Vysor", "Counts", "VerMarca", "") = "1" Then
            CheckBox2.Checked = True
        Else
            CheckBox2.Checked = False
        End If

        If GetSetting("Garrarix_Vysor", "Counts", "VerUnidad", "") = "1" Then
            CheckBox3.Checked = True
        Else
            CheckBox3.Checked = False
        End If

        If GetSetting("Garrarix_Vysor", "Counts", "VerBaseImponible", "") = "1" Then
            CheckBox4.Checked = True
        Else
            CheckBox4.Checked = False
        End If

        If GetSetting("Garrarix_Vysor", "Counts", "VerImpuesto", "") = "1" Then
            CheckBox5.Checked = True
        Else
            CheckBox5.Checked = False
        End If

        If GetSetting("Garrarix_Vysor", "Counts", "VerTotalDivisas", "") = "1" Then
            CheckBox6.Checked = True
        Else
            CheckBox6.Checked = False
        End If

        If GetSetting("Garrarix_Vysor", "Counts", "VerPrecioU", "") = "1" Then
            CheckBox7.Checked = True
        Else
            CheckBox7.Checked = False
        End If

        If GetSetting("Garrarix_Vysor", "Counts", "VerPrecioUD", "") = "1" Then
            CheckBox8.Checked = True
        Else
            CheckBox8.Checked = False
        End If


        ' With no stored timer the dialog shows 5 seconds. The stored text is otherwise used as
        ' is.
        If GetSetting("Garrarix_Vysor", "Counts", "Timer", "") = "" Then
            varTimer = 5
        Else
            varTimer = GetSetting("Garrarix_Vysor", "Counts", "Timer", "")
        End If

        txtTimer.Text = varTimer

        ' With no stored label the default "Total a Pagar" is used. It is also written to the
        ' shared varEtiquetaTotal, not only to the text box.
        If GetSetting("Garrarix_Vysor", "Counts", "EtiquetaTotal", "") = "" Then
            varEtiquetaTotal = "Total a Pagar"
        Else
            varEtiquetaTotal = GetSetting("Garrarix_Vysor", "Counts", "EtiquetaTotal", "")
        End If

        txtEtiquetaTotal.Text = varEtiquetaTotal


        ' An empty contact is allowed. Accept then builds the viewer title without the " -
        ' contact" suffix.
        txtContacto.Text = GetSetting("Garrarix_Vysor", "Counts", "Contacto", "")
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from every SADEPO row. Column 0 is checked when Inactivo is 0, column 1
    ''' holds CodUbic, column 2 holds Descrip and column 3 holds the raw Inactivo value. Rows are
    ''' added one by one after the grid is cleared, so grid row i matches table row i. When the
    ''' query returns no rows, the grid is left as it was.
    ''' </summary>
    Private Sub cargargrid()
        Dim data1 As New DataTable
        data1 = New DataTable
        data1 = BaseDatos.HacerQuery("SELECT * FROM SADEPO ", CadenaConexTelreLia)

        If data1.Rows.Count > 0 Then
            DataGridView1.Rows.Clear()
            For i = 0 To data1.Rows.Count - 1
                DataGridView1.Rows.Add()
                If data1.Rows(i)("Inactivo") = 0 Then
                    DataGridView1.Rows(i).Cells(0).Value = True
                Else
                    DataGridView1.Rows(i).Cells(0).Value = False
                End If
                DataGridView1.Rows(i).Cells(1).Value = data1.Rows(i)("CodUbic")
                DataGridView1.Rows(i).Cells(2).Value = data1.Rows(i)("Descrip")
                DataGridView1.Rows(i).Cells(3).Value = data1.Rows(i)("Inactivo")

            Next
        End If
    End Sub

    ''' <summary>
    ''' Toggles the checkbox in column 0 by hand on a content click. The RowIndex check skips clicks
    ''' on the column header.
    ''' </summary>
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        If Me.DataGridView1.CurrentCell.ColumnIndex = 0 And e.RowIndex >= 0 Then
            'marcar y desmarcar el datagrid
            If DataGridView1.Rows(e.RowIndex).Cells(0).Value = False Then
                DataGridView1.Rows(e.RowIndex).Cells(0).Value = True
            Else
                DataGridView1.Rows(e.RowIndex).Cells(0).Value = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the image settings dialog modally, so this dialog waits until it closes.
    ''' </summary>
    Private Sub cmdImagenes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImagenes.Click
        Dim frmConfiImagen As New frmConfiImagen
        frmConfiImagen.ShowDialog()
    End Sub

    ''' <summary>
    ''' Only digits and backspace (Chr(8)) reach the timer box. InStr returns a position above zero
    ''' for them, which counts as True, and every other key is marked handled and discarded.
    ''' </summary>
    Private Sub txtTimer_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTimer.KeyPress
        If InStr("0123456789" & Chr(8), e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
End Class
End Namespace
