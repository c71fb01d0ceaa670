Imports System.Net
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Convert
Imports System.Data.SqlClient
Imports System.Text
Imports System.Security.Cryptography

Namespace Visor
Public Class frmConectarBD

    Private immobiliser As FormImmobiliser 'Controlar que no se pueda cambiar de ventana
    Dim MiConexion As Conexion
 
    Sub New()
        immobiliser = New FormImmobiliser(Me)
        MiConexion = New Conexion
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' End stops the whole application at once, not just this form, so cancelling here exits the
    ''' program before any configuration is written.
    ''' </summary>
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        End
    End Sub

    ''' <summary>
    ''' The twelve mouse handlers for the three buttons follow one pattern. Pressing shows the click
    ''' image, entering shows the hover image, and leaving or releasing restores the active image.
    ''' </summary>
    Private Sub cmdAceptar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdAceptar.MouseDown
        cmdAceptar.BackgroundImage = My.Resources.button2_click
    End Sub

    Private Sub cmdAceptar_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.MouseEnter
        Me.cmdAceptar.BackgroundImage = My.Resources.button2_hover
    End Sub

    Private Sub cmdAceptar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.MouseLeave
        Me.cmdAceptar.BackgroundImage = My.Resources.button2_active
    End Sub

    Private Sub cmdAceptar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdAceptar.MouseUp
        cmdAceptar.BackgroundImage = My.Resources.button2_active
    End Sub

    Private Sub cmdCancelar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancelar.MouseDown
        cmdCancelar.BackgroundImage = My.Resources.button2_click
    End Sub

    Private Sub cmdCancelar_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.MouseEnter
        Me.cmdCancelar.BackgroundImage = My.Resources.button2_hover
    End Sub

    Private Sub cmdCancelar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.MouseLeave
        Me.cmdCancelar.BackgroundImage = My.Resources.button2_active
    End Sub

    Private Sub cmdCancelar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancelar.MouseUp
        cmdCancelar.BackgroundImage = My.Resources.button2_active
    End Sub

    Private Sub cmdProbar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdProbar.MouseDown
        cmdProbar.BackgroundImage = My.Resources.button2_click
    End Sub

    Private Sub cmdProbar_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProbar.MouseEnter
        Me.cmdProbar.BackgroundImage = My.Resources.button2_hover
    End Sub

    Private Sub cmdProbar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProbar.MouseLeave
        Me.cmdProbar.BackgroundImage = My.Resources.button2_active
    End Sub

    Private Sub cmdProbar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdProbar.MouseUp
        cmdProbar.BackgroundImage = My.Resources.button2_active
    End Sub

    ''' <summary>
    ''' InStr returns the 1-based position of the typed character in the list, or 0 when it is
    ''' absent. A nonzero result counts as True, so listed characters are swallowed. For example,
    ''' '=' is at position 14 and is blocked, while 'a' gives 0 and is accepted.
    ''' </summary>
    Private Sub txtServidorGranGardano_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtServidorGranGardano.KeyPress
        If InStr("'´[]{}^`|¬&#$=%", e.KeyChar) Then
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub


    ''' <summary>
    ''' Copies the four server text boxes into the shared connection variables and builds a SQL
    ''' Server connection string from them. For example, server SRV, database DB, user U and
    ''' password P give "Data Source=SRV;Initial Catalog=DB;User ID =U;Password=P". cmdAceptar_Click
    ''' later runs its ALTER TABLE on this same string.
    ''' </summary>
    Private Sub cmdProbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProbar.Click
        BDServerTelreLia = txtServidorGranGardano.Text
        BDNameTelreLia = txtNombreBDGranGardano.Text
        BDUserTelreLia = txtUsuarioGranGardano.Text
        BDpassTelreLia = txtPasswordGranGardano.Text

        CadenaConexTelreLia = "Data Source=" & BDServerTelreLia & ";Initial Catalog=" & BDNameTelreLia & ";User ID =" & BDUserTelreLia & ";Password=" & BDpassTelreLia & ""

        ' On failure, Probar stays enabled for another try and everything past it stays locked. On
        ' success, Probar is disabled and only the web login is opened. Aceptar stays disabled
        ' either way until cmdLogin_Click finds exactly one web user.
        If ProbarConexion(CadenaConexTelreLia) = False Then
            MsgBox("ERROR: conectando con la base de datos. Verifique.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            Me.rdbEstacion.Enabled = False
            Me.rdbServer.Enabled = False
            Me.cmdProbar.Enabled = True
            Me.cmdAceptar.Enabled = False
            Me.txtLogin.Enabled = False
            Me.cmdLogin.Enabled = False
        Else
            MsgBox("CONEXION: éxitosa con la base de datos. Presione [Aceptar] para continuar con la carga del sistema.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
            Me.cmdProbar.Enabled = False
            Me.rdbEstacion.Enabled = False
            Me.rdbServer.Enabled = False
            Me.txtLogin.Enabled = True
            Me.cmdLogin.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Runs only after a successful test and a login that matched one web user, so CodUsuarioWEB is
    ''' already set when RegistrarLicenciaWEB sends it. If RegistrarLicenciaWEB fails, it ends the
    ''' program, and none of the configuration steps below run.
    ''' </summary>
    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        'Buscamos los datos en SAINT del cliente
        BuscarDatosSaint()

        RegistrarLicenciaWEB()

        ' The Simple3Des instance encrypts the machine value returned by ObtenerMac before that
        ' value is stored in the registry.
        Dim han As New Simple3Des("<ENCRYPTION_KEY>")

        ''CONFIG.INI: creamos el archivo 
        Dim varDatosConfiguracionFile As String = Environment.CurrentDirectory & "\configuracion.ini"
        ''CONFIG.INI: obtenemos los valores de la configuracion.ini
        'CrearArchivoConfiguracionBD(Server, Base de Datos, Usuario, Contraseña, Tipo de estacion)
        varDatosMaquina = ObtenerMac()
        ' Writes the raw text box values rather than the shared variables, with "0" passed as the
        ' station type.
        CrearArchivoConfiguracionBD(txtServidorGranGardano.Text, txtNombreBDGranGardano.Text, txtUsuarioGranGardano.Text, txtPasswordGranGardano.Text, "0")

        ' SaveSetting stores each value in the current user's registry under the application name
        ' "Garrarix_Vysor" and the section "Counts". The price flag starts at 1, and the initial
        ' user is MASTER with key 0000.
        SaveSetting("Garrarix_Vysor", "Counts", "MAC", han.EncryptData(varDatosMaquina)) 'Guardamos el registro de la MAC 
        SaveSetting("Garrarix_Vysor", "Counts", "Precio", 1) ''Registro que indica el precio con IVA y sin IVA
        SaveSetting("Garrarix_Vysor", "Counts", "Usuario", "MASTER") 'Usuarios del Sistema
        SaveSetting("Garrarix_Vysor", "Counts", "Clave", "0000") 'Claves del Sistema

        ' SQL Server rejects ADD for a column that already exists, so on a database that was
        ' configured before, the result of this step depends on how HacerQuery treats that error.
        HacerQuery("ALTER TABLE SADEPO ADD Inactivo smallint NOT NULL DEFAULT (0)", CadenaConexTelreLia)
        MsgBox("Se conecto correctamente a la Base de Datos...", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)


        ' ShowDialog blocks until the price viewer closes. Me.Close then raises FormClosing, whose
        ' End terminates the application.
        Dim f As frmVisordePrecios = frmVisordePrecios
        Me.Hide()
        f.ShowDialog()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Closing this form by any route, including the title bar or the Close call after the price
    ''' viewer, ends the program.
    ''' </summary>
    Private Sub frmConectarBD_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        End
    End Sub

    ''LOGUEAR EL USUARIO DE LA WEB E INSERTAR EL CLIENTE EN LA WEB
    Private Sub cmdLogin_Click(sender As System.Object, e As System.EventArgs) Handles cmdLogin.Click
        ' The wait cursor is reset to the default on every exit path below: success, exception and
        ' blank login.
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

        If txtLogin.Text.Trim <> "" Then
            Try
                ''RECOLECTA EL CODIGO DEL USUARIO DE LA WEB 
                Dim CadenaWebInterna As String = UrlWeb & "BuscarDatosCanal?" & "login=" & txtLogin.Text.Trim ''(Interna WEB) 
                Dim valores As String = ""
                Dim ValoresI() As String = {""}
                Dim solicitudWEB As WebRequest
                Dim ReadStream As Stream
                Dim MyStreamReader As StreamReader

                Dim Recurso As New System.Net.WebClient
                Recurso.Encoding = System.Text.Encoding.UTF8

                solicitudWEB = Net.WebRequest.Create(CadenaWebInterna)
                solicitudWEB.Proxy = Net.WebRequest.GetSystemWebProxy()
                solicitudWEB.Method = "GET"
                ' GetResponse throws when the request fails or the server returns an error status.
                ' The Catch below turns that into the "Error de Usuario Web" message.
                ReadStream = solicitudWEB.GetResponse().GetResponseStream()
                MyStreamReader = New StreamReader(ReadStream)

                Dim VariableWEBNet As String = ""
                Dim Old_Url As String = ""
                Dim Paso As Integer = 0

                ' Only the first line of the response is read, so the whole JSON reply must arrive
                ' on one line.
                VariableWEBNet = MyStreamReader.ReadLine
                MyStreamReader.Close()

                ' With a JSON array, the result is a token list. Each element is turned back into
                ' text and parsed again as an object so that its fields can be read by name.
                Dim objectJson As Object = JsonConvert.DeserializeObject(Of Object)(VariableWEBNet)

                Dim id_usuario As Integer = 0
                Dim mail As String = ""
                Dim telefonocel As String = ""
                Dim nombre As String = ""

                Dim ContJsonInt As Integer = 0

                ' Each pass overwrites the four values, so after the loop they hold the last
                ' record, and ContJsonInt holds the number of records. An empty array leaves id 0
                ' and blank fields, and these are still copied to the form and saved.
                For Each objectJson2 In objectJson
                    ContJsonInt = ContJsonInt + 1

                    Dim o As JToken = JObject.Parse(objectJson2.ToString)
                    id_usuario = o.SelectToken("id_usuario")
                    nombre = o.SelectToken("nombre")
                    mail = o.SelectToken("mail")
                    telefonocel = o.SelectToken("telefonocel")
                Next

                CodUsuarioWEB = id_usuario
                ''Sustituimos los datos de la Web del Cliente
                txtCompañia.Text = nombre
                txtEmail.Text = mail
                txtTelefono.Text = telefonocel
                ' The user code is saved to the registry even when the match count is not 1.
                SaveSetting("Garrarix_Vysor", "Counts", "CodUsuarioWEB", CodUsuarioWEB) 'Guarda el nombre de usuario en el registro 

                ' Only exactly one matching record unlocks Aceptar. With zero or several matches,
                ' the login stays open for another attempt.
                If ContJsonInt = 1 Then
                    txtLogin.Enabled = False
                    cmdLogin.Enabled = False
                    cmdAceptar.Enabled = True
                End If


            Catch ex As Exception
                Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                MessageBox.Show("Error de Usuario Web. Verifique.", "Sistemas", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        Else
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            MessageBox.Show("Debe colocar su usuario de la WEB. Verifique.", "Sistemas", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtLogin.Focus()
        End If

    End Sub

    ''REGISTRAR LA LICENCIA DEL CLIENTE DE SAINT EN LA PLATAFORMA WEB 
    Private Sub RegistrarLicenciaWEB()
        ' Registers the license with codsistema=2, the web user code and the values held in
        ' NombreSaint and LicSaint. It then reads the activation and expiry dates from the reply
        ' and stores them, with today's local date and the serial, in the registry. Any failure
        ' shows a message and ends the application.
        Try
            ''RECOLECTA EL REGISTRO DE LICENCIA DEL USUARIO DE LA WEB
            Dim CadenaWebInterna As String = UrlWeb & "GuardarLicencia?id_usuario=" & CodUsuarioWEB & "&codsistema=2" & "&cliente=" & NombreSaint & "&serial=" & LicSaint ''(Interna WEB) 
            Dim valores As String = ""
            Dim ValoresI() As String = {""}
            Dim solicitudWEB As WebRequest
            Dim ReadStream As Stream
            Dim MyStreamReader As StreamReader

            Dim Recurso As New System.Net.WebClient
            Recurso.Encoding = System.Text.Encoding.UTF8

            solicitudWEB = Net.WebRequest.Create(CadenaWebInterna)
            solicitudWEB.Proxy = Net.WebRequest.GetSystemWebProxy()
            solicitudWEB.Method = "GET"
            ReadStream = solicitudWEB.GetResponse().GetResponseStream()
            MyStreamReader = New StreamReader(ReadStream)

            Dim VariableWEBNet As String = ""
            Dim Old_Url As String = ""
            Dim Paso As Integer = 0

            ' As in cmdLogin_Click, the reply must be a single-line JSON array. When it has
            ' several records, the dates of the last one are kept.
            VariableWEBNet = MyStreamReader.ReadLine
            MyStreamReader.Close()

            Dim objectJson As Object = JsonConvert.DeserializeObject(Of Object)(VariableWEBNet)

            Dim FechaActivacionWEBLocal As String = ""
            Dim FechaVencimientoWEBLocal As String = ""

            Dim ContJsonInt As Integer = 0

            For Each objectJson2 In objectJson
                ContJsonInt = ContJsonInt + 1

                Dim o As JToken = JObject.Parse(objectJson2.ToString)
                FechaActivacionWEBLocal = o.SelectToken("fecha_act")
                FechaVencimientoWEBLocal = o.SelectToken("fecha_venc")
            Next

            ' The local date is formatted as a four-digit year, a two-digit month and a two-digit
            ' day, separated by dashes. The two web dates pass through FechaMysql before they are
            ' stored.
            FechaDiaWEB = Format(BuscarFechaLocal(), "yyyy-MM-dd")
            FechaActivacionWEB = FechaMysql(FechaActivacionWEBLocal)
            FechaVencimientoWEB = FechaMysql(FechaVencimientoWEBLocal)

            SaveSetting("Garrarix_Vysor", "Counts", "FechaDiaWEB", FechaDiaWEB) 'Guarda la fecha del dia WEB en el registro 
            SaveSetting("Garrarix_Vysor", "Counts", "FechaActivacionWEB", FechaActivacionWEB) 'Guarda la fecha de activacion WEB en el registro 
            SaveSetting("Garrarix_Vysor", "Counts", "FechaVencimientoWEB", FechaVencimientoWEB) 'Guarda la fecha vencimiento WEB en el registro 
            ' The serial saved here is LicSaint, the same value that was sent to the web service
            ' in the request.
            SaveSetting("Garrarix_Vysor", "Counts", "Serial", LicSaint) 'Guarda la nueva licencia WEB en el registro 
        Catch ex As Exception
            ' End stops the application here, so a failed registration leaves no configuration
            ' file and no MAC or user settings behind.
            MessageBox.Show("Error al registrar en la web.", "Sistemas", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End Try
        
    End Sub

End Class
End Namespace
