Imports System.Net
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Namespace Visor
Public Class frmActivarSistema
    ''' <summary>
    ''' Set only by cmdProbar_Click, and only after the entered code matches. It holds the computed
    ''' code converted to text. It is public so the caller can read it once the form closes.
    ''' </summary>
    Public serialLIC As String

    ''' <summary>
    ''' Each of the four buttons uses the same three images. The click image shows while the button
    ''' is pressed, the hover image while the pointer is over it, and the active image after release
    ''' or when the pointer leaves.
    ''' </summary>
    Private Sub cmdProbar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdProbar.MouseDown
        cmdProbar.BackgroundImage = My.Resources.button2_click
    End Sub

    Private Sub cmdProbar_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProbar.MouseEnter
        cmdProbar.BackgroundImage = My.Resources.button2_hover
    End Sub

    Private Sub cmdProbar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProbar.MouseLeave
        cmdProbar.BackgroundImage = My.Resources.button2_active
    End Sub

    Private Sub cmdProbar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdProbar.MouseUp
        cmdProbar.BackgroundImage = My.Resources.button2_active
    End Sub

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

    Private Sub cmdRegresar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdRegresar.MouseDown
        cmdRegresar.BackgroundImage = My.Resources.button2_click
    End Sub

    Private Sub cmdRegresar_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRegresar.MouseEnter
        cmdRegresar.BackgroundImage = My.Resources.button2_hover
    End Sub

    Private Sub cmdRegresar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRegresar.MouseLeave
        cmdRegresar.BackgroundImage = My.Resources.button2_active
    End Sub

    Private Sub cmdRegresar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdRegresar.MouseUp
        cmdRegresar.BackgroundImage = My.Resources.button2_active
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' The random serial made here is the base of the activation code that cmdProbar_Click expects.
    ''' cmdAceptar stays disabled until that check passes. Focus ends on cmdBuscarActivacion, and
    ''' frmActivarSistema_Shown sets it again because Focus has no effect before the form is
    ''' visible.
    ''' </summary>
    Private Sub frmActivarSistema_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmbTipoDocumentoCliente.Focus()
        ' Masking Ticks with &H7FFFFFFF keeps its low 31 bits, so the seed is never negative and
        ' CInt cannot overflow on the 64-bit tick count.
        Dim rnd As New Random(CInt(DateTime.Now.Ticks And &H7FFFFFFFL))
        lblSerial.Text = System.Convert.ToString(rnd.Next())

        CargarCombos()

        cmdAceptar.Enabled = False

        cmdBuscarActivacion.Focus()

    End Sub

    ''' <summary>
    ''' Checks the activation code offline against the serial shown in lblSerial and the RIF. txtRif
    ''' and txtCodigoActivacion must both hold numeric text for CDbl.
    ''' </summary>
    Private Sub cmdProbar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProbar.Click
        Dim valores1(0) As String

        Dim codigoActivacion As Double = 0
        Dim resultado As Double = 0
        Dim serie As Double = 0
        Dim numRnd As Double = 0

        valores1(0) = ""

        numRnd = 352822141 ' Numero Invariable

        ' For example, with serial 1000 and RIF 12345678, the expected code is 1000 + 352822141 +
        ' 12345678 = 365168819.
        resultado = CDbl(lblSerial.Text) + numRnd + CDbl(txtRif.Text)

        ' On a match the code box, Probar and Regresar are locked so the validated values cannot
        ' change, and only Aceptar stays usable. On a mismatch limpiar resets the inputs but keeps
        ' the same serial.
        If CDbl(txtCodigoActivacion.Text) = resultado Then
            serialLIC = resultado
            cmdAceptar.Enabled = True
            cmdAceptar.Focus()
            cmdProbar.Enabled = False
            cmdRegresar.Enabled = False
            txtCodigoActivacion.Enabled = False

            MessageBox.Show("Licencia Válida", "Informe de Sistema", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("Licencia Invalida para este RIF. Verifique", "Informe de Sistema", MessageBoxButtons.OK, MessageBoxIcon.Error)
            limpiar()
        End If

    End Sub

    Private Sub txtCodigoActivacion_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCodigoActivacion.KeyPress
        ' InStr returns 0 (False) when the key is not in the list and its position otherwise. Only
        ' digits and backspace (Chr(8)) reach the box.
        If InStr("0123456789" & Chr(8), e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtRif_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRif.KeyPress
        ' Same digits-and-backspace filter as the activation code box.
        If InStr("0123456789" & Chr(8), e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
        ' This runs after the filter, so Enter is kept out of the text but still moves focus to
        ' the code box.
        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Then
            txtCodigoActivacion.Focus()
        End If
    End Sub

    Private Sub txtRif_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRif.Leave
        ' The user cannot leave the RIF box empty. The warning repeats on every attempt and focus
        ' is sent back.
        If txtRif.Text.Trim = "" Then
            MsgBox("Debe colocar un Número de Rif...", MsgBoxStyle.Exclamation, "Informe de Sistema")
            txtRif.Focus()
        End If
    End Sub

    ''' <summary>
    ''' This method has no Handles clause, so this declaration does not bind it to any control
    ''' event.
    ''' </summary>
    Private Sub txtRazonSocial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Tab Then
            txtCodigoActivacion.Focus()
        End If
    End Sub

    Private Sub txtRazonSocial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Blocks the listed punctuation characters and lets every other key through.
        If InStr("'´[]{}^`|¬&#$=%", e.KeyChar) Then
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub

    ''' <summary>
    ''' Fills the combo with the four document-type prefixes. It is called once, from Load, and a
    ''' second call would add duplicate items.
    ''' </summary>
    Private Sub CargarCombos()
        cmbTipoDocumentoCliente.Items.Add("V-")
        cmbTipoDocumentoCliente.Items.Add("E-")
        cmbTipoDocumentoCliente.Items.Add("J-")
        cmbTipoDocumentoCliente.Items.Add("G-")
    End Sub

    Private Sub cmbTipoDocumentoCliente_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTipoDocumentoCliente.Leave
        Dim lRow As Integer = 0

        ' The items are plain strings, so SelectedValue is Nothing, which compares equal to 0.
        ' Typed text is matched with FindString to the first item that starts with it, so "J"
        ' selects "J-". FindString returns -1 when nothing matches, and that index clears the
        ' selection.
        If cmbTipoDocumentoCliente.SelectedValue = 0 And cmbTipoDocumentoCliente.Text.Trim <> "" Then
            lRow = cmbTipoDocumentoCliente.FindString(cmbTipoDocumentoCliente.Text.Trim)
            cmbTipoDocumentoCliente.SelectedIndex = lRow
        End If
    End Sub

    Private Sub cmbTipoDocumentoCliente_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTipoDocumentoCliente.SelectedValueChanged
        ' Every selection change moves focus to the RIF box. This includes changes made by the
        ' Leave handler above and by limpiar.
        txtRif.Focus()
    End Sub

    Private Sub cmbTipoDocumentoCliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbTipoDocumentoCliente.KeyPress
        ' Upper-casing the typed character lets a lowercase "j" find "J-".
        e.KeyChar = e.KeyChar.ToString.ToUpper
        ' Digits and the listed punctuation are rejected; letters and the hyphen pass.
        If InStr("'´[]{}^`|¬&#$=%0123456789", e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub cmbTipoDocumentoCliente_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbTipoDocumentoCliente.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Tab Then
            txtRif.Focus()
        End If
    End Sub

    Private Sub cmdRegresar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRegresar.Click
        ' Returns the form to its input state so a new RIF and code can be tried.
        limpiar()
    End Sub

    Private Sub txtCodigoActivacion_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCodigoActivacion.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Tab Then
            cmdProbar.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The "----" text is a placeholder that txtCodigoActivacion_Leave treats the same as an empty
    ''' box. lblSerial is not regenerated, so a code computed for the current serial stays valid
    ''' after a reset.
    ''' </summary>
    Private Sub limpiar()
        cmbTipoDocumentoCliente.SelectedValue = 0
        cmbTipoDocumentoCliente.Text = ""
        txtRif.Text = ""
        txtRazonSocial.Text = ""
        txtCodigoActivacion.Text = "----"
        cmdAceptar.Enabled = False
        cmdProbar.Enabled = True
        txtCodigoActivacion.Enabled = True

        cmbTipoDocumentoCliente.Focus()
    End Sub

    Private Sub txtCodigoActivacion_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCodigoActivacion.Leave
        ' The user cannot leave the code box while it is empty or still shows the placeholder.
        If txtCodigoActivacion.Text.Trim = "" Or txtCodigoActivacion.Text.Trim = "----" Then
            MsgBox("Debe colocar un Número de Código...", MsgBoxStyle.Exclamation, "Informe de Sistema")
            txtCodigoActivacion.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Online activation, separate from the offline check. It sends a GET request built from
    ''' UrlWeb, CodUsuarioWEB, NombreSaint and LicSaint and reads a JSON array of records. It stores
    ''' the activation, expiry and current dates plus the serial as saved settings, then ends the
    ''' application. Any exception, whether from the network, parsing or date conversion, lands in
    ''' the Catch.
    ''' </summary>
    Private Sub cmdBuscarActivacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscarActivacion.Click
        ' The button stays disabled while the request runs, to stop repeated requests, and is
        ' enabled again only on failure.
        cmdBuscarActivacion.Enabled = False
        Cursor.Current = Cursors.WaitCursor
        Try
            Dim url As String = UrlWeb & "GuardarLicencia?id_usuario=" & CodUsuarioWEB & "&codsistema=2&cliente=" & NombreSaint & "&serial=" & LicSaint
            Dim co As String = ""
            Dim valores(0) As String
            Dim oStreamReader As StreamReader
            Dim oStream As Stream
            Dim variable As String
            Dim obj As Object
            Dim i As Object
            Dim jo As JToken
            Dim fact As String
            Dim fv As String
            Dim count As Integer
            Dim _url As New WebClient
            _url.Encoding = System.Text.Encoding.UTF8
            valores(0) = ""

            Dim req As System.Net.WebRequest = System.Net.WebRequest.Create(url)
            ' Uses the system proxy settings so the request also works behind a configured proxy.
            req.Proxy = System.Net.WebRequest.GetSystemWebProxy()
            req.Method = "GET"
            oStream = req.GetResponse.GetResponseStream
            oStreamReader = New StreamReader(oStream)
            Dim msg As String = ""
            count = 0

            variable = ""
            ' Only the first line of the response is read, so the whole JSON must arrive on one
            ' line.
            variable = oStreamReader.ReadLine
            oStreamReader.Close()
            obj = JsonConvert.DeserializeObject(variable)
            fact = ""
            fv = ""

            count = 0
            ' Each element overwrites fact and fv, so the last record's fecha_act and fecha_venc
            ' win. With an empty array both stay "" when passed to FechaMysql.
            For Each i In obj
                count = count + 1
                jo = JObject.Parse(i.ToString())
                fact = jo.SelectToken("fecha_act")
                fv = jo.SelectToken("fecha_venc")

            Next

            ' Today's date comes from funciones.BuscarFechaLocal, formatted as yyyy-MM-dd.
            FechaDiaWEB = Format(funciones.BuscarFechaLocal(), "yyyy-MM-dd")
            FechaActivacionWEB = FechaMysql(fact)
            FechaVencimientoWEB = FechaMysql(fv)

            ' SaveSetting writes these four values to the current user's registry, under
            ' application "Garrarix_Vysor", section "Counts".
            SaveSetting("Garrarix_Vysor", "Counts", "FechaDiaWEB", FechaDiaWEB)
            SaveSetting("Garrarix_Vysor", "Counts", "FechaActivacionWEB", FechaActivacionWEB)
            SaveSetting("Garrarix_Vysor", "Counts", "FechaVencimientoWEB", FechaVencimientoWEB)
            SaveSetting("Garrarix_Vysor", "Counts", "Serial", LicSaint)

            Cursor.Current = Cursors.Default
            ' After this message, End stops the whole process at once without running form closing
            ' events. The saved settings therefore take effect only on the next start.
            MessageBox.Show("El Sistema se Activo con exito. Debe Iniciar Nuevamente.", "Sistemas", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MessageBox.Show("Error al Verificar la Licencia. Válide su conexión a internet e Intente Nuevamente.", "Sistemas", MessageBoxButtons.OK, MessageBoxIcon.Error)
            cmdBuscarActivacion.Enabled = True
        End Try
    End Sub

    Private Sub frmActivarSistema_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Focus set here takes effect because the form is visible by now, unlike the calls made
        ' during Load.
        cmdBuscarActivacion.Focus()
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        ' Closing this way leaves serialLIC unset unless cmdProbar_Click had already validated a
        ' code.
        Me.Close()
    End Sub
End Class
End Namespace
