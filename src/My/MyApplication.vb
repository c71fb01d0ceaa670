Namespace My
''' <summary>
''' The start: IniciarSistema runs first; the main window (the default instance of
''' frmVisordePrecios, which CargarGrid1 and frmParametros fill) opens only when it succeeds.
''' </summary>
Partial Friend Class MyApplication

    Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
        e.Cancel = Not Global.Visor.IniciarSistema()
    End Sub

    Protected Overrides Sub OnCreateMainForm()
        Me.MainForm = Global.Visor.frmVisordePrecios
    End Sub

End Class
End Namespace
