Namespace Visor
Module ModulePrincipal
    ''' <summary>
    ''' Both connections are created empty when the module loads; nothing in this module opens them
    ''' or gives them a connection string.
    ''' </summary>
    Public Cnn As New SqlClient.SqlConnection
    Public Cnnn As New SqlClient.SqlConnection
    Public strSqlSelect As SqlClient.SqlCommand
    Public cedulapac As Integer
    Public nombrepac As String
    ''' <summary>
    ''' LeerArchivoConfiguracionBD fills the server, database, user and password values and
    ''' BDvarParam from configuracion.ini, reading one line each in that order.
    ''' </summary>
    Public BDServerTelreLia As String = ""
    Public BDNameTelreLia As String = ""
    Public BDUserTelreLia As String = ""
    Public BDpassTelreLia As String = ""
    Public BDPortTelreLia As String = ""
    Public BDvarParam As String = ""
    Public IPMaquinaConfigurada As String = ""
    Public VersionConfiguradaBD As String = ""
    Public valor As Integer = 0
    Public Cursor_Pointer As New Object
    Public NombreUsuarioConfigurado As String = ""
    Public LoginUsuarioConfigurado As String = ""
    Public varDatosMaquina As String = ""
    ''' <summary>
    ''' Declared as Object but assigned a String by LeerArchivoConfiguracionBD. It stays empty until
    ''' that method succeeds, so BuscarDatosSaint, which passes it to HacerQuery, depends on the
    ''' configuration being read first.
    ''' </summary>
    Public CadenaConexTelreLia As Object = ""
    ''' <summary>
    ''' These four values and varFechaFIN come from decrypting the five lines of config.lic in
    ''' LeerArchivoConfiguracionLIC. LeerArchivoMAC later overwrites MACLIC with the value from
    ''' data.dat.
    ''' </summary>
    Public RIFLIC As String = ""
    Public NOMLIC As String = ""
    Public SERIALLIC As String = ""
    Public MACLIC As String = ""
    Public tempDifTabla As String = ""
    Public PAIS As String = ""
    Public MONEDA As String = ""
    ''' <summary>
    ''' These initial values are the same placeholders that LeerArchivoConfiguracionPrinter restores
    ''' when configprinter.ini is missing. "Seleccione una Impresora..." is also the first entry
    ''' that obtener_impresoras adds to a list.
    ''' </summary>
    Public printerGuia As String = "Seleccione una Impresora..."
    Public printerEtiqueta As String = "Seleccione una Impresora..."
    Public printerReporte As String = "Seleccione una Impresora..."
    Public printerBalanza As String = ""
    Public printerCom As String = "Seleccione..."
    Public NombreSaint As String = ""
    Public LicSaint As String = ""
    Public serial As Double
    Public FechaActivacionWEB As Date
    Public FechaVencimientoWEB As Date
    Public FechaDiaWEB As Date
    Public CodUsuarioWEB As Integer = 0
    Public varFechaVencimientoLIC As String = ""
    Public varFechaFIN As String = ""
    Public Factor As Double = 0
    Public Factorm As Double = 0
    Public VersionSaint As Integer = 0
    Public CodUsua As String = ""
    Public UsuarioSaint As String = ""
    Public varTimer As Integer = 5
    Public varDiasActivos As Integer
    Public varEtiquetaTotal As String = "Total a Pagar"
    Public UrlWeb As String = "http://portal-activacion.example/"

    ''' <summary>
    ''' Each value is read once, when the module is first used. Point.ToString and Size.ToString
    ''' give text such as "{X=0,Y=0}" and "{Width=1920, Height=1040}", while wi and he hold the bare
    ''' numbers, for example "1920" and "1040".
    ''' </summary>
    Public LocationM As String = Screen.PrimaryScreen.WorkingArea.Location.ToString
    Public SizeM As String = Screen.PrimaryScreen.WorkingArea.Size.ToString
    Public wi As String = Screen.PrimaryScreen.WorkingArea.Size.Width.ToString
    Public he As String = Screen.PrimaryScreen.WorkingArea.Size.Height.ToString

    Sub BuscarDatosSaint()
        Dim tabla As New DataTable
        Dim st As String

        st = "SELECT Descrip,Nroserial,Factor,FactorM,IdVersion FROM SACONF"

        ' Copy gives this method its own table, independent of the one HacerQuery returns. Only
        ' row 0 is used, and if the query returns no rows, every Saint global keeps its previous
        ' value.
        tabla = HacerQuery(st, CadenaConexTelreLia).Copy
        If tabla.Rows.Count > 0 Then

            ' Each Item returns an Object that is converted implicitly to the field's type. A
            ' DBNull in any column raises a cast exception that this method does not catch.
            NombreSaint = tabla.Rows(0).Item("Descrip")
            LicSaint = tabla.Rows(0).Item("Nroserial")
            Factor = tabla.Rows(0).Item("Factor")
            ' The query selects "FactorM", but this lookup uses "Factorm". The lookup still works
            ' because DataRow column names fall back to a case-insensitive match.
            Factorm = tabla.Rows(0).Item("Factorm")
            VersionSaint = tabla.Rows(0).Item("IdVersion")


        End If
    End Sub
    ''' <summary>
    ''' sender is late-bound and must expose an Items collection with Add, as a ComboBox does. The
    ''' placeholder goes in first, so installed printers start at index 1. The list is not cleared,
    ''' so calling this twice on the same control adds every entry twice.
    ''' </summary>
    Sub obtener_impresoras(ByVal sender As Object)

        Dim contador_impresoras As Integer = 0
        Dim ImpresoraDefault As Printing.PrintDocument
        Dim NombreImpresora As String

        ImpresoraDefault = New Printing.PrintDocument
        NombreImpresora = ""
        sender.Items.Add("Seleccione una Impresora...")

        ' With no installed printers, the upper bound is -1, the loop body never runs and only the
        ' placeholder remains.
        For contador_impresoras = 0 To Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1

            sender.Items.Add(Drawing.Printing.PrinterSettings.InstalledPrinters.Item(contador_impresoras).ToString)
        Next

    End Sub

    Public Sub LeerArchivoConfiguracionPrinter()

        Dim varRutaEscritorio As String = Environment.CurrentDirectory
        ' The path depends on Environment.CurrentDirectory, not on the executable's folder, so
        ' changing the working directory changes which file is read. The same applies to every
        ' other file in this module.
        Dim varRutaArchivo As String = "" & varRutaEscritorio & "\configprinter.ini"

        If System.IO.File.Exists(varRutaArchivo) Then
            Dim objStreamReader As New System.IO.StreamReader(varRutaArchivo)
            ' The line order must match CrearArchivoConfiguracionPrinter. If the file has fewer
            ' than five lines, ReadLine returns Nothing for the missing ones and those globals
            ' become Nothing.
            printerGuia = objStreamReader.ReadLine()
            printerEtiqueta = objStreamReader.ReadLine()
            printerReporte = objStreamReader.ReadLine()
            printerBalanza = objStreamReader.ReadLine()
            printerCom = objStreamReader.ReadLine()

            objStreamReader.Close()
        Else
            printerGuia = "Seleccione una Impresora..."
            printerEtiqueta = "Seleccione una Impresora..."
            printerReporte = "Seleccione una Impresora..."
            printerBalanza = ""
            printerCom = "Seleccione..."

        End If
    End Sub


    ''' <summary>
    ''' The parameters are untyped Objects. The balanza and COM lines are taken from the current
    ''' globals, so set those before calling. An existing file is overwritten.
    ''' </summary>
    Public Sub CrearArchivoConfiguracionPrinter(ByVal varPrinterGuia, ByVal varPrinterEtiqueta, ByVal varPrinterReporte)

        Dim objStreamWriter As System.IO.StreamWriter
        Dim varRutaEscritorio As String = Environment.CurrentDirectory
        Dim varRutaArchivo As String = "" & varRutaEscritorio & "\configprinter.ini"

        objStreamWriter = New System.IO.StreamWriter(varRutaArchivo)


        objStreamWriter.WriteLine(varPrinterGuia)
        objStreamWriter.WriteLine(varPrinterEtiqueta)
        objStreamWriter.WriteLine(varPrinterReporte)
        objStreamWriter.WriteLine(printerBalanza)
        objStreamWriter.WriteLine(printerCom)
        objStreamWriter.Flush()
        objStreamWriter.Close()
    End Sub


    Public Sub LeerArchivoConfiguracionBD()
        Dim varRutaEscritorio As String = Environment.CurrentDirectory
        Dim varRutaArchivo As String = "" & varRutaEscritorio & "\configuracion.ini"
        Dim desencriptador As New Simple3Des("<clave-cifrado>")

        ' In this branch the method shows frmConectarBD modally and does not build
        ' CadenaConexTelreLia itself.
        If Not System.IO.File.Exists(varRutaArchivo) Then
            If Not System.IO.File.Exists(varRutaArchivo) Then

                Dim f1 As New frmConectarBD
                f1.ShowDialog()
            End If
        Else
            Dim objStreamReader As New System.IO.StreamReader(varRutaArchivo)


            Try
                BDServerTelreLia = objStreamReader.ReadLine()
                BDNameTelreLia = objStreamReader.ReadLine()
                BDUserTelreLia = objStreamReader.ReadLine()
                ' Only the password line is encrypted; the other four lines are plain text. The
                ' fifth line goes into BDvarParam.
                BDpassTelreLia = desencriptador.DecryptData(objStreamReader.ReadLine())
                BDvarParam = objStreamReader.ReadLine()

            Catch ex As Exception
                objStreamReader.Close()
                System.IO.File.Delete(varRutaArchivo)
                Dim frmconfigBD As New frmConectarBD
                frmconfigBD.ShowDialog()

            End Try

            ' With server "SRV", database "DB", user "u1" and password "p", the result is "Data
            ' Source=SRV;Initial Catalog=DB;User ID =u1;Password=p".
            CadenaConexTelreLia = "Data Source=" & BDServerTelreLia & ";Initial Catalog=" & BDNameTelreLia & ";User ID =" & BDUserTelreLia & ";Password=" & BDpassTelreLia & ""

            objStreamReader.Close()
        End If
    End Sub

    Public Sub BorrarArchivosMaestro(varNombreArchivo As String)
        Dim varRutaEscritorio As String = Environment.CurrentDirectory
        ' The file name gets ".txt" appended and is looked up in the ImportFiles subfolder of the
        ' current directory.
        Dim varRutaArchivo As String = "" & varRutaEscritorio & "\ImportFiles\" & varNombreArchivo & ".txt"

        If System.IO.File.Exists(varRutaArchivo) Then

            Try
                ' The file is sent to the Recycle Bin rather than removed permanently. Any
                ' exception is discarded, so a failed delete goes unreported to the caller.
                My.Computer.FileSystem.DeleteFile(varRutaEscritorio & "\ImportFiles\" & varNombreArchivo & ".txt", FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
            Catch ex As Exception
            End Try

        End If


    End Sub

    Public Sub LeerArchivoConfiguracionLIC()
        Dim varRutaEscritorio As String = Environment.CurrentDirectory
        Dim varRutaArchivo As String = "" & varRutaEscritorio & "\config.lic"
        Dim desencriptador As New Simple3Des("<clave-cifrado>")
        Dim Fecha As Date = Now

        ' ObtenerMac is called before the file check, so varDatosMaquina is refreshed on every
        ' call, including the recursive one.
        varDatosMaquina = ObtenerMac()

        If Not System.IO.File.Exists(varRutaArchivo) Then
            ' When config.lic is missing, a demonstration license is written with the current
            ' moment as its end date. The Date is converted to text with the current culture's
            ' format when passed to the String parameter. The recursive call then finds the file
            ' and takes the Else branch.
            CrearArchivoConfiguracionLIC("J000000000", "SISTEMA DEMOSTRACIÓN", "PRIC00000000", varDatosMaquina, Fecha)
            LeerArchivoConfiguracionLIC()
        Else
            Dim objStreamReader As New System.IO.StreamReader(varRutaArchivo)

            Try
                ' The decryption order is RIF, name, serial, MAC and end date, which mirrors the
                ' write order in CrearArchivoConfiguracionLIC.
                RIFLIC = desencriptador.DecryptData(objStreamReader.ReadLine())
                NOMLIC = desencriptador.DecryptData(objStreamReader.ReadLine())
                SERIALLIC = desencriptador.DecryptData(objStreamReader.ReadLine())
                MACLIC = desencriptador.DecryptData(objStreamReader.ReadLine())
                varFechaFIN = desencriptador.DecryptData(objStreamReader.ReadLine())

            Catch ex As Exception
                objStreamReader.Close()
                System.IO.File.Delete(varRutaArchivo)
                Dim frmconfigLIC As New frmActivarSistema
                MsgBox("Violación de Contrato de Licencia. Debe activar el Sistema.", MsgBoxStyle.Critical)
                frmconfigLIC.ShowDialog()

            End Try

            objStreamReader.Close()
        End If

    End Sub


    Public Sub LeerArchivoMAC()
        Dim varRutaEscritorio As String = Environment.CurrentDirectory
        Dim varRutaArchivo As String = "" & varRutaEscritorio & "\data.dat"
        Dim desencriptador As New Simple3Des("<clave-cifrado>")

        ' If data.dat is missing, the process ends immediately after the message, because End
        ' terminates the application.
        If Not System.IO.File.Exists(varRutaArchivo) Then

            If Not System.IO.File.Exists(varRutaArchivo) Then
                MsgBox("El Sistema ha sido violentado. Para mayor información comuniquese con el proveedor...", MsgBoxStyle.Critical, "Informe de Sistema")
                End
            End If
        Else
            Dim objStreamReader As New System.IO.StreamReader(varRutaArchivo)
            ' Only the first line is read and decrypted. This call sits outside the Try, so its
            ' exceptions go to the caller.
            MACLIC = desencriptador.DecryptData(objStreamReader.ReadLine())

            Try

            Catch ex As Exception
                objStreamReader.Close()
                My.Computer.FileSystem.DeleteFile(varRutaArchivo, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                Dim frmconfigBD As New frmConectarBD
                frmconfigBD.ShowDialog()

            End Try
            objStreamReader.Close()

        End If

    End Sub

    Public Sub CrearArchivoConfiguracionBD(ByVal varBDServerTelreLia As String, ByVal varBDNameTelreLia As String, ByVal varBDUserTelreLia As String, ByVal varBDpassTelreLia As String, ByVal varParam As String)
        ' The password is the only value that is encrypted. The line layout must stay in step with
        ' the read order in LeerArchivoConfiguracionBD.
        Dim encriptador As New Simple3Des("<clave-cifrado>")
        Dim objStreamWriter As System.IO.StreamWriter
        Dim varEnBDNameTelreLia As String
        Dim varEnBDServerTelreLia As String
        Dim varEnBDUserTelreLia As String
        Dim varEnBDpassTelreLia As String
        Dim varEnParam As String
        Dim varRutaEscritorio As String = Environment.CurrentDirectory
        Dim varRutaArchivo As String = "" & varRutaEscritorio & "\configuracion.ini"

        objStreamWriter = New System.IO.StreamWriter(varRutaArchivo)

        varEnBDServerTelreLia = varBDServerTelreLia
        varEnBDNameTelreLia = varBDNameTelreLia
        varEnBDUserTelreLia = varBDUserTelreLia
        varEnBDpassTelreLia = varBDpassTelreLia
        varEnParam = varParam

        objStreamWriter.WriteLine(varEnBDServerTelreLia)
        objStreamWriter.WriteLine(varEnBDNameTelreLia)
        objStreamWriter.WriteLine(varEnBDUserTelreLia)
        objStreamWriter.WriteLine(encriptador.EncryptData(varEnBDpassTelreLia))
        objStreamWriter.WriteLine(varEnParam)
        objStreamWriter.Flush()
        objStreamWriter.Close()


    End Sub
    'Parámetros de configuracion del sistema
    Public Sub CrearArchivoConfiguracionLIC(ByVal varRif As String, ByVal varRazonSocial As String, ByVal varSerialLic As String, varSerialMAC As String, ByVal varFechaVencimiento As String)
        ' Every one of the five lines is encrypted, in the order that LeerArchivoConfiguracionLIC
        ' decrypts them. An existing config.lic is overwritten.
        Dim encriptador As New Simple3Des("<clave-cifrado>")
        Dim objStreamWriter As System.IO.StreamWriter
        Dim varEnRIFLIC As String
        Dim varEnNOMLIC As String
        Dim varEnSERIALLIC As String
        Dim varEnMACLIC As String
        Dim varEnFECHAF As String
        Dim varRutaEscritorio As String = Environment.CurrentDirectory
        Dim varRutaArchivo As String = "" & varRutaEscritorio & "\config.lic"

        objStreamWriter = New System.IO.StreamWriter(varRutaArchivo)

        varEnRIFLIC = varRif
        varEnNOMLIC = varRazonSocial
        varEnSERIALLIC = varSerialLic
        varEnMACLIC = varSerialMAC
        ' The date text is trimmed before encryption, so surrounding spaces never reach the file.
        varEnFECHAF = varFechaVencimiento.Trim
        objStreamWriter.WriteLine(encriptador.EncryptData(varEnRIFLIC))
        objStreamWriter.WriteLine(encriptador.EncryptData(varEnNOMLIC))
        objStreamWriter.WriteLine(encriptador.EncryptData(varEnSERIALLIC))
        objStreamWriter.WriteLine(encriptador.EncryptData(varEnMACLIC))
        objStreamWriter.WriteLine(encriptador.EncryptData(varEnFECHAF))

        objStreamWriter.Flush()
        objStreamWriter.Close()


    End Sub

    ''' <summary>
    ''' The parameter shadows the module-level varDatosMaquina. The value written is the one passed
    ''' in, stored as a single encrypted line that LeerArchivoMAC reads back.
    ''' </summary>
    Public Sub CrearArchivoMAC(ByVal varDatosMaquina As String)
        Dim encriptador As New Simple3Des("<clave-cifrado>")
        Dim objStreamWriter As System.IO.StreamWriter
        Dim varEnDatosMaquina As String
        Dim varRutaEscritorio As String = Environment.CurrentDirectory
        Dim varRutaArchivo As String = "" & varRutaEscritorio & "\data.dat"

        objStreamWriter = New System.IO.StreamWriter(varRutaArchivo)
        varEnDatosMaquina = varDatosMaquina
        objStreamWriter.WriteLine(encriptador.EncryptData(varEnDatosMaquina))


        objStreamWriter.Flush()
        objStreamWriter.Close()

    End Sub

    Public Function FechaMysql(mskFecha As String) As String
        Dim V_Resp As String
        Dim temp As String = ""

        ' The first four characters decide the layout. If they are numeric, the input is treated
        ' as year-first; otherwise it is treated as day-first.
        temp = Left(mskFecha, 4)

        If IsNumeric(temp) Then
            ' For year-first input, characters 1–4 become the year, characters 6–7 the month and
            ' the last two the day. One separator is assumed at position 5, so "yyyy/mm/dd"
            ' becomes "yyyy-mm-dd".
            V_Resp = Left(mskFecha, 4) & "-" & Mid(mskFecha, 6, 2) & "-" & Right(mskFecha, 2)
        Else
            ' For day-first input, the last four characters become the year, characters 4–5 the
            ' month and the first two the day. So "dd/mm/yyyy" becomes "yyyy-mm-dd", which assumes
            ' two-digit day and month fields with single separators.
            V_Resp = Right(mskFecha, 4) & "-" & Mid(mskFecha, 4, 2) & "-" & Left(mskFecha, 2)
        End If
        FechaMysql = V_Resp
        Return V_Resp


    End Function

End Module
End Namespace
