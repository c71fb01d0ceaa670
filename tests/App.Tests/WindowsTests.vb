''' <summary>
''' The settings, product image and reconnect windows against the SQL Server stand-in, opened as
''' the program opens them, in a scratch working directory with the settings a first run leaves
''' (Precio 1). Message boxes and the file dialog are answered as they show (under Mono they are
''' forms of the message loop). The refused activation and the damaged config.lic are in
''' DatabaseTests and StartTests.
''' </summary>
Public Class WindowsTests
    Implements IClassFixture(Of ServidorSql), IDisposable

    Private ReadOnly sql As ServidorSql
    Private ReadOnly relojes As New List(Of Timer)

    Public Sub New(ByVal servidor As ServidorSql)
        sql = servidor
        NuevoDirectorio()
        CadenaConexTelreLia = sql.Cadena
        SaveSetting("Garrarix_Vysor", "Counts", "Precio", 1)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        relojes.ForEach(Sub(r) r.Stop())
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        Global.My.MyProject.Forms.frmVisordePrecios = Nothing
    End Sub

    ''' <summary>
    ''' Hands each dialog that is not one of the program's windows (a message box, the file dialog)
    ''' to the action once it shows, for the rest of the test.
    ''' </summary>
    Private Sub AlMostrarDialogo(ByVal accion As Action(Of Form))
        Dim reloj As New Timer With {.Interval = 100}
        AddHandler reloj.Tick, Sub()
                                   For Each d As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.Visible AndAlso x.GetType.Assembly IsNot GetType(frmParametros).Assembly).ToList()
                                       accion(d)
                                   Next
                               End Sub
        relojes.Add(reloj)
        reloj.Start()
    End Sub

    ''' <summary>
    ''' Closes each message box as it shows and notes its caption.
    ''' </summary>
    Private Function Avisos() As List(Of String)
        Dim titulos As New List(Of String)
        AlMostrarDialogo(Sub(m)
                             titulos.Add(m.Text)
                             m.Close()
                         End Sub)
        Return titulos
    End Function

    ''' <summary>
    ''' Raises a control's event as a click or key of the user does, through its protected On... method.
    ''' </summary>
    Private Shared Sub Lanzar(ByVal control As Control, ByVal metodo As String, ByVal e As EventArgs)
        control.GetType.GetMethod(metodo, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(control, {e})
    End Sub

    ''' <summary>
    ''' Opens a window by the program's own call (e.g. a button of the window before it) and runs the
    ''' action on it while it is up. A failing action closes the window and fails the test once the
    ''' call is back: failing out of its modal loop would upset the tests after it under Mono.
    ''' </summary>
    Private Shared Sub Abrir(Of T As Form)(ByVal abrirla As Action, ByVal accion As Action(Of T))
        Dim fallo As Exception = Nothing
        AlAbrirse(Of T)(Sub(f)
                            Try
                                accion(f)
                            Catch ex As Exception
                                fallo = ex
                                f.Close()
                            End Try
                        End Sub)
        abrirla()
        If fallo IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(fallo).Throw()
    End Sub

    <Fact>
    Public Sub ParametrosGuardaAplicaYActualizaDepositos()
        Dim f As frmVisordePrecios = Principal()

        Abrir(Of frmParametros)(AddressOf f.cmdParametros.PerformClick,
                                Sub(p)
                                    p.rbColombia.Checked = True
                                    p.RadioButton2.Checked = True
                                    p.CheckBox2.Checked = True
                                    p.txtTimer.Text = "7"
                                    p.txtEtiquetaTotal.Text = "Total"
                                    p.txtContacto.Text = "0414-5550101"
                                    p.DataGridView1.CurrentCell = p.DataGridView1.Rows(1).Cells(0)
                                    Lanzar(p.DataGridView1, "OnCellContentClick", New DataGridViewCellEventArgs(0, 1))
                                    p.cmdAceptar.PerformClick()
                                End Sub)

        Assert.Equal({"Colombia", "$", "2", "1", "0", "7", "Total", "0414-5550101"}, {"Pais", "Moneda", "Precio", "VerMarca", "VerUnidad", "Timer", "EtiquetaTotal", "Contacto"}.Select(Function(k) GetSetting("Garrarix_Vysor", "Counts", k, "")))
        Assert.Equal({"Precio 2", "Total $"}, {f.lblNombrePrecio.Text, f.lblEtiqPrecioIva.Text})
        Assert.True(f.txtMarca.Visible AndAlso f.lblMarca.Visible)
        Assert.False(f.txtUnidad.Visible OrElse f.lblUnidad.Visible)
        Assert.Equal(7000, f.Timer1.Interval)
        Assert.Contains(" - COLOMBIA - ", f.Text)
        Assert.EndsWith(" - 0414-5550101", f.Text)
        Assert.Equal({"01=0", "02=1"}, HacerQuery("SELECT CodUbic, Inactivo FROM SADEPO ORDER BY CodUbic", sql.Cadena).Rows.Cast(Of DataRow).Select(Function(r) r("CodUbic") & "=" & r("Inactivo")))
        Assert.Equal({"01"}, f.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)))

        Dim leido As Object() = Nothing
        Abrir(Of frmParametros)(AddressOf f.cmdParametros.PerformClick,
                                Sub(p)
                                    leido = {p.rbColombia.Checked, p.RadioButton2.Checked, p.CheckBox2.Checked, p.CheckBox3.Checked, p.txtTimer.Text, p.txtEtiquetaTotal.Text, p.txtContacto.Text, p.DataGridView1.Rows(0).Cells(0).Value, p.DataGridView1.Rows(1).Cells(0).Value}
                                    p.cmdCancelar.PerformClick()
                                End Sub)

        Assert.Equal(New Object() {True, True, True, False, "7", "Total", "0414-5550101", True, False}, leido)
    End Sub

    <Theory>
    <InlineData("", "Total a Pagar")>
    <InlineData("0", "Total a Pagar")>
    <InlineData("5", "")>
    Public Sub ParametrosSinTimerOEtiquetaLoDiceYNoCierra(ByVal segundos As String, ByVal etiqueta As String)
        Dim f As frmVisordePrecios = Principal()
        Dim titulos As List(Of String) = Avisos()
        Dim sigueAbierto As Boolean = False

        Abrir(Of frmParametros)(AddressOf f.cmdParametros.PerformClick,
                                Sub(p)
                                    p.txtTimer.Text = segundos
                                    p.txtEtiquetaTotal.Text = etiqueta
                                    p.cmdAceptar.PerformClick()
                                    sigueAbierto = p.Visible
                                    p.Close()
                                End Sub)

        Assert.Equal({"Visor"}, titulos)
        Assert.True(sigueAbierto)
        Assert.Equal({"", ""}, {GetSetting("Garrarix_Vysor", "Counts", "Timer", ""), GetSetting("Garrarix_Vysor", "Counts", "EtiquetaTotal", "")})
    End Sub

    ''' <summary>
    ''' Opens frmConfiImagen from the settings window's button, with the Imagen folder in the
    ''' working directory as the program ships it (sin-imagen.jpg only). Returns the folder.
    ''' </summary>
    Private Shared Function Imagenes(ByVal accion As Action(Of frmConfiImagen)) As String
        Dim carpeta As String = Directory.CreateDirectory(Path.Combine(Environment.CurrentDirectory, "Imagen")).FullName
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Imagen", "sin-imagen.jpg"), Path.Combine(carpeta, "sin-imagen.jpg"))
        Dim p As New frmParametros
        p.Show()
        Abrir(AddressOf p.cmdImagenes.PerformClick, accion)
        p.Close()
        Return carpeta
    End Function

    <Fact>
    Public Sub ImagenSeGuardaPorCodigoYSeListaEnMiniatura()
        Dim elegida As String = Path.Combine(Environment.CurrentDirectory, "roja.jpg")
        Using roja As New Drawing.Bitmap(120, 90)
            Drawing.Graphics.FromImage(roja).Clear(Drawing.Color.Red)
            roja.Save(elegida, Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        Dim codigos As String() = Nothing
        Dim rojo As Boolean() = Nothing
        Dim visto As Date = Date.MaxValue

        Dim carpeta As String = Imagenes(Sub(i)
                                             ' Mono's file dialog: the file name box (the editable
                                             ' combo) and its Open button, a second after it shows:
                                             ' closing it while its thread still makes thumbnails of
                                             ' the JPEGs it lists deadlocks.
                                             AlMostrarDialogo(Sub(d)
                                                                  If visto = Date.MaxValue Then visto = Now
                                                                  If Now < visto.AddSeconds(1) Then Exit Sub
                                                                  Dim controles = d.Controls.Cast(Of Control)
                                                                  controles.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = elegida
                                                                  controles.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
                                                              End Sub)
                                             Lanzar(i.DataGridView1, "OnCellClick", New DataGridViewCellEventArgs(2, 2))
                                             codigos = i.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToArray
                                             rojo = i.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.Cells(3).Value, Drawing.Bitmap).GetPixel(30, 30).G < 80).ToArray
                                             i.Close()
                                         End Sub)

        Assert.Equal({"P002", "P001", "P003"}, codigos)
        Assert.Equal({False, False, True}, rojo)
        Using guardada As Drawing.Image = Drawing.Image.FromFile(Path.Combine(carpeta, "P003.jpg"))
            Assert.Equal(Drawing.Imaging.ImageFormat.Jpeg, guardada.RawFormat)
            Assert.Equal(New Drawing.Size(120, 90), guardada.Size)
        End Using
    End Sub

    <Fact>
    Public Sub ImagenBuscaPorDescripcionAlPulsarEnter()
        Dim elegido As String = Nothing

        Imagenes(Sub(i)
                     i.RadioButton2.Checked = True
                     i.txtBusqueda.Text = "HARINA"
                     Lanzar(i.txtBusqueda, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
                     elegido = CStr(i.DataGridView1.CurrentRow.Cells(0).Value)
                     i.Close()
                 End Sub)

        Assert.Equal("P003", elegido)
    End Sub

    <Fact>
    Public Sub ReConectarConClaveErradaLoDiceYNoDejaAceptar()
        CrearArchivoConfiguracionBD(sql.Servidor, "VISOR", "sa", "Visor2026", "0")
        Dim f As frmVisordePrecios = Principal()
        Dim titulos As List(Of String) = Avisos()
        Dim habilitados As Boolean() = Nothing

        Abrir(Of frmReConectar)(AddressOf f.cmdReConectar.PerformClick,
                                Sub(r)
                                    r.txtPasswordTelreLia.Text = "Otra2026"
                                    r.cmdProbar.PerformClick()
                                    habilitados = {r.cmdProbar.Enabled, r.cmdAceptar.Enabled}
                                    r.Close()
                                End Sub)

        Assert.Single(titulos)
        Assert.Equal({True, False}, habilitados)
    End Sub

    <Fact>
    Public Sub ReConectarProbadaReescribeLaConfiguracion()
        CrearArchivoConfiguracionBD("127.0.0.1,1", "VIEJA", "viejo", "clave", "0")
        ' Shown without a modal loop of its own, so that the exception below leaves only the
        ' message's.
        Dim f As New frmReConectar
        f.Show()
        Assert.Equal({"127.0.0.1,1", "VIEJA", "viejo", "clave"}, {f.txtServidorTelreLia.Text, f.txtNombreBDTelreLia.Text, f.txtUsuarioTelreLia.Text, f.txtPasswordTelreLia.Text})
        Dim titulos As New List(Of String)
        ' Aceptar ends the process after its last message; leaving that message with an exception
        ' skips the End.
        AlMostrarDialogo(Sub(m)
                             titulos.Add(m.Text)
                             m.Close()
                             If m.Text = "Informe de Sistema" Then Throw New OperationCanceledException()
                         End Sub)

        f.txtServidorTelreLia.Text = sql.Servidor
        f.txtNombreBDTelreLia.Text = "VISOR"
        f.txtUsuarioTelreLia.Text = "sa"
        f.txtPasswordTelreLia.Text = "Visor2026"
        f.cmdProbar.PerformClick()
        Assert.True(f.cmdAceptar.Enabled)
        Assert.Throws(Of OperationCanceledException)(Sub() f.cmdAceptar.PerformClick())
        ' Lets the broken modal loop unwind, or the next message box of the run returns unshown.
        Application.DoEvents()

        Assert.Equal(2, titulos.Count)
        f.Dispose()
        CadenaConexTelreLia = ""
        LeerArchivoConfiguracionBD()
        Assert.Equal(sql.Cadena, CadenaConexTelreLia)
        Assert.Equal("0", BDvarParam)
    End Sub

End Class
