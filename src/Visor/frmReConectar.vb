' A dialog for re-entering the database connection settings. On load it reads the configuration
' file into shared variables and shows them in the text boxes. The test button copies the edited
' boxes back into those shared variables, builds a connection string and tries it; only a
' successful try enables the accept button. Accept writes the boxes to the configuration file and
' ends the whole process, so the new settings take effect only after the program is opened again.
Namespace Visor
Public Class frmReConectar
    Dim immobiliser As New FormImmobiliser(Me)
    Dim MiConexion As New BaseDatos.Conexion

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Close()
    End Sub

#Region "Botones"
    ''' <summary>
    ''' Each of the three buttons follows the same image cycle: the click image on press, the hover
    ''' image on enter, and the active image on both leave and release.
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
#End Region

    ''' <summary>
    ''' LeerArchivoConfiguracionBD must run first, because it fills the shared variables that are
    ''' copied into the boxes right after it.
    ''' </summary>
    Private Sub frmReConectar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LeerArchivoConfiguracionBD()
        txtServidorTelreLia.Text = BDServerTelreLia
        txtNombreBDTelreLia.Text = BDNameTelreLia
        txtUsuarioTelreLia.Text = BDUserTelreLia
        txtPasswordTelreLia.Text = BDpassTelreLia
    End Sub

    ''' <summary>
    ''' The configuration file is written from the text boxes, not from the shared variables. Any
    ''' edit made after a successful test is therefore saved untested.
    ''' </summary>
    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        Me.Hide()

        ' The machine value is stored in a shared variable before the file is written.
        varDatosMaquina = funciones.ObtenerMac()

        'Crear el archivo de configuración BD
        CrearArchivoConfiguracionBD(txtServidorTelreLia.Text, txtNombreBDTelreLia.Text, txtUsuarioTelreLia.Text, txtPasswordTelreLia.Text, "0")

        MsgBox("Se Configuro la Nueva Base de Datos...Debe Abrir Nuevamente El Sistema", MsgBoxStyle.Information, "Informe de Sistema")
        End
    End Sub

    Private Sub cmdProbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProbar.Click
        ' These assignments overwrite the values loaded at startup, so the rest of the running
        ' program sees the edited settings even if the test fails.
        BDServerTelreLia = txtServidorTelreLia.Text
        BDNameTelreLia = txtNombreBDTelreLia.Text
        BDUserTelreLia = txtUsuarioTelreLia.Text
        BDpassTelreLia = txtPasswordTelreLia.Text

        ' The values are joined with no escaping. For example, server srv, database bd, user u and
        ' password p give "Data Source=srv;Initial Catalog=bd;User ID =u;Password=p".
        CadenaConexTelreLia = "Data Source=" & BDServerTelreLia & ";Initial Catalog=" & BDNameTelreLia & ";User ID =" & BDUserTelreLia & ";Password=" & BDpassTelreLia & ""

        If BaseDatos.ProbarConexion(CStr(CadenaConexTelreLia)) = False Then
            MsgBox("ERROR: conectando con la base de datos. Verifique.", MsgBoxStyle.Critical)
        Else
            MsgBox("CONEXION: éxitosa con la base de datos. Presione [Aceptar] para continuar con la carga del sistema.", MsgBoxStyle.Information)
            ' Disabling test and enabling accept means saving is reachable through this path only
            ' after a connection has succeeded.
            cmdProbar.Enabled = False
            cmdAceptar.Enabled = True
        End If

    End Sub

End Class
End Namespace
