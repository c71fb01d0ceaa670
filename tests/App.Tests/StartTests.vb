''' <summary>
''' The program's start (IniciarSistema) as far as it runs headless.
''' </summary>
Public Class StartTests
    Implements IClassFixture(Of ServidorSql)

    ''' <summary>
    ''' xUnit shares one ServidorSql among this class's tests; it supplies the server name and the
    ''' connection string they expect.
    ''' </summary>
    Private ReadOnly sql As ServidorSql

    Public Sub New(ByVal servidor As ServidorSql)
        sql = servidor
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub SinConfiguracionLegibleAbreConectarBD(ByVal ilegible As Boolean)
        NuevoDirectorio()
        Dim archivo As String = Environment.CurrentDirectory & "\configuracion.ini"
        ' With True the five lines follow CrearArchivoConfiguracionBD's argument order, but the
        ' fourth line is not ciphertext, so reading the file must fail.
        If ilegible Then File.WriteAllText(archivo, "SERVIDOR" & vbCrLf & "VISOR" & vbCrLf & "sa" & vbCrLf & "no cifrado" & vbCrLf & "0" & vbCrLf)
        ' Every way out of its dialog runs its FormClosing, which ends the process; an exception
        ' thrown from inside the dialog's loop leaves it without that.
        AlAbrirse(Of frmConectarBD)(Sub(f)
                                        f.Dispose()
                                        ' The form's Name goes out in the exception, so the test
                                        ' can tell which dialog opened.
                                        Throw New OperationCanceledException(f.Name)
                                    End Sub)

        Dim abierto = Assert.Throws(Of OperationCanceledException)(Sub() LeerArchivoConfiguracionBD())
        ' Lets the broken modal loop unwind, or the next message box of the run returns unshown.
        Application.DoEvents()

        Assert.Equal("frmConectarBD", abierto.Message)
        ' After reading, no configuration file is left, whether it was unreadable or never there.
        Assert.False(File.Exists(archivo))
    End Sub

    <Fact>
    Public Sub ConActivacionVigenteLeeArchivosYBaseDeDatos()
        NuevoDirectorio()
        CrearArchivoConfiguracionBD(sql.Servidor, "VISOR", "sa", "Visor2026", "0")
        ' The activation date is stored 30 days ahead, so the start treats it as current.
        SaveSetting("Garrarix_Vysor", "Counts", "FechaVencimientoWEB", CStr(Today.AddDays(30)))

        ' True means the start got past activation; the values below are what it loaded from the
        ' file, the database and the stored date.
        Assert.True(IniciarSistema())

        Assert.Equal(sql.Cadena, CadenaConexTelreLia)
        Assert.Equal("J000000000", RIFLIC)
        Assert.Equal("COMERCIAL DEMO C.A.", NombreSaint)
        Assert.Equal(36.5, Factor)
        ' These are the 30 days left until the date saved above.
        Assert.Equal(30, varDiasActivos)
    End Sub

    <Theory>
    <InlineData(Nothing)>
    <InlineData(-1)>
    Public Sub SinActivacionAbreActivarSistemaYNoSigue(ByVal dias As Integer?)
        NuevoDirectorio()
        CrearArchivoConfiguracionBD(sql.Servidor, "VISOR", "sa", "Visor2026", "0")
        ' Nothing stores no date, and -1 stores yesterday's, so in both cases activation is
        ' missing or expired.
        If dias.HasValue Then SaveSetting("Garrarix_Vysor", "Counts", "FechaVencimientoWEB", CStr(Today.AddDays(dias.Value)))
        Dim abierto As Boolean = False
        AlAbrirse(Of frmActivarSistema)(Sub(f)
                                            abierto = True
                                            f.cmdSalir.PerformClick()
                                        End Sub)

        ' Salir on the activation dialog must stop the start before the main window is created.
        Assert.False(IniciarSistema())

        Assert.True(abierto)
        Assert.Empty(Application.OpenForms.OfType(Of frmVisordePrecios))
    End Sub

    <Fact>
    Public Sub LicenciaIlegibleSeBorraYAbreActivarSistema()
        NuevoDirectorio()
        ' This licence file cannot be decrypted.
        File.WriteAllText(Environment.CurrentDirectory & "\config.lic", "no cifrado" & vbCrLf)
        Dim abierto As Boolean = False
        ' The violation message box comes first, then the activation dialog.
        AlAbrirse(Of Form)(Sub(m) m.Close())
        AlAbrirse(Of frmActivarSistema)(Sub(f)
                                            abierto = True
                                            f.cmdSalir.PerformClick()
                                        End Sub)

        ' Only the licence reader runs here, without IniciarSistema.
        LeerArchivoConfiguracionLIC()

        Assert.True(abierto)
        ' The unreadable licence is deleted once it has been reported.
        Assert.False(File.Exists(Environment.CurrentDirectory & "\config.lic"))
    End Sub

End Class
