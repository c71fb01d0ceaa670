Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' BaseDatos over SqlClient against the SQL Server stand-in, and the first-run registration against
''' the activation portal stand-in (started by .ci/run, answering at UrlWeb's host).
''' </summary>
Public Class DatabaseTests
    Implements IClassFixture(Of ServidorSql)

    Private ReadOnly sql As ServidorSql

    Public Sub New(ByVal servidor As ServidorSql)
        sql = servidor
    End Sub

    <Fact>
    Public Sub ProbarConexionAceptaElLoginDelServidor()
        Assert.True(ProbarConexion(sql.Cadena))
    End Sub

    <Theory>
    <InlineData("Otra2026", False)>
    <InlineData("Visor2026", True)>
    Public Sub ProbarConexionFallaConClaveErradaOPuertoCerrado(ByVal clave As String, ByVal puertoCerrado As Boolean)
        Dim servidor As String = sql.Servidor
        If puertoCerrado Then
            Dim escucha As New TcpListener(IPAddress.Loopback, 0)
            escucha.Start()
            servidor = "127.0.0.1," & CType(escucha.LocalEndpoint, IPEndPoint).Port
            escucha.Stop()
        End If

        Assert.False(ProbarConexion("Data Source=" & servidor & ";Initial Catalog=VISOR;User ID =sa;Password=" & clave & ";Connect Timeout=3"))
    End Sub

    <Fact>
    Public Sub HacerQueryLeeConParametros()
        Dim producto As DataTable = HacerQuery("SELECT CodProd, Descrip, Precio1 FROM SAPROD WHERE CodProd = @CodProd", sql.Cadena, New SqlClient.SqlParameter("@CodProd", "P002"))

        Assert.Equal(1, producto.Rows.Count)
        Assert.Equal("ACEITE 1L", producto.Rows(0)("Descrip"))
        Assert.Equal(146.0, CDbl(producto.Rows(0)("Precio1")))
    End Sub

    <Fact>
    Public Sub HacerQueryEscribeLoQueLaLecturaSiguienteVe()
        HacerQuery("UPDATE SADEPO SET Inactivo='1' where CodUbic='02'", sql.Cadena)

        Dim activos As DataTable = HacerQuery("SELECT * FROM SADEPO where Inactivo=0", sql.Cadena)
        Assert.Equal({"01"}, activos.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("CodUbic"))))
    End Sub

    <Fact>
    Public Sub BuscarDatosSaintCargaLaEmpresaDeSACONF()
        CadenaConexTelreLia = sql.Cadena
        NombreSaint = "" : LicSaint = "" : Factor = 0 : Factorm = 0 : VersionSaint = 0

        BuscarDatosSaint()

        Assert.Equal("COMERCIAL DEMO C.A.", NombreSaint)
        Assert.Equal("PRIC00012345", LicSaint)
        Assert.Equal(36.5, Factor)
        Assert.Equal(36.5, Factorm)
        Assert.Equal(9, VersionSaint)
    End Sub

    <Fact>
    Public Sub ElPortalDaLosDatosDelUsuarioYNiegaLaLicencia()
        NuevoDirectorio()
        Dim avisos As New List(Of String)
        Dim reloj As Timer = CerrarAvisos(avisos)
        Dim f As New frmConectarBD
        Dim a As New frmActivarSistema
        Try
            f.Show()
            f.txtServidorGranGardano.Text = sql.Servidor
            f.txtNombreBDGranGardano.Text = "VISOR"
            f.txtUsuarioGranGardano.Text = "sa"
            f.txtPasswordGranGardano.Text = "Visor2026"
            f.cmdProbar.PerformClick()
            f.txtLogin.Text = "nadie" ' a login the portal doesn't hold is a bad one
            f.cmdLogin.PerformClick()
            Assert.Equal({"Visor", "Sistemas"}, avisos) ' Probar's success, then the bad login
            f.txtLogin.Text = "demo"
            f.cmdLogin.PerformClick()

            Assert.Equal({"COMERCIAL DEMO C.A.", "demo@example.com", "0414-5550101"}, {f.txtCompañia.Text, f.txtEmail.Text, f.txtTelefono.Text})
            Assert.True(f.cmdAceptar.Enabled)
            ' Its Aceptar would end the process when the registration is refused;
            ' frmActivarSistema's Verificar Licencia sends GuardarLicencia the same and stays.
            f.Hide()
            BuscarDatosSaint()
            a.Show()
            For vez As Integer = 3 To 5 ' each request frees its connection: none waits for one
                Dim tiempo As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
                a.cmdBuscarActivacion.PerformClick()

                Assert.InRange(tiempo.Elapsed.TotalSeconds, 0, 20)
                Assert.Equal(vez, avisos.Count)
                Assert.True(a.cmdBuscarActivacion.Enabled) ' given back only when the registration failed
            Next
        Finally
            reloj.Stop()
            f.Hide() ' closing it would end the process, as its FormClosing does
            a.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Closes each message box as soon as it opens (the only modal forms here) and notes its caption.
    ''' </summary>
    Private Shared Function CerrarAvisos(ByVal titulos As List(Of String)) As Timer
        Dim reloj As New Timer With {.Interval = 100}
        AddHandler reloj.Tick, Sub()
                                   For Each m As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                       titulos.Add(m.Text)
                                       m.Close()
                                   Next
                               End Sub
        reloj.Start()
        Return reloj
    End Function

End Class
