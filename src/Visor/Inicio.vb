Namespace Visor
''' <summary>
''' The program's start, run by My.Application before the main window opens.
''' </summary>
Module Inicio

    ''' <summary>
    ''' Reads the database and licence files, loads the accounting database's data and checks the
    ''' activation. False when the activation is missing or spent: frmActivarSistema has then been
    ''' shown and the main window must not open. The main window applies the saved settings and
    ''' fills its warehouse grid when it loads.
    ''' </summary>
    Public Function IniciarSistema() As Boolean
        LeerArchivoConfiguracionBD()
        LeerArchivoConfiguracionLIC()
        BuscarDatosSaint()
        CodUsuarioWEB = CInt(GetSetting("Garrarix_Vysor", "Counts", "CodUsuarioWEB", "0"))

        If Not LicenciaActiva() Then
            Dim f As New frmActivarSistema
            f.ShowDialog()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Days left from the database's date to the stored FechaVencimientoWEB; True while some
    ''' are left. No stored date is no activation.
    ''' </summary>
    Public Function LicenciaActiva() As Boolean
        Dim vencimiento As String = GetSetting("Garrarix_Vysor", "Counts", "FechaVencimientoWEB", "")
        If vencimiento = "" Then Return False

        FechaDiaWEB = Format(BuscarFechaLocal(), "yyyy-MM-dd")
        FechaVencimientoWEB = CDate(vencimiento)
        varDiasActivos = DateDiff(DateInterval.Day, FechaDiaWEB, FechaVencimientoWEB)
        Return varDiasActivos > 0
    End Function

End Module
End Namespace
