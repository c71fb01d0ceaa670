Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' What the tests share: a scratch working directory, the program's saved settings, a message
''' pump for the forms, and the SQL Server stand-in.
''' </summary>
Friend Module Prueba

    ''' <summary>
    ''' Makes an empty directory the working directory, where the program keeps configuracion.ini,
    ''' config.lic and Imagen\, and clears the program's saved settings.
    ''' </summary>
    Function NuevoDirectorio() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "app-tests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(d)
        Environment.CurrentDirectory = d
        Try
            DeleteSetting("Garrarix_Vysor")
        Catch ex As ArgumentException
        End Try
        Return d
    End Function

    ''' <summary>
    ''' Shows the main window, the default instance the program opens.
    ''' </summary>
    Function Principal() As frmVisordePrecios
        Dim f As frmVisordePrecios = Global.My.MyProject.Forms.frmVisordePrecios
        f.Show()
        Return f
    End Function

    ''' <summary>
    ''' Pumps window messages until the condition holds or the time is up.
    ''' </summary>
    Function Esperar(ByVal condicion As Func(Of Boolean), Optional ByVal segundos As Double = 10) As Boolean
        Dim fin As Date = Now.AddSeconds(segundos)
        Do Until condicion() OrElse Now > fin
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return condicion()
    End Function

    ''' <summary>
    ''' Runs the action on the first shown form of type T, from inside the modal loop of the call
    ''' that opens it (ShowDialog blocks the test otherwise).
    ''' </summary>
    Sub AlAbrirse(Of T As Form)(ByVal accion As Action(Of T))
        Dim reloj As New Timer With {.Interval = 100}
        AddHandler reloj.Tick, Sub()
                                   Dim f As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible)
                                   If f IsNot Nothing Then
                                       reloj.Stop()
                                       accion(f)
                                   End If
                               End Sub
        reloj.Start()
    End Sub

End Module

''' <summary>
''' The SQL Server stand-in (stubs/SqlServer/server.py, copied beside the tests) on a free loopback port, with a fresh
''' in-memory accounting database made from its schema.sql.
''' </summary>
Public NotInheritable Class ServidorSql
    Implements IDisposable

    Public ReadOnly Servidor As String
    Public ReadOnly Cadena As String
    Private ReadOnly proceso As Process

    Public Sub New()
        Dim escucha As New TcpListener(IPAddress.Loopback, 0)
        escucha.Start()
        Dim puerto As Integer = CType(escucha.LocalEndpoint, IPEndPoint).Port
        escucha.Stop()

        Dim script As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServer", "server.py")
        proceso = Process.Start(New ProcessStartInfo("python3", """" & script & """ --port " & puerto) With {.UseShellExecute = False})

        Servidor = "127.0.0.1," & puerto
        Cadena = "Data Source=" & Servidor & ";Initial Catalog=VISOR;User ID =sa;Password=Visor2026"
        Dim fin As Date = Now.AddSeconds(15)
        Do Until ProbarConexion(Cadena) OrElse Now > fin
            Threading.Thread.Sleep(200)
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        proceso.Kill()
        proceso.WaitForExit()
    End Sub
End Class
