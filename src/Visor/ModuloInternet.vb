Imports System.Net
Imports System.IO
Imports System.Threading
Imports Newtonsoft.Json
Imports System.Text

Namespace Visor
''' <summary>
''' Holds the client's network helpers and its master-data sync. The Cargar* routines download one
''' pipe-delimited text file per table name into ImportFiles under the working directory.
''' CargarBaseDeDatosLocalMaestros then bulk-loads that file into a staging table and merges it into
''' the local table of the same name. The sincronizador routines keep one row per machine IP in
''' t_a_sincronizador and use those rows as a shared lock with a two-minute expiry. All SQL runs
''' through BaseDatos on CadenaConexTelreLia.
''' </summary>
Module ModuloInternet

    ''' <summary>
    ''' Result flag of the most recent CargarBaseDeDatosLocalMaestros call. It is True when that
    ''' call's staging table held at least one row and False when the loaded file produced none.
    ''' Loops that load several tables leave it reflecting only the last table processed. It stays
    ''' False until any load runs.
    ''' </summary>
    Public varValidarSincronizacionMaestros As Boolean = False

    ''' <summary>
    ''' Downloads Url to Path_Destino and reports the outcome as a Boolean instead of throwing.
    ''' Under On Error Resume Next, any exception from DownloadFile is swallowed and kept in Err, so
    ''' the Err.Number test below is what separates success from failure.
    ''' </summary>
    Public Function Descargar_Archivo(ByVal Url As String, ByVal Path_Destino As String) As Boolean
        On Error Resume Next
        ' showUI displays the framework's progress dialog and the connection timeout is 3000 ms.
        ' overwrite replaces a file left by an earlier run, so the loader reads this download
        ' rather than an older copy under the same name.
        My.Computer.Network.DownloadFile(address:=Url, destinationFileName:=Path_Destino, _
                        userName:="", password:="", _
                        showUI:=True, connectionTimeout:=3000, overwrite:=True)
        ' Zero means DownloadFile finished without raising. Any failure, such as a timeout, an
        ' HTTP error or an unwritable path, leaves a nonzero number and returns False, so callers
        ' skip loading that table.
        If Err.Number = 0 Then
            Return True
        Else
            Return False
        End If
        Err.Clear()
    End Function

#Region "Archivos"

    ''' <summary>
    ''' Uploads the local file at Path_Archivo to Url with the given credentials, showing the
    ''' progress dialog and allowing 3000 ms to connect. Any exception becomes False. With
    ''' UICancelOption.DoNothing, a user pressing Cancel raises no exception, so that case also
    ''' returns True.
    ''' </summary>
    Public Function Cargar_Archivo(Url As String, Path_Archivo As String, usuario As String, password As String) As Boolean

        Try
            My.Computer.Network.UploadFile(Path_Archivo, Url, usuario, password, True, 3000, FileIO.UICancelOption.DoNothing)

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Fetches the text body of a page on the fixed licensing host. Url is appended after the
    ''' host's trailing slash, so pass a relative path without a leading slash, for example
    ''' "estado.php?id=5". Any exception yields an empty string, including the 3000 ms timeout and
    ''' an HTTP error status, and so does a failed Hacer_Ping. An empty result therefore covers both
    ''' errors and an empty body.
    ''' </summary>
    Public Function RetHTML(Url As String) As String

        Try

            If Hacer_Ping("http://licencias.example") Then

                Dim oRequest As WebRequest = WebRequest.Create("http://licencias.example/" + Url)
                ' Limits the wait in GetResponse to 3000 ms, the same limit the other network
                ' calls in this module use.
                oRequest.Timeout = 3000
                ' The nested Using blocks dispose the reader and the response even when Return
                ' leaves from inside them.
                Using oResponse As WebResponse = oRequest.GetResponse()
                    Using oStreamReader As StreamReader = New StreamReader(oResponse.GetResponseStream())

                        ' ReadToEnd decodes with the StreamReader default, UTF-8 with
                        ' byte-order-mark detection, not with any charset named in the response
                        ' headers.
                        Return oStreamReader.ReadToEnd()

                    End Using
                End Using

            End If

        Catch ex As Exception

            Return ""
        End Try

        ' Reached when Hacer_Ping returns False, so the request is never sent.
        Return ""

    End Function
    ''' <summary>
    ''' Posts Data as a form body to Url and returns the response body as text. Data must already be
    ''' form-encoded, for example "a=1&amp;b=2", because it is sent unchanged. Unlike RetHTML there
    ''' is no Try, so timeouts and non-success HTTP statuses reach the caller as exceptions. Url
    ''' must be http or https, because the response is cast to HttpWebResponse.
    ''' </summary>
    Public Function GetResponse_POST(Url As String, Data As String) As String

        ' Turns off the Expect: 100-continue handshake so the body goes out with the headers
        ' instead of waiting for an interim reply from the server. The setting lives on
        ' ServicePointManager, so it applies to connections the whole process creates afterwards,
        ' not only this request.
        ServicePointManager.Expect100Continue = False

        Dim request As WebRequest = WebRequest.Create(Url)

        ' Set the Method property of the request to POST.
        request.Method = "POST"

        ' Create POST data and convert it to a byte array.
        Dim postData As String = Data
        ' ContentLength must count bytes, not characters. For example, "a=ñ" has 3 characters but
        ' encodes to 4 UTF-8 bytes, and a length that disagrees with the bytes written breaks the
        ' request.
        Dim byteArray As Byte() = Encoding.UTF8.GetBytes(postData)

        ' Used first for the request stream the body is written to, then reused for the response
        ' stream.
        Dim Streamino As Stream
        ' Set the ContentType property of the WebRequest.
        request.ContentType = "application/x-www-form-urlencoded"

        ' Set the ContentLength property of the WebRequest.
        request.ContentLength = byteArray.Length

        ' Limits GetRequestStream and GetResponse to 3000 ms. The request stream is written and
        ' closed before GetResponse is called, and the steps below keep that order.
        request.Timeout = 3000
        '~~> Get the request stream.
        Streamino = request.GetRequestStream()

        ' Write the data to the request stream.
        Streamino.Write(byteArray, 0, byteArray.Length)

        ' Close the Stream object.
        Streamino.Close()

        ' Get the response.
        Using response As WebResponse = request.GetResponse()

            ' Display the status.
            Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)

            ' Get the stream content.
            Streamino = response.GetResponseStream()

            ' Open the stream using a StreamReader for easy access.
            Dim reader As New StreamReader(Streamino)

            ' Read the content.
            Dim responseFromServer As String = reader.ReadToEnd()

            ' Display the content.
            Console.WriteLine(responseFromServer)

            ' Clean up the streams.
            reader.Close()
            Streamino.Close()
            response.Close()

            Return responseFromServer

        End Using

    End Function

    ''' <summary>
    ''' Returns True for every URL without contacting anything. Each check guarded by it in this
    ''' module therefore passes, and the download or request that follows decides success.
    ''' </summary>
    Public Function Hacer_Ping(URL As String) As Boolean

        Return True

    End Function

#Region "Carga Maestros"

#Region "Oficina"

    ''' <summary>
    ''' Fetches the office master from the fixed messaging host and merges it into the local
    ''' database. The file is saved as ImportFiles\t_m_oficina.txt, the exact path
    ''' CargarBaseDeDatosLocalMaestros rebuilds from the table name. varTipoMaestro must therefore
    ''' equal both the file name and the Select Case label there. varFecha is passed to the server
    ''' unchanged.
    ''' </summary>
    Public Sub CargarMaestroOficina(varFecha As String)

        ' Built from the process working directory, not the executable's folder. It must agree
        ' with the path rebuilt in CargarBaseDeDatosLocalMaestros, or the loader reads a different
        ' file.
        Dim Path As String = System.Environment.CurrentDirectory & "\ImportFiles\"
        Dim varTipoMaestro As String = "t_m_oficina"
        ' These stay empty, so the office, city and country parameters appear in the query with no
        ' value.
        Dim varCodOficina As String = "", varCodCiudad As String = "", varCodPais As String = ""


        If Hacer_Ping("www.mensajeria.example") Then

            ' When the download fails, the local table is left as it was and
            ' varValidarSincronizacionMaestros keeps its previous value.
            If Descargar_Archivo("http://www.mensajeria.example/sucursal/maestros/importar_maestros.php?varFecha=" & varFecha & "&varTipoMaestro=" & varTipoMaestro & "&varCodOficina=" & varCodOficina & "&varCodCiudad=" & varCodCiudad & "&varCodPais=" & varCodPais, Path & varTipoMaestro & ".txt") Then

                ' The table name doubles as the file name, so the loader finds the file just
                ' saved.
                CargarBaseDeDatosLocalMaestros(varTipoMaestro)

            End If

        End If

    End Sub

#End Region

#Region "Configuracion"

    ''' <summary>
    ''' Downloads and merges eight masters in a fixed order, one file per table. Every request
    ''' carries the same date, office, city and country values. A failed download skips only that
    ''' table and the loop moves on. Each successful load overwrites
    ''' varValidarSincronizacionMaestros, so after the loop it reflects the last table loaded.
    ''' </summary>
    Public Sub CargarMaestrosConfiguracion(varFecha As String, varCodoficina As String, varCodCiudad As String, varCodpais As String)

        Dim Path As String = System.Environment.CurrentDirectory & "\ImportFiles\"
        Dim conteo As Integer = 0
        Dim varTipoMaestro As String = ""

        ' The Case numbers set the load order: users, user levels, routes, rutaseg, messengers,
        ' pickups, cities, states. To add a table, raise the upper bound and add a matching Case.
        ' A number with no Case would reuse the previous name and load that table twice.
        For conteo = 1 To 8

            Select Case conteo

                Case 1 : varTipoMaestro = "t_m_usuario"
                Case 2 : varTipoMaestro = "t_m_usuarionivel"
                Case 3 : varTipoMaestro = "t_m_ruta"
                Case 4 : varTipoMaestro = "t_m_rutaseg"
                Case 5 : varTipoMaestro = "t_m_mensajero"
                Case 6 : varTipoMaestro = "t_m_recolecta"
                Case 7 : varTipoMaestro = "t_m_ciudad"
                Case 8 : varTipoMaestro = "t_m_estado"

            End Select

            ' Checked before every table rather than once, so reachability is tested again between
            ' downloads.
            If Hacer_Ping(funciones.BuscarCadenaConexionMaestro2()) Then


                ' BuscarCadenaConexionMaestro must return a base URL ending in a slash, because
                ' importar_maestros.php is appended directly. The saved name, Path &
                ' varTipoMaestro & ".txt", is the one the loader reopens.
                If Descargar_Archivo(funciones.BuscarCadenaConexionMaestro() & "importar_maestros.php?varFecha=" & varFecha & "&varTipoMaestro=" & varTipoMaestro & "&varCodOficina=" & varCodoficina & "&varCodCiudad=" & varCodCiudad & "&varCodPais=" & varCodpais, Path & varTipoMaestro & ".txt") Then

                    ' The loader empties its staging table after each successful merge, so the
                    ' next iteration starts with an empty staging table.
                    CargarBaseDeDatosLocalMaestros(varTipoMaestro)

                End If

            Else
                ' Ends the whole loop, so the tables after this one are not attempted in this run.
                Exit For
            End If

        Next

    End Sub

#End Region

#Region "Entorno"

    ''' <summary>
    ''' Follows the same flow as CargarMaestrosConfiguracion but covers only users and user levels.
    ''' These are the two tables after which the loader also calls BorrarArchivosMaestro.
    ''' </summary>
    Public Sub CargarMaestrosEntorno(varFecha As String, varCodoficina As String, varCodCiudad As String, varCodpais As String)

        Dim Path As String = System.Environment.CurrentDirectory & "\ImportFiles\"
        Dim conteo As Integer = 0
        Dim varTipoMaestro As String = ""

        ' Users are loaded before user levels, in the same order as the first two steps of
        ' CargarMaestrosConfiguracion.
        For conteo = 1 To 2

            Select Case conteo

                Case 1 : varTipoMaestro = "t_m_usuario"
                Case 2 : varTipoMaestro = "t_m_usuarionivel"

            End Select

            If Hacer_Ping(funciones.BuscarCadenaConexionMaestro2()) Then


                If Descargar_Archivo(funciones.BuscarCadenaConexionMaestro() & "importar_maestros.php?varFecha=" & varFecha & "&varTipoMaestro=" & varTipoMaestro & "&varCodOficina=" & varCodoficina & "&varCodCiudad=" & varCodCiudad & "&varCodPais=" & varCodpais, Path & varTipoMaestro & ".txt") Then

                    CargarBaseDeDatosLocalMaestros(varTipoMaestro)

                End If

            Else
                ' If the check fails on the first pass, user levels are not fetched either.
                Exit For
            End If

        Next

    End Sub

#End Region

#End Region

#Region "Sincronizador"

    ''' <summary>
    ''' Marks this machine's row in t_a_sincronizador as holding process varProceso with status
    ''' varEstatusblo. It stamps the row with the database server's current time and records the
    ''' configured user. Only the row whose ipblo equals IPMaquinaConfigurada changes. If
    ''' ActualizarIPMaquina has not created that row yet, the UPDATE matches nothing and no lock is
    ''' recorded.
    ''' </summary>
    Public Sub BloqueoDeProcesos(varEstatusblo As Integer, varProceso As Integer)

        ' CURTIME stores a time of day with no date. BuscarBloqueoDeProcesos compares that stamp
        ' against the local clock, so the client and server clocks are assumed to agree.
        Dim varSql As String = "UPDATE t_a_sincronizador SET estatusblo='" & varEstatusblo & "',hora=CURTIME(),usuarioblo='" & EscaparSql(NombreUsuarioConfigurado) & "',proceso='" & varProceso & "' WHERE ipblo='" & EscaparSql(IPMaquinaConfigurada) & "'"

        ' The number of affected rows is not checked, so a missing row goes unnoticed here.
        BaseDatos.NonQuery(varSql, CadenaConexTelreLia)

    End Sub

    ''' <summary>
    ''' Releases the lock held by the given IP. Status and process go back to 0, and hora and the
    ''' user become NULL. A NULL hora removes the row from BuscarBloqueoDeProcesos, whose query
    ''' reads only rows with a time set.
    ''' </summary>
    Public Sub DesbloqueoDeProcesos(varIPblo As String)

        Dim varSql As String = "UPDATE t_a_sincronizador SET estatusblo='0',hora=NULL,usuarioblo=NULL,proceso='0' WHERE ipblo='" & EscaparSql(varIPblo) & "'"

        BaseDatos.NonQuery(varSql, CadenaConexTelreLia)

    End Sub

    ''' <summary>
    ''' Checks whether any machine holds process varProceso and returns a warning message, or an
    ''' empty string when no lock applies. Rows are read oldest first and each one can overwrite the
    ''' message, so the last row examined decides the result. A stamp more than two minutes old, or
    ''' later than the current time, resets every row for that process. That reset is how abandoned
    ''' locks expire.
    ''' </summary>
    Public Function BuscarBloqueoDeProcesos(varEstatusblo As Integer, varProceso As Integer) As String

        Dim DTbloqueo As New DataTable
        Dim conteo As Integer = 0
        Dim varipblo As String = ""
        Dim diftiempo As TimeSpan
        Dim Horaactual As TimeSpan
        Dim Horatabla As TimeSpan
        Dim varNombreUsu As String = ""
        Dim varmensaje As String = ""
        Dim varSql As String

        ' Only rows with a time stamp count as lock holders; released rows have a NULL hora.
        varSql = "SELECT * FROM t_a_sincronizador WHERE hora IS NOT NULL AND proceso='" & varProceso & "' ORDER BY hora ASC"

        ' The loop works on this in-memory table, so rows reset by the UPDATE below are still
        ' visited with the values read here.
        DTbloqueo = HacerQuery(varSql, CadenaConexTelreLia).Copy

        If DTbloqueo.Rows.Count > 0 Then

            For conteo = 0 To DTbloqueo.Rows.Count - 1

                Horatabla = DTbloqueo.Rows(conteo).Item("hora")
                ' Re-read for each row. The local clock is compared with a stamp the server wrote.
                Horaactual = DateTime.Now.TimeOfDay
                varipblo = DTbloqueo.Rows(conteo).Item("ipblo")
                varNombreUsu = DTbloqueo.Rows(conteo).Item("usuarioblo")

                ' A row counts as a lock when its estatusblo is nonzero, because CBool of "1" is
                ' True and CBool of "0" is False. The warning names the holding machine and user.
                If CBool(DTbloqueo.Rows(conteo).Item("estatusblo").ToString) Or (varEstatusblo <> DTbloqueo.Rows(conteo).Item("estatusblo") And DTbloqueo.Rows(conteo).Item("estatusblo") > 0) Then
                    ' This assignment to the function name is replaced by the Return at the end,
                    ' so callers receive the message, not the IP.
                    BuscarBloqueoDeProcesos = DTbloqueo.Rows(conteo).Item("ipblo")
                    varmensaje = "El proceso de Sincronización esta bloqueado temporalmente por la Máquina: " & varipblo & ", Usuario: " & varNombreUsu & ". Si persiste el problema, el sistema lo desbloqueará en aproximadamente 2 minutos."
                Else
                    ' Because the message is reset here, only the last row in hora order decides
                    ' what the caller sees.
                    BuscarBloqueoDeProcesos = ""
                    varmensaje = ""
                End If

                ' Both values are times of day. A stamp of 10:00:00 read at 10:03:00 gives 3
                ' minutes, which is past the limit.
                diftiempo = Horaactual - Horatabla

                ' The second test catches a stamp later than now. For example, a 23:59 stamp read
                ' at 00:01 after midnight would give a negative difference, and it is treated as
                ' expired too. A server clock running ahead of the client has the same effect.
                If diftiempo.TotalMinutes > 2 Or (Horatabla > Horaactual) Then

                    ' Clears every row holding this process, not only the stale one, and blanks
                    ' the message so this row reports no lock. A later row in the loop can still
                    ' set a message from the values read earlier.
                    BaseDatos.NonQuery("UPDATE t_a_sincronizador SET estatusblo='0',hora=NULL,usuarioblo=NULL,proceso='0' WHERE proceso='" & varProceso & "'", CadenaConexTelreLia)
                    varmensaje = ""

                End If

            Next

        End If

        ' An empty string means no lock applies or the lock was just expired.
        Return varmensaje

    End Function

#End Region


    ''' <summary>
    ''' Registers this machine in t_a_sincronizador. If a row for IPMaquinaConfigurada exists, the
    ''' version is updated and ultimacon gets the server's NOW. Otherwise a row is inserted with
    ''' only the IP and version, and its other columns take their defaults. Running it before
    ''' BloqueoDeProcesos gives that method a row to update.
    ''' </summary>
    Public Sub ActualizarIPMaquina()

        Dim DtIP As New DataTable
        Dim varSql As String

        varSql = "SELECT * FROM t_a_sincronizador WHERE ipblo='" & EscaparSql(IPMaquinaConfigurada) & "'"


        DtIP = BaseDatos.HacerQuery(varSql, CadenaConexTelreLia).Copy


        ' Whether a row exists decides between UPDATE and INSERT. The check and the write are
        ' separate statements.
        If DtIP.Rows.Count > 0 Then

            ' ultimacon records the last connection using the database server's clock.
            BaseDatos.NonQuery("UPDATE t_a_sincronizador SET version='" & EscaparSql(VersionConfiguradaBD) & "',ultimacon=NOW() WHERE ipblo='" & EscaparSql(IPMaquinaConfigurada) & "'", CadenaConexTelreLia)

        Else

            BaseDatos.NonQuery("INSERT INTO t_a_sincronizador (ipblo,version) VALUE ('" & EscaparSql(IPMaquinaConfigurada) & "','" & EscaparSql(VersionConfiguradaBD) & "')", CadenaConexTelreLia)

        End If

    End Sub

    ''' <summary>
    ''' Merges one downloaded master file into the local database. ImportFiles\&lt;NombreArc&gt;.txt
    ''' is bulk-loaded into the staging table tmpmaestros plus tempDifTabla, whose columns campo01,
    ''' campo02 and so on follow the file's field order. The Select Case then copies the staged rows
    ''' into the table named by NombreArc, and the staging table is emptied. NombreArc must match
    ''' both the downloaded file name and a Case label. An unknown name loads the rows and then
    ''' discards them.
    ''' </summary>
    Public Sub CargarBaseDeDatosLocalMaestros(NombreArc As String)

        Dim ruta As String = ""

        ' Shows the wait cursor. Both branches below set it back to Default.
        Cursor_Pointer = Cursors.WaitCursor

        ruta = System.Environment.CurrentDirectory & "\ImportFiles\" & NombreArc & ".txt"
        ' MySQL treats a backslash inside a string literal as an escape, so the Windows path is
        ' rewritten with forward slashes. For example, C:\App\ImportFiles\t_m_ruta.txt becomes
        ' C:/App/ImportFiles/t_m_ruta.txt.
        ruta = Replace(ruta, "\", "/")

        ' LOCAL makes the client read the file and send it, so the path refers to this machine.
        ' Fields split on '|', and with no LINES clause each row ends at a newline. Rows are
        ' appended, which is why the staging table is truncated at the end of each successful
        ' load.
        BaseDatos.NonQuery("LOAD DATA LOCAL INFILE '" & EscaparSql(ruta) & "' INTO TABLE tmpmaestros" & tempDifTabla & " FIELDS TERMINATED BY '|'", CadenaConexTelreLia)

        ' A count of zero means the load produced no rows. Nothing is merged, and every local
        ' master table keeps its contents.
        If BaseDatos.ExecuteEscalar("SELECT COUNT(*) FROM tmpmaestros" & tempDifTabla, CadenaConexTelreLia) = 0 Then

            varValidarSincronizacionMaestros = False
            Cursor_Pointer = Cursors.Default

        Else

            ' Set before any merge statement runs, so True only says the staged file had rows.
            varValidarSincronizacionMaestros = True

            ' Three merge patterns follow. Most tables run an UPDATE joined on the key column,
            ' usually campo01, then an INSERT of staged rows whose key is still absent. Together
            ' these add new keys and overwrite existing ones, and local rows missing from the file
            ' stay untouched. Tables truncated first are replaced wholesale by the file. Casillero
            ' and client rows are merged one at a time in code.
            Select Case NombreArc

                Case "t_m_actualizacion"

                    BaseDatos.NonQuery("UPDATE t_m_actualizacion,tmpmaestros" & tempDifTabla & " AS temp SET t_m_actualizacion.nombretab=temp.campo02,t_m_actualizacion.fecha=temp.campo03,t_m_actualizacion.codtipotab=temp.campo04,t_m_actualizacion.tabla=temp.campo05 WHERE t_m_actualizacion.codactualizacion=temp.campo01", CadenaConexTelreLia)

                    ' Runs after the UPDATE, so only keys absent before this load are inserted.
                    ' Existing keys were already handled by the UPDATE.
                    BaseDatos.NonQuery("INSERT INTO t_m_actualizacion (codactualizacion,nombretab,fecha,codtipotab,tabla) SELECT campo01,campo02,campo03,campo04,campo05 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_actualizacion WHERE t_m_actualizacion.codactualizacion=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_casillero"

                    ' Merged row by row in code. For each staged row, a SELECT checks whether
                    ' codcasillero exists, then an UPDATE or an INSERT follows, so a file of n
                    ' rows costs 2n statements. Every value passes through EscaparSql before being
                    ' quoted.
                    Dim conteo As Integer = 0
                    Dim varDT As DataTable
                    Dim varSQL As String

                    Dim varDT2 As DataTable
                    Dim varSQL2 As String

                    varDT = New DataTable
                    varSQL = "SELECT * FROM tmpmaestros" & tempDifTabla
                    varDT = HacerQuery(varSQL, CadenaConexTelreLia).Copy

                    If varDT.Rows.Count > 0 Then

                        For conteo = 0 To varDT.Rows.Count - 1

                            varDT2 = New DataTable
                            ' Looks up the staged key in campo01. Only whether the result has rows
                            ' matters.
                            varSQL2 = "SELECT codcasillero FROM t_m_casillero WHERE codcasillero='" & EscaparSql(varDT.Rows(conteo).Item("campo01")) & "'"
                            varDT2 = HacerQuery(varSQL2, CadenaConexTelreLia).Copy

                            If varDT2.Rows.Count > 0 Then

                                ' Overwrites every column from the file. A NULL staged value is
                                ' written as an empty string, because EscaparSql turns DBNull into
                                ' "".
                                varSQL = "UPDATE t_m_casillero SET codcliente='" & EscaparSql(varDT.Rows(conteo).Item("campo02")) & _
                                "',codoficina='" & EscaparSql(varDT.Rows(conteo).Item("campo03")) & _
                                "',codruta='" & EscaparSql(varDT.Rows(conteo).Item("campo04")) & _
                                "',codotros='" & EscaparSql(varDT.Rows(conteo).Item("campo05")) & _
                                "',codservicio='" & EscaparSql(varDT.Rows(conteo).Item("campo06")) & _
                                "',contacto='" & EscaparSql(varDT.Rows(conteo).Item("campo07")) & _
                                "',dias='" & EscaparSql(varDT.Rows(conteo).Item("campo08")) & _
                                "',exento='" & EscaparSql(varDT.Rows(conteo).Item("campo09")) & _
                                "',fecha='" & EscaparSql(varDT.Rows(conteo).Item("campo10")) & _
                                "',fechainac='" & EscaparSql(varDT.Rows(conteo).Item("campo11")) & _
                                "',telefonomovil='" & EscaparSql(varDT.Rows(conteo).Item("campo12")) & _
                                "',telefonofijo='" & EscaparSql(varDT.Rows(conteo).Item("campo13")) & _
                                "',inactivo='" & EscaparSql(varDT.Rows(conteo).Item("campo14")) & _
                                "',observacion='" & EscaparSql(varDT.Rows(conteo).Item("campo15")) & _
                                "',mail='" & EscaparSql(varDT.Rows(conteo).Item("campo16")) & _
                                "' WHERE codcasillero='" & EscaparSql(varDT.Rows(conteo).Item("campo01")) & "'"

                                BaseDatos.NonQuery(varSQL, CadenaConexTelreLia)

                            Else

                                ' The value order here must follow campo01 to campo16 exactly as
                                ' the UPDATE above maps them.
                                varSQL = "INSERT INTO t_m_casillero (codcasillero,codcliente,codoficina,codruta,codotros,codservicio,contacto,dias,exento,fecha,fechainac,telefonomovil,telefonofijo,inactivo,observacion,mail) VALUES ('" & EscaparSql(varDT.Rows(conteo).Item("campo01")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo02")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo03")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo04")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo05")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo06")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo07")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo08")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo09")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo10")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo11")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo12")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo13")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo14")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo15")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo16")) & _
                                "')"

                                BaseDatos.NonQuery(varSQL, CadenaConexTelreLia)

                            End If

                        Next

                    End If

                Case "t_m_ciudad"

                    BaseDatos.NonQuery("UPDATE t_m_ciudad,tmpmaestros" & tempDifTabla & " AS temp SET t_m_ciudad.nombre=temp.campo02,t_m_ciudad.cod=temp.campo03,t_m_ciudad.codestado=temp.campo04,t_m_ciudad.codoficina=temp.campo05,t_m_ciudad.codoficinaope=temp.campo06,t_m_ciudad.codtipopes=temp.campo07,t_m_ciudad.codtraslado=temp.campo08,t_m_ciudad.complementoint=temp.campo09,t_m_ciudad.complementonac=temp.campo10,t_m_ciudad.fecha=temp.campo11,t_m_ciudad.frecuencialun=temp.campo12,t_m_ciudad.frecuenciamar=temp.campo13,t_m_ciudad.frecuenciamie=temp.campo14,t_m_ciudad.frecuenciajue=temp.campo15,t_m_ciudad.frecuenciavie=temp.campo16,t_m_ciudad.frecuenciasab=temp.campo17,t_m_ciudad.frecuenciadom=temp.campo18,t_m_ciudad.inactivo=temp.campo19,t_m_ciudad.ivaint=temp.campo20,t_m_ciudad.ivanac=temp.campo21,t_m_ciudad.pesomax=temp.campo22 WHERE t_m_ciudad.codciudad=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_ciudad (codciudad,nombre,cod,codestado,codoficina,codoficinaope,codtipopes,codtraslado,complementoint,complementonac,fecha,frecuencialun,frecuenciamar,frecuenciamie,frecuenciajue,frecuenciavie,frecuenciasab,frecuenciadom,inactivo,ivaint,ivanac,pesomax) SELECT campo01,campo02,campo03,campo04,campo05,campo06,campo07,campo08,campo09,campo10,campo11,campo12,campo13,campo14,campo15,campo16,campo17,campo18,campo19,campo20,campo21,campo22 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_ciudad WHERE t_m_ciudad.codciudad=temp.campo01)", CadenaConexTelreLia)

                ' Both file names merge into t_m_cliente with the same 25-column layout, keyed by
                ' codcliente in campo01. The two files must therefore share that layout.
                Case "t_m_cliente", "t_m_clientecon"

                    Dim conteo As Integer = 0
                    Dim varDT As DataTable
                    Dim varSQL As String

                    Dim varDT2 As DataTable
                    Dim varSQL2 As String

                    varDT = New DataTable
                    varSQL = "SELECT * FROM tmpmaestros" & tempDifTabla
                    varDT = HacerQuery(varSQL, CadenaConexTelreLia).Copy

                    If varDT.Rows.Count > 0 Then

                        For conteo = 0 To varDT.Rows.Count - 1

                            varDT2 = New DataTable
                            ' Existence is checked against t_m_cliente for both file names, so a
                            ' key loaded from either file is updated by the other.
                            varSQL2 = "SELECT codcliente FROM t_m_cliente WHERE codcliente='" & EscaparSql(varDT.Rows(conteo).Item("campo01")) & "'"
                            varDT2 = HacerQuery(varSQL2, CadenaConexTelreLia).Copy

                            If varDT2.Rows.Count > 0 Then
                                varSQL = "UPDATE t_m_cliente SET bancario='" & EscaparSql(varDT.Rows(conteo).Item("campo02")) & _
                                "',ciudadobl='" & EscaparSql(varDT.Rows(conteo).Item("campo03")) & _
                                "',codciudadcon='" & EscaparSql(varDT.Rows(conteo).Item("campo04")) & _
                                "',codestadoobl='" & EscaparSql(varDT.Rows(conteo).Item("campo05")) & _
                                "',codmunicipio='" & EscaparSql(varDT.Rows(conteo).Item("campo06")) & _
                                "',codoficina='" & EscaparSql(varDT.Rows(conteo).Item("campo07")) & _
                                "',codpais='" & EscaparSql(varDT.Rows(conteo).Item("campo08")) & _
                                "',codparroquia='" & EscaparSql(varDT.Rows(conteo).Item("campo09")) & _
                                "',codruta='" & EscaparSql(varDT.Rows(conteo).Item("campo10")) & _
                                "',codtelefonocel='" & EscaparSql(varDT.Rows(conteo).Item("campo11")) & _
                                "',codtipodoc='" & EscaparSql(varDT.Rows(conteo).Item("campo12")) & _
                                "',codtipopag='" & EscaparSql(varDT.Rows(conteo).Item("campo13")) & _
                                "',direccionobl='" & EscaparSql(varDT.Rows(conteo).Item("campo14")) & _
                                "',fecha='" & EscaparSql(varDT.Rows(conteo).Item("campo15")) & _
                                "',inactivo='" & EscaparSql(varDT.Rows(conteo).Item("campo16")) & _
                                "',inmueble='" & EscaparSql(varDT.Rows(conteo).Item("campo17")) & _
                                "',localidad='" & EscaparSql(varDT.Rows(conteo).Item("campo18")) & _
                                "',nombre='" & EscaparSql(varDT.Rows(conteo).Item("campo19")) & _
                                "',personaobl='" & EscaparSql(varDT.Rows(conteo).Item("campo20")) & _
                                "',rifci='" & EscaparSql(varDT.Rows(conteo).Item("campo21")) & _
                                "',telefonocel='" & EscaparSql(varDT.Rows(conteo).Item("campo22")) & _
                                "',telefonoobl='" & EscaparSql(varDT.Rows(conteo).Item("campo23")) & _
                                "',validaofides='" & EscaparSql(varDT.Rows(conteo).Item("campo24")) & _
                                "',zonapostal='" & EscaparSql(varDT.Rows(conteo).Item("campo25")) & _
                                "' WHERE codcliente='" & EscaparSql(varDT.Rows(conteo).Item("campo01")) & "'"

                                BaseDatos.NonQuery(varSQL, CadenaConexTelreLia)

                            Else

                                ' The value order must match the column list, with campo01 as
                                ' codcliente and campo02 to campo25 following the UPDATE's
                                ' mapping.
                                varSQL = "INSERT INTO t_m_cliente (codcliente,bancario,ciudadobl,codciudadcon,codestadoobl,codmunicipio,codoficina,codpais,codparroquia,codruta,codtelefonocel,codtipodoc,codtipopag,direccionobl,fecha,inactivo,inmueble,localidad,nombre,personaobl,rifci,telefonocel,telefonoobl,validaofides,zonapostal) VALUES ('" & EscaparSql(varDT.Rows(conteo).Item("campo01")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo02")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo03")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo04")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo05")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo06")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo07")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo08")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo09")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo10")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo11")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo12")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo13")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo14")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo15")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo16")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo17")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo18")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo19")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo20")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo21")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo22")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo23")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo24")) & _
                                "','" & EscaparSql(varDT.Rows(conteo).Item("campo25")) & _
                                "')"

                                BaseDatos.NonQuery(varSQL, CadenaConexTelreLia)

                            End If

                        Next

                    End If

                Case "t_m_destinatario"

                    ' Replaced wholesale: every local recipient is deleted, then all staged rows
                    ' are inserted with no key check. Duplicates in the file therefore become
                    ' duplicate rows.
                    BaseDatos.NonQuery("TRUNCATE t_m_destinatario", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_destinatario (codcliente,nombre,ciudaddes,codciudad,codestado,codmunicipio,codoficina,codpaisdes,codparroquia,codtelefonocel,codtipopag,contactodes,direccion,fecha,inactivo,inmueble,localidad,rifcides,telefono,telefonocel,zipcode,zonapostal) SELECT campo01,campo02,campo03,campo04,campo05,campo06,campo07,campo08,campo09,campo10,campo11,campo12,campo13,campo14,campo15,campo16,campo17,campo18,campo19,campo20,campo21,campo22 FROM tmpmaestros" & tempDifTabla & " AS temp", CadenaConexTelreLia)

                Case "t_m_estado"

                    BaseDatos.NonQuery("UPDATE t_m_estado,tmpmaestros" & tempDifTabla & " AS temp SET t_m_estado.nombre=temp.campo02,t_m_estado.codregion=temp.campo03,t_m_estado.codpais=temp.campo04,t_m_estado.codestadoipo=temp.campo05 WHERE t_m_estado.codestado=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_estado (codestado,nombre,codregion,codpais,codestadoipo) SELECT campo01,campo02,campo03,campo04,campo05 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_estado WHERE t_m_estado.codestado=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_estatus"

                    BaseDatos.NonQuery("UPDATE t_m_estatus,tmpmaestros" & tempDifTabla & " AS temp SET t_m_estatus.siglas=temp.campo02,t_m_estatus.nombre=temp.campo03,t_m_estatus.codtipo=temp.campo04,t_m_estatus.inactivo=temp.campo05,t_m_estatus.capanaparo=temp.campo06,t_m_estatus.causaldevcli=temp.campo07,t_m_estatus.causaldevofi=temp.campo08,t_m_estatus.capanaparocierre=temp.campo09,t_m_estatus.desviacion=temp.campo10 WHERE t_m_estatus.codestatus=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_estatus (codestatus,siglas,nombre,codtipo,inactivo,capanaparo,causaldevcli,causaldevofi,capanaparocierre,desviacion) SELECT campo01,campo02,campo03,campo04,campo05,campo06,campo07,campo08,campo09,campo10 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_estatus WHERE t_m_estatus.codestatus=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_feriado"

                    BaseDatos.NonQuery("UPDATE t_m_feriado,tmpmaestros" & tempDifTabla & " AS temp SET t_m_feriado.codoficina=temp.campo02,t_m_feriado.fecha=temp.campo03 WHERE t_m_feriado.codferiado=temp.campo01", CadenaConexTelreLia)
                    BaseDatos.NonQuery("INSERT INTO t_m_feriado (codferiado,codoficina,fecha) SELECT campo01,campo02,campo03 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_feriado WHERE t_m_feriado.codferiado=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_findesemana"

                    BaseDatos.NonQuery("UPDATE t_m_findesemana,tmpmaestros" & tempDifTabla & " AS temp SET t_m_findesemana.codoficina=temp.campo02,t_m_findesemana.fecha=temp.campo03 WHERE t_m_findesemana.codfindesemana=temp.campo01", CadenaConexTelreLia)
                    BaseDatos.NonQuery("INSERT INTO t_m_findesemana (codfindesemana,codoficina,fecha) SELECT campo01,campo02,campo03 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_findesemana WHERE t_m_findesemana.codfindesemana=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_mensajero"

                    BaseDatos.NonQuery("UPDATE t_m_mensajero,tmpmaestros" & tempDifTabla & " AS temp SET t_m_mensajero.nombre=temp.campo02,t_m_mensajero.direccion=temp.campo03,t_m_mensajero.ciudad=temp.campo04,t_m_mensajero.telefono=temp.campo05,t_m_mensajero.codoficina=temp.campo06,t_m_mensajero.inactivo=temp.campo07,t_m_mensajero.comision=temp.campo08,t_m_mensajero.cedula=temp.campo09 WHERE t_m_mensajero.codmensajero=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_mensajero (codmensajero,nombre,direccion,ciudad,telefono,codoficina,inactivo,comision,cedula) SELECT campo01,campo02,campo03,campo04,campo05,campo06,campo07,campo08,campo09 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_mensajero WHERE t_m_mensajero.codmensajero=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_oficina"

                    BaseDatos.NonQuery("UPDATE t_m_oficina,tmpmaestros" & tempDifTabla & " AS temp SET t_m_oficina.nombre=temp.campo02,t_m_oficina.siglas=temp.campo03,t_m_oficina.direccion=temp.campo04,t_m_oficina.telefono1=temp.campo05,t_m_oficina.telefono2=temp.campo06,t_m_oficina.mail=temp.campo07,t_m_oficina.codciudad=temp.campo08,t_m_oficina.codtipoofi=temp.campo09,t_m_oficina.fax=temp.campo10,t_m_oficina.estacionope=temp.campo11,t_m_oficina.codoficinaope=temp.campo12,t_m_oficina.manifiesta=temp.campo13,t_m_oficina.fecha=temp.campo14,t_m_oficina.inactivo=temp.campo15,t_m_oficina.codlocal=temp.campo16,t_m_oficina.cod=temp.campo17,t_m_oficina.codigo=temp.campo18,t_m_oficina.horaaproent=temp.campo19,t_m_oficina.codruta=temp.campo20,t_m_oficina.oficinarut=temp.campo21,t_m_oficina.dt=temp.campo22,t_m_oficina.cdo=temp.campo23 WHERE t_m_oficina.codoficina=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_oficina (codoficina,nombre,siglas,direccion,telefono1,telefono2,mail,codciudad,codtipoofi,fax,estacionope,codoficinaope,manifiesta,fecha,inactivo,codlocal,cod,codigo,horaaproent,codruta,oficinarut,dt,cdo) SELECT campo01,campo02,campo03,campo04,campo05,campo06,campo07,campo08,campo09,campo10,campo11,campo12,campo13,campo14,campo15,campo16,campo17,campo18,campo19,campo20,campo21,campo22,campo23 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_oficina WHERE t_m_oficina.codoficina=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_origendestino"
                    ' Keyed on the pair of origin and destination cities in campo01 and campo02.
                    ' Only the weight type and the date are updated.
                    BaseDatos.NonQuery("UPDATE t_m_origendestino,tmpmaestros" & tempDifTabla & " AS temp SET t_m_origendestino.codtipopes=temp.campo03,t_m_origendestino.fechausu=temp.campo04 WHERE t_m_origendestino.codciudadori=temp.campo01 AND t_m_origendestino.codciudaddes=temp.campo02", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_origendestino (codciudadori,codciudaddes,codtipopes,fechausu) SELECT campo01,campo02,campo03,campo04 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_origendestino WHERE t_m_origendestino.codciudadori=temp.campo01 AND t_m_origendestino.codciudaddes=temp.campo02)", CadenaConexTelreLia)

                Case "t_m_otros"

                    BaseDatos.NonQuery("UPDATE t_m_otros,tmpmaestros" & tempDifTabla & " AS temp SET t_m_otros.fecha=temp.campo02,t_m_otros.descripcion=temp.campo03,t_m_otros.valor1=temp.campo04,t_m_otros.valor2=temp.campo05,t_m_otros.valor3=temp.campo06,t_m_otros.valor4=temp.campo07 WHERE t_m_otros.codotros=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_otros (codotros,fecha,descripcion,valor1,valor2,valor3,valor4) SELECT campo01,campo02,campo03,campo04,campo05,campo06,campo07 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_otros WHERE t_m_otros.codotros=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_pais"

                    BaseDatos.NonQuery("UPDATE t_m_pais,tmpmaestros" & tempDifTabla & " AS temp SET t_m_pais.nombre=temp.campo02,t_m_pais.capital=temp.campo03,t_m_pais.codzona=temp.campo04,t_m_pais.siglas=temp.campo05,t_m_pais.cobratras=temp.campo06,t_m_pais.inactivo=temp.campo07,t_m_pais.fecha=temp.campo08 WHERE t_m_pais.codpais=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_pais (codpais,nombre,capital,codzona,siglas,cobratras,inactivo,fecha) SELECT campo01,campo02,campo03,campo04,campo05,campo06,campo07,campo08 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_pais WHERE t_m_pais.codpais=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_recolecta"

                    ' This case names its staging table from the last five characters of
                    ' IPMaquinaConfigurada with dots removed, instead of using tempDifTabla. For
                    ' example, a value ending "12.34" gives tmpmaestros1234. The LOAD DATA above
                    ' and the final TRUNCATE use tempDifTabla, so both must name the same table
                    ' for these rows to be seen. The UPDATE matches on codcasillero alone and can
                    ' reassign route and client.
                    BaseDatos.NonQuery("UPDATE t_m_recolecta,tmpmaestros" & Replace(Right(IPMaquinaConfigurada, 5), ".", "") & " AS temp SET t_m_recolecta.codruta=temp.campo01,t_m_recolecta.codcliente=temp.campo03,t_m_recolecta.contacto=temp.campo04,t_m_recolecta.direccion=temp.campo05,t_m_recolecta.observacion=temp.campo06,t_m_recolecta.codotros=temp.campo07 WHERE t_m_recolecta.codcasillero=temp.campo02", CadenaConexTelreLia)

                    ' Duplicates are judged on route, casillero and client together, a wider key
                    ' than the one the UPDATE matches on.
                    BaseDatos.NonQuery("INSERT INTO t_m_recolecta (codruta,codcasillero,codcliente,contacto,direccion,observacion,codotros) SELECT campo01,campo02,campo03,campo04,campo05,campo06,campo07 FROM tmpmaestros" & Replace(Right(IPMaquinaConfigurada, 5), ".", "") & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_recolecta WHERE t_m_recolecta.codruta=temp.campo01 And t_m_recolecta.codcasillero=temp.campo02 And t_m_recolecta.codcliente=temp.campo03)", CadenaConexTelreLia)

                Case "t_m_ruta"

                    BaseDatos.NonQuery("UPDATE t_m_ruta,tmpmaestros" & tempDifTabla & " AS temp SET t_m_ruta.numerorut=temp.campo02,t_m_ruta.codoficina=temp.campo03,t_m_ruta.retirarofi=temp.campo04,t_m_ruta.inactivo=temp.campo05,t_m_ruta.descripcion=temp.campo06,t_m_ruta.camion=temp.campo07,t_m_ruta.codoficinaret=temp.campo08,t_m_ruta.codcircuito=temp.campo09,t_m_ruta.codoficinacierre=temp.campo10,t_m_ruta.pesomax=temp.campo11,t_m_ruta.fecha=temp.campo12 WHERE t_m_ruta.codruta=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_ruta (codruta,numerorut,codoficina,retirarofi,inactivo,descripcion,camion,codoficinaret,codcircuito,codoficinacierre,pesomax,fecha) SELECT campo01,campo02,campo03,campo04,campo05,campo06,campo07,campo08,campo09,campo10,campo11,campo12 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_ruta WHERE t_m_ruta.codruta=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_rutaseg"
                    ' Emptied before the insert, so the local rutaseg table becomes the staged
                    ' rows.
                    BaseDatos.NonQuery("TRUNCATE t_m_rutaseg", CadenaConexTelreLia)
                    BaseDatos.NonQuery("INSERT INTO t_m_rutaseg (id_codrutaseg,codrutaseg,nombre,codoficina) SELECT campo01,campo02,campo03,campo04 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_rutaseg WHERE t_m_rutaseg.id_codrutaseg=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_servicio"

                    BaseDatos.NonQuery("UPDATE t_m_servicio,tmpmaestros" & tempDifTabla & " AS temp SET t_m_servicio.siglas=temp.campo02,t_m_servicio.nombre=temp.campo03,t_m_servicio.casillero=temp.campo04,t_m_servicio.manifestar=temp.campo05,t_m_servicio.codfamilia=temp.campo06,t_m_servicio.codtiposer=temp.campo07,t_m_servicio.fecha=temp.campo08,t_m_servicio.nacional=temp.campo09,t_m_servicio.siglasedeliv=temp.campo10,t_m_servicio.inactivo=temp.campo11,t_m_servicio.codtipocierregui=temp.campo12 WHERE t_m_servicio.codservicio=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_servicio (codservicio,siglas,nombre,casillero,manifestar,codfamilia,codtiposer,fecha,nacional,siglasedeliv,inactivo,codtipocierregui) SELECT campo01,campo02,campo03,campo04,campo05,campo06,campo07,campo08,campo09,campo10,campo11,campo12 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_servicio WHERE t_m_servicio.codservicio=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_tasapos"

                    BaseDatos.NonQuery("TRUNCATE t_m_tasapos", CadenaConexTelreLia)

                    ' Replaced wholesale like t_m_destinatario, with no key check on insert.
                    BaseDatos.NonQuery("INSERT INTO t_m_tasapos (codtasapos,pesomin,pesomax,tasapos,codtipopes,codservicio,codzona) SELECT campo01,campo02,campo03,campo04,campo05,campo06,campo07 FROM tmpmaestros" & tempDifTabla & " AS temp ", CadenaConexTelreLia)

                Case "t_m_tipoenv"

                    BaseDatos.NonQuery("UPDATE t_m_tipoenv,tmpmaestros" & tempDifTabla & " AS temp SET t_m_tipoenv.nombre=temp.campo02,t_m_tipoenv.siglas=temp.campo03 WHERE t_m_tipoenv.codtipoenv=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_tipoenv (codtipoenv,nombre,siglas) SELECT campo01,campo02,campo03 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_tipoenv WHERE t_m_tipoenv.codtipoenv=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_tipoofi"

                    BaseDatos.NonQuery("UPDATE t_m_tipoofi,tmpmaestros" & tempDifTabla & " AS temp SET t_m_tipoofi.nombre=temp.campo02  WHERE t_m_tipoofi.codtipoofi=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_tipoofi (codtipoofi,nombre) SELECT campo01,campo02 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_tipoofi WHERE t_m_tipoofi.codtipoofi=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_tipopag"

                    BaseDatos.NonQuery("UPDATE t_m_tipopag,tmpmaestros" & tempDifTabla & " AS temp SET t_m_tipopag.nombre=temp.campo02  WHERE t_m_tipopag.codtipopag=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_tipopag (codtipopag,nombre) SELECT campo01,campo02 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_tipopag WHERE t_m_tipopag.codtipopag=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_tipotab"

                    BaseDatos.NonQuery("UPDATE t_m_tipotab,tmpmaestros" & tempDifTabla & " AS temp SET t_m_tipotab.nombre=temp.campo02 WHERE t_m_tipotab.codtipotab=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_tipotab (codtipotab,nombre) SELECT campo01,campo02 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_tipotab WHERE t_m_tipotab.codtipotab=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_usuario"

                    ' Login, password and mail are overwritten from the file along with the other
                    ' user fields.
                    BaseDatos.NonQuery("UPDATE t_m_usuario,tmpmaestros" & tempDifTabla & " AS temp SET t_m_usuario.nombre=temp.campo02,t_m_usuario.login=temp.campo03,t_m_usuario.fecha=temp.campo04,t_m_usuario.inactivo=temp.campo05,t_m_usuario.clave=temp.campo06,t_m_usuario.mail=temp.campo07,t_m_usuario.cargo=temp.campo08 WHERE t_m_usuario.codusuario=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_usuario (codusuario,nombre,login,fecha,inactivo,clave,mail,cargo) SELECT campo01,campo02,campo03,campo04,campo05,campo06,campo07,campo08 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_usuario WHERE t_m_usuario.codusuario=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_usuarionivel"

                    ' Replaces the level set of each user listed in the file. All existing levels
                    ' for any user present in the file are deleted, then the staged pairs are
                    ' inserted. Users absent from the file keep their levels, and a level no
                    ' longer listed for a listed user disappears locally.
                    BaseDatos.NonQuery("DELETE t_m_usuarionivel FROM t_m_usuarionivel,tmpmaestros" & tempDifTabla & " AS temp WHERE t_m_usuarionivel.codusuario=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_usuarionivel (codusuario,codnivel,fechamod) SELECT campo01,campo02,campo03 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_usuarionivel WHERE t_m_usuarionivel.codusuario=temp.campo01 AND t_m_usuarionivel.codnivel=temp.campo02)", CadenaConexTelreLia)

                Case "t_m_zipcode"

                    BaseDatos.NonQuery("UPDATE t_m_zipcode,tmpmaestros" & tempDifTabla & " AS temp SET t_m_zipcode.zipcode=temp.campo02,t_m_zipcode.codpais=temp.campo03 WHERE t_m_zipcode.codzipcode=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_zipcode (codzipcode,zipcode,codpais) SELECT campo01,campo02,campo03 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_zipcode WHERE t_m_zipcode.codzipcode=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_zona"

                    BaseDatos.NonQuery("UPDATE t_m_zona,tmpmaestros" & tempDifTabla & " AS temp SET t_m_zona.nombre=temp.campo02 WHERE t_m_zona.codzona=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_zona (codzona,nombre) SELECT campo01,campo02 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_zona WHERE t_m_zona.codzona=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_zonapostal"

                    BaseDatos.NonQuery("UPDATE t_m_zonapostal,tmpmaestros" & tempDifTabla & " AS temp SET t_m_zonapostal.codigo=temp.campo02,t_m_zonapostal.nombre=temp.campo03,t_m_zonapostal.codestado=temp.campo04 WHERE t_m_zonapostal.codzonapostal=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_zonapostal (codzonapostal,codigo,nombre,codestado) SELECT campo01,campo02,campo03,campo04 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_zonapostal WHERE t_m_zonapostal.codzonapostal=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_codigo_postal"

                    ' The unqualified campo07 resolves to the staging table, the only table in the
                    ' statement with that column.
                    BaseDatos.NonQuery("UPDATE t_m_codigo_postal,tmpmaestros" & tempDifTabla & " AS temp SET t_m_codigo_postal.codp_codigo=temp.campo02,t_m_codigo_postal.codp_estado=temp.campo03,t_m_codigo_postal.codp_municipio=temp.campo04,t_m_codigo_postal.codp_ciudad=temp.campo05,t_m_codigo_postal.codp_parroquia=temp.campo06,t_m_codigo_postal.fechausu=campo07 WHERE t_m_codigo_postal.codp_id=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_codigo_postal (codp_id,codp_codigo,codp_estado,codp_municipio,codp_ciudad,codp_parroquia,fechausu) SELECT campo01,campo02,campo03,campo04,campo05,campo06,campo07 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_codigo_postal WHERE t_m_codigo_postal.codp_id=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_list_ciudad"

                    BaseDatos.NonQuery("UPDATE t_m_list_ciudad,tmpmaestros" & tempDifTabla & " AS temp SET t_m_list_ciudad.listc_nombre=temp.campo02,t_m_list_ciudad.listc_relacion=temp.campo03,t_m_list_ciudad.codciudadzoom=temp.campo04,t_m_list_ciudad.fechausu=temp.campo05,t_m_list_ciudad.listc_relacion2=temp.campo06 WHERE t_m_list_ciudad.listc_codigo=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_list_ciudad (listc_codigo,listc_nombre,listc_relacion,codciudadzoom,fechausu,listc_relacion2) SELECT campo01,campo02,campo03,campo04,campo05,campo06 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_list_ciudad WHERE t_m_list_ciudad.listc_codigo=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_list_ciudad_maestro"

                    BaseDatos.NonQuery("UPDATE t_m_list_ciudad_maestro,tmpmaestros" & tempDifTabla & " AS temp SET t_m_list_ciudad_maestro.listcm_nombre=temp.campo02,t_m_list_ciudad_maestro.listcm_idestado=temp.campo03 WHERE t_m_list_ciudad_maestro.listcm_id=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_list_ciudad_maestro (listcm_id,listcm_nombre,listcm_idestado) SELECT campo01,campo02,campo03 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_list_ciudad_maestro WHERE t_m_list_ciudad_maestro.listcm_id=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_list_estado"
                    BaseDatos.NonQuery("UPDATE t_m_list_estado,tmpmaestros" & tempDifTabla & " AS temp SET t_m_list_estado.liste_nombre=temp.campo02,t_m_list_estado.liste_relacion=temp.campo03,t_m_list_estado.codestadozoom=temp.campo04 WHERE t_m_list_estado.liste_codigo=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_list_estado (liste_codigo,liste_nombre,liste_relacion,codestadozoom) SELECT campo01,campo02,campo03,campo04 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_list_estado WHERE t_m_list_estado.liste_codigo=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_list_municipio"
                    BaseDatos.NonQuery("UPDATE t_m_list_municipio,tmpmaestros" & tempDifTabla & " AS temp SET t_m_list_municipio.listm_nombre=temp.campo02,t_m_list_municipio.listm_relacion=temp.campo03,t_m_list_municipio.fechausu=temp.campo04 WHERE t_m_list_municipio.listm_codigo=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_list_municipio (listm_codigo,listm_nombre,listm_relacion,fechausu) SELECT campo01,campo02,campo03,campo04 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_list_municipio WHERE t_m_list_municipio.listm_codigo=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_list_parroquia"

                    BaseDatos.NonQuery("UPDATE t_m_list_parroquia,tmpmaestros" & tempDifTabla & " AS temp SET t_m_list_parroquia.listprr_nombre=temp.campo02,t_m_list_parroquia.listprr_relacion=temp.campo03 WHERE t_m_list_parroquia.listprr_codigo=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_list_parroquia (listprr_codigo,listprr_nombre,listprr_relacion) SELECT campo01,campo02,campo03 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_list_parroquia WHERE t_m_list_parroquia.listprr_codigo=temp.campo01)", CadenaConexTelreLia)

                Case "t_m_producto"

                    BaseDatos.NonQuery("UPDATE t_m_producto,tmpmaestros" & tempDifTabla & " AS temp SET t_m_producto.siglas=temp.campo02,t_m_producto.nombre=temp.campo03,t_m_producto.codservicio=temp.campo04,t_m_producto.precio=temp.campo05,t_m_producto.codtipopes=temp.campo06,t_m_producto.pesomax=temp.campo07,t_m_producto.pesomin=temp.campo08,t_m_producto.excento=temp.campo09 WHERE t_m_producto.codproducto=temp.campo01", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_m_producto (codproducto,siglas,nombre,codservicio,precio,codtipopes,pesomax,pesomin,excento) SELECT campo01,campo02,campo03,campo04,campo05,campo06,campo07,campo08,campo09 FROM tmpmaestros" & tempDifTabla & " AS temp WHERE NOT EXISTS (SELECT 1 FROM t_m_producto WHERE t_m_producto.codproducto=temp.campo01)", CadenaConexTelreLia)

                ' Each t_t_ table below follows the same rule: truncate, then insert every staged
                ' row with no key check, so the file becomes the whole table.
                Case "t_t_basicoint"
                    BaseDatos.NonQuery("TRUNCATE t_t_basicoint", CadenaConexTelreLia)
                    BaseDatos.NonQuery("INSERT INTO t_t_basicoint (codzona,pesomin,pesomax,basico,codtipoenv,codservicio,coddescuento) SELECT campo01,campo02,campo03,campo04,campo05,campo06,campo07 FROM tmpmaestros" & tempDifTabla & " AS temp", CadenaConexTelreLia)

                Case "t_t_basiconac"
                    BaseDatos.NonQuery("TRUNCATE t_t_basiconac", CadenaConexTelreLia)
                    BaseDatos.NonQuery("INSERT INTO t_t_basiconac (codservicio,basico,codtipopes,pesomin,pesomax,coddescuento,codtipobas) SELECT campo01,campo02,campo03,campo04,campo05,campo06,campo07 FROM tmpmaestros" & tempDifTabla & " AS temp ", CadenaConexTelreLia)

                    varValidarSincronizacionMaestros = True

                Case "t_t_comision"
                    BaseDatos.NonQuery("TRUNCATE t_t_comision", CadenaConexTelreLia)
                    BaseDatos.NonQuery("INSERT INTO t_t_comision (modalidad,valormin,valormax,comision,porcentaje) SELECT campo01,campo02,campo03,campo04,campo05 FROM tmpmaestros" & tempDifTabla & " AS temp", CadenaConexTelreLia)

                Case "t_t_seguro"
                    BaseDatos.NonQuery("TRUNCATE t_t_seguro", CadenaConexTelreLia)
                    BaseDatos.NonQuery("INSERT INTO t_t_seguro (valormin,valormax,seguro,porcentaje,codseguro,claveapr) SELECT campo01,campo02,campo03,campo04,campo05,campo06 FROM tmpmaestros" & tempDifTabla & " AS temp", CadenaConexTelreLia)

                Case "t_t_seguroint"

                    BaseDatos.NonQuery("TRUNCATE t_t_seguroint", CadenaConexTelreLia)

                    BaseDatos.NonQuery("INSERT INTO t_t_seguroint (valormin,valormax,seguro,porcentaje,codseguro,claveapr) SELECT campo01,campo02,campo03,campo04,campo05,campo06 FROM tmpmaestros" & tempDifTabla & " AS temp", CadenaConexTelreLia)

                Case "t_t_sobrepesonac"
                    BaseDatos.NonQuery("TRUNCATE t_t_sobrepesonac", CadenaConexTelreLia)
                    BaseDatos.NonQuery("INSERT INTO t_t_sobrepesonac (codtipopes,sobrepeso,pesomin,codsobrepesonac,codservicio,pesomax,codtiposob) SELECT campo01,campo02,campo03,campo04,campo05,campo06,campo07 FROM tmpmaestros" & tempDifTabla & " AS temp", CadenaConexTelreLia)

                Case "t_t_sobrepesoint"
                    BaseDatos.NonQuery("TRUNCATE t_t_sobrepesoint", CadenaConexTelreLia)
                    BaseDatos.NonQuery("INSERT INTO t_t_sobrepesoint (codzona,pesomin,pesomax,sobrepeso,codservicio) SELECT campo01,campo02,campo03,campo04,campo05 FROM tmpmaestros" & tempDifTabla & " AS temp", CadenaConexTelreLia)

                Case "t_t_tasapos"
                    BaseDatos.NonQuery("TRUNCATE t_t_tasapos", CadenaConexTelreLia)
                    BaseDatos.NonQuery("INSERT INTO t_t_tasapos (codtasapos,pesomin,pesomax,tasapos,codtipopes,codservicio,codzona) SELECT campo01,campo02,campo03,campo04,campo05,campo06,campo07 FROM tmpmaestros" & tempDifTabla & " AS temp", CadenaConexTelreLia)

                Case "t_t_traslado"
                    BaseDatos.NonQuery("TRUNCATE t_t_traslado", CadenaConexTelreLia)
                    BaseDatos.NonQuery("INSERT INTO t_t_traslado (codtraslado,traslado) SELECT campo01,campo02 FROM tmpmaestros" & tempDifTabla & " AS temp", CadenaConexTelreLia)

            End Select

            ' LOAD DATA appends, so the staging table is emptied here. Otherwise the next file's
            ' count and merge would also see these rows. This runs for every name that reached
            ' this branch, including names with no matching Case.
            BaseDatos.NonQuery("TRUNCATE tmpmaestros" & tempDifTabla, CadenaConexTelreLia)

            ' BorrarArchivosMaestro is called only for these two masters, after their merge has
            ' finished.
            If NombreArc = "t_m_usuario" Or NombreArc = "t_m_usuarionivel" Then

                BorrarArchivosMaestro(NombreArc)

            End If

            Cursor_Pointer = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Prepares a value for a single-quoted MySQL literal. Nothing and DBNull become an empty
    ''' string, since CStr on DBNull would throw. Backslashes are then doubled, and after that
    ''' single quotes are doubled. For example, O'Ro\a becomes O''Ro\\a. Numbers and dates go
    ''' through CStr, so their text follows the current culture.
    ''' </summary>
    Private Function EscaparSql(ByVal valor As Object) As String

        Dim texto As String = If(valor Is Nothing OrElse IsDBNull(valor), "", CStr(valor))

        Return Replace(Replace(texto, "\", "\\"), "'", "''")

    End Function

End Module
End Namespace
