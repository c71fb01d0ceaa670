' Reads reference data, tariffs and shipment records from the database, reads a weight from a
' serial scale, identifies the local machine by IP and MAC address, and fills the price-viewer
' grid. Most lookups share one shape: build a SELECT, run it through HacerQuery with
' CadenaConexTelreLia, copy the result, and read one column of the first row. No ORDER BY is used,
' so when several rows match, which row wins is up to the database. Some functions feed each
' other: BuscarCodigoRutaRetirarOficina nests BuscarCodigoCiudad inside
' BuscarCodigoOficinaOperativa, and fp_captura_peso passes its raw reading through LimpiarData.
' The tariff functions each return one band's base amount, percentage or limit, and callers
' combine them; the only state shared between calls is strMAC.
Imports Visor.ModulePrincipal

Namespace Visor
''' <summary>
''' Lookup helpers over the database behind CadenaConexTelreLia. Most lookups return "", 0 or 0.0 for
''' a missing row instead of raising, so callers cannot tell an absent record from a stored empty or
''' zero value. Integer codes are written into the SQL as quoted literals, and string arguments pass
''' through TextoSql first.
''' </summary>
Module funciones

#Region "VARIABLE -DECLARACION"
    ''' <summary>
    ''' Written only by ObtenerMac and kept between calls, so a later call that finds no adapter
    ''' returns the MAC from an earlier call, or Nothing if none was ever found.
    ''' </summary>
    Private strMAC As String

#End Region
    ''' <summary>
    ''' Copies every active SADEPO row (Inactivo=0) into the price grid on frmVisordePrecios:
    ''' location code in column 0, description in column 1 and a fixed zero amount in column 2.
    ''' </summary>
    Public Sub CargarGrid1()
        Dim tabla As New DataTable
        tabla = New DataTable
        tabla = HacerQuery("SELECT * FROM SADEPO where Inactivo=0", CadenaConexTelreLia)
        ' With no active rows the grid is left as it was.
        If tabla.Rows.Count > 0 Then
            For i As Integer = 0 To tabla.Rows.Count - 1
                ' Table row i is written into grid row i, so the grid must start empty; if it
                ' already has rows, the first rows are overwritten and the new blank rows stay at
                ' the end.
                frmVisordePrecios.DataGridView1.Rows.Add()
                frmVisordePrecios.DataGridView1.Rows.Item(i).Cells(0).Value = tabla.Rows(i).Item("CodUbic")
                frmVisordePrecios.DataGridView1.Rows.Item(i).Cells(1).Value = tabla.Rows(i).Item("Descrip")
                ' The amount is text with a comma decimal separator, matching the comma form
                ' fp_captura_peso produces; nothing is computed here.
                frmVisordePrecios.DataGridView1.Rows.Item(i).Cells(2).Value = "0,00"
            Next

        End If

    End Sub
    ''' <summary>
    ''' Has no As clause, so it returns Object; the value is the text form of one IP address of this
    ''' machine, found by resolving the machine's own host name through DNS.
    ''' </summary>
    Public Function DatosMaquina()
        Dim Maquina, Maquina2 As String
        '' *** OBTENER EL NOMBRE DE LA PC O PC ***'''''''''''''''''
        Maquina = System.Net.Dns.GetHostName
        Dim MIServidorDNS As Net.IPHostEntry = System.Net.Dns.GetHostEntry(Maquina)


        ' Takes the second entry (index 1) in the order DNS returns them, so the result depends on
        ' that order; a host with only one resolved address makes this index raise an exception.
        Maquina2 = MIServidorDNS.AddressList(1).ToString

        Return Maquina2


    End Function
    ''' <summary>
    ''' Finds the MAC address of the first network adapter that has IP enabled, using late-bound WMI
    ''' calls on the local machine (the "." computer name) through the winmgmts moniker.
    ''' </summary>
    Public Function ObtenerMac() As String
        Dim colItems As Object
        Dim objItem As Object
        Dim objWMIService As Object
        Dim strComputer As String
        strComputer = "."
        objWMIService = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & strComputer & "\root\cimv2")
        ' IPEnabled=TRUE leaves out adapters with no IP binding, which avoids picking up unused or
        ' virtual interfaces that have no address.
        colItems = objWMIService.ExecQuery("Select * from Win32_NetworkAdapterConfiguration where IPEnabled=TRUE")

        ' Only the first adapter is read and the loop exits at once; which adapter comes first
        ' depends on the order WMI enumerates them. With no match, strMAC keeps its earlier value.
        For Each objItem In colItems
            strMAC = objItem.MACAddress
            Exit For
        Next

        Return strMAC
    End Function
    ''' <summary>
    ''' Encodes the image as JPEG, whatever its original format, into an in-memory stream.
    ''' </summary>
    Private Function Imagen_Bytes(ByVal Imagen As Image) As Byte()
        Dim MemIMG As New System.IO.MemoryStream()
        Imagen.Save(MemIMG, Drawing.Imaging.ImageFormat.Jpeg)
        ' GetBuffer returns the stream's internal array, whose length can be larger than the bytes
        ' written, so zero bytes may follow the JPEG data.
        Return MemIMG.GetBuffer()
    End Function

    ''' <summary>
    ''' True when the configuration table has at least one row; it does not check whether codoficina
    ''' in that row holds a value.
    ''' </summary>
    Public Function ValidarOficinaConfigurada() As Boolean
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codoficina FROM t_a_configuracion"
        ' HacerQuery's table is copied with DataTable.Copy, and the rest of the method reads only
        ' the copy; every lookup below repeats this step.
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Returns the office code from the first configuration row, converted to String, or "" when
    ''' the table is empty, so an unconfigured station and a missing row look the same.
    ''' </summary>
    Public Function BuscarOficinaConfigurada() As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codoficina FROM t_a_configuracion"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codoficina")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Checks only that the office code exists in t_m_oficina; other columns in the row are not
    ''' looked at.
    ''' </summary>
    Public Function ValidarCodOficina(ByVal varCodOficina As Int32) As Boolean
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codoficina FROM t_m_oficina WHERE codoficina='" & varCodOficina & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Returns the office name, or "" when the code is unknown.
    ''' </summary>
    Public Function BuscarNombreOficina(ByVal varCodOficina As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT nombre FROM t_m_oficina WHERE codoficina='" & varCodOficina & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Returns the office-type code, which BuscarNombreTipoOficina turns into a name; 0 means the
    ''' office was not found.
    ''' </summary>
    Public Function BuscarTipoOficina(ByVal varCodOficina As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codtipoofi FROM t_m_oficina WHERE codoficina='" & varCodOficina & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codtipoofi")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Name of an office type; pairs with BuscarTipoOficina, so an unknown office gives type 0 and
    ''' then, unless type 0 exists, "".
    ''' </summary>
    Public Function BuscarNombreTipoOficina(ByVal varCodTipoOficina As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT nombre FROM t_m_tipoofi WHERE codtipoofi='" & varCodTipoOficina & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Country name by code, or "" when the code is unknown.
    ''' </summary>
    Public Function BuscarNombrePais(ByVal varCodPais As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT nombre FROM t_m_pais WHERE codpais='" & varCodPais & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' City name by code from t_m_ciudad (the operational city table, as opposed to the t_m_list_*
    ''' tables used further down).
    ''' </summary>
    Public Function BuscarNombreCiudad(ByVal varCodCiudad As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT nombre FROM t_m_ciudad WHERE codciudad='" & varCodCiudad & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' State name by code from t_m_estado.
    ''' </summary>
    Public Function BuscarNombreEstado(ByVal varCodEstado As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT nombre FROM t_m_estado WHERE codestado='" & varCodEstado & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Follows the connection id in the configuration row to t_a_conexion and returns its conexion
    ''' column. Both this and the next function depend on the configuration row pointing to an
    ''' existing connection; otherwise the join yields nothing and the result is "".
    ''' </summary>
    Public Function BuscarCadenaConexionMaestro() As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT t_a_conexion.conexion FROM t_a_conexion INNER JOIN t_a_configuracion ON (t_a_conexion.idconexion=t_a_configuracion.idconexion)"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("conexion")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Same join as BuscarCadenaConexionMaestro but reads the conexion2 column of the configured
    ''' connection.
    ''' </summary>
    Public Function BuscarCadenaConexionMaestro2() As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT t_a_conexion.conexion2 FROM t_a_conexion INNER JOIN t_a_configuracion ON (t_a_conexion.idconexion=t_a_configuracion.idconexion)"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("conexion2")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Unlike the two previous functions, it takes the connection id as an argument instead of
    ''' following the configuration row, and reads conexion3.
    ''' </summary>
    Public Function BuscarCadenaConexionMaestro3(ByVal varIdConexion As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT conexion3 FROM t_a_conexion WHERE idconexion='" & varIdConexion & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("conexion3")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Name of the configured connection; BuscarServidorConectado below runs exactly the same
    ''' query.
    ''' </summary>
    Public Function BuscarNombreConexion() As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT t_a_conexion.nombre FROM t_a_conexion INNER JOIN t_a_configuracion ON (t_a_conexion.idconexion=t_a_configuracion.idconexion)"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Same query and same column as BuscarNombreConexion, so both always return the same text.
    ''' </summary>
    Public Function BuscarServidorConectado() As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT t_a_conexion.nombre FROM t_a_conexion INNER JOIN t_a_configuracion ON (t_a_conexion.idconexion=t_a_configuracion.idconexion)"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Reads the version text from the fixed row codversion='1'; other rows in t_a_version are
    ''' ignored.
    ''' </summary>
    Public Function BuscarVersionsistema() As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT versionsistema FROM t_a_version WHERE codversion='1'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("versionsistema")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Finds the client who owns a mailbox by joining t_m_casillero to t_m_cliente. Office and
    ''' mailbox number must both match, because the query treats mailbox numbers as belonging to an
    ''' office.
    ''' </summary>
    Public Function BuscarNombreCasillero(ByVal varCodOficina As Int32, ByVal varCodCasillero As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT t_m_cliente.nombre FROM t_m_casillero INNER JOIN t_m_cliente ON (t_m_casillero.codcliente=t_m_cliente.codcliente) WHERE t_m_casillero.codcasillero='" & varCodCasillero & "' AND t_m_casillero.codoficina='" & varCodOficina & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Office abbreviation; the argument is any office code, not only an operative one.
    ''' </summary>
    Public Function BuscarSiglasOficina(ByVal varCodOficinaOpe As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT siglas FROM t_m_oficina WHERE codoficina='" & varCodOficinaOpe & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("siglas")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Looks up the mailbox by number alone, without an office; if the same number exists in
    ''' several offices, the first row returned decides the office.
    ''' </summary>
    Public Function BuscarCodigoOficinaConCodigoCasillero(ByVal varCodCasillero As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codoficina FROM t_m_casillero WHERE codcasillero='" & varCodCasillero & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codoficina")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Gives the operative office assigned to a city; used with BuscarCodigoCiudad to move from an
    ''' office to its city's operative office.
    ''' </summary>
    Public Function BuscarCodigoOficinaOperativa(ByVal varCodCiudad As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codoficinaope FROM t_m_ciudad WHERE codciudad='" & varCodCiudad & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codoficinaope")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Gives the city an office belongs to, or 0, which then passes unchanged into any chained
    ''' lookup such as BuscarCodigoOficinaOperativa.
    ''' </summary>
    Public Function BuscarCodigoCiudad(ByVal varCodOficina As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codciudad FROM t_m_oficina WHERE codoficina='" & varCodOficina & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codciudad")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Abbreviation of a shipment type.
    ''' </summary>
    Public Function BuscarSiglasTipoEnvio(ByVal varCodTipoEnvio As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT siglas FROM t_m_tipoenv WHERE codtipoenv='" & varCodTipoEnvio & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("siglas")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Counts a service as active when inactivo is '0' or NULL; an inactive service returns "" just
    ''' like a missing one.
    ''' </summary>
    Public Function BuscarNombreServicio(ByVal varCodServicio As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT nombre FROM t_m_servicio WHERE codservicio='" & varCodServicio & "' AND (inactivo='0' OR inactivo IS NULL)"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Returns the service's casillero flag, using the same active-service filter as the other
    ''' service lookups. It reads row 0 directly, with no row-count check.
    ''' </summary>
    Public Function ValidarServicioEsCasillero(ByVal varCodServicio As Int32) As Boolean
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT casillero FROM t_m_servicio WHERE codservicio='" & varCodServicio & "' AND (inactivo='0' OR inactivo IS NULL)"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows(0)("casillero") = True Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Service abbreviation, with the same active-service filter as BuscarNombreServicio.
    ''' </summary>
    Public Function BuscarSiglasServicio(ByVal varCodServicio As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT siglas FROM t_m_servicio WHERE codservicio='" & varCodServicio & "' AND (inactivo='0' OR inactivo IS NULL)"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("siglas")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' True when this postal code is registered for the given country; the same code under a
    ''' different country does not count. The code text is escaped by TextoSql before it goes into
    ''' the SQL.
    ''' </summary>
    Public Function ValidarZipCodeConPais(ByVal varZipCode As String, ByVal varCodPais As Int32) As Boolean
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT * FROM t_m_zipcode WHERE zipcode='" & TextoSql(varZipCode) & "' AND codpais='" & varCodPais & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Family code of an active service, or 0 when the service is unknown or inactive.
    ''' </summary>
    Public Function BuscarCodigoFamilia(ByVal varCodServicio As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codfamilia FROM t_m_servicio WHERE codservicio='" & varCodServicio & "' AND (inactivo='0' OR inactivo IS NULL)"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codfamilia")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Same mailbox-to-client join as BuscarNombreCasillero, but returns the client code.
    ''' </summary>
    Public Function BuscarCodigoClienteConCasillero(ByVal varCodOficina As Int32, ByVal varCodCasillero As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT t_m_cliente.codcliente FROM t_m_casillero INNER JOIN t_m_cliente ON (t_m_casillero.codcliente=t_m_cliente.codcliente) WHERE t_m_casillero.codcasillero='" & varCodCasillero & "' AND t_m_casillero.codoficina='" & varCodOficina & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codcliente")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Country that a state belongs to.
    ''' </summary>
    Public Function BuscarCodigoPais(ByVal varCodEstado As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codpais FROM t_m_estado WHERE codestado='" & varCodEstado & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codpais")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' State that a city belongs to; with BuscarCodigoPais this climbs city to state to country.
    ''' </summary>
    Public Function BuscarCodigoEstado(ByVal varCodCiudad As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codestado FROM t_m_ciudad WHERE codciudad='" & varCodCiudad & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codestado")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Service code stored on the mailbox, found by mailbox number only, with the same many-offices
    ''' caveat as BuscarCodigoOficinaConCodigoCasillero.
    ''' </summary>
    Public Function BuscarCodigoServicioCasillero(ByVal varCodCasillero As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codservicio FROM t_m_casillero WHERE codcasillero='" & varCodCasillero & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codservicio")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Weight-type code for a directed origin/destination pair; swapping the two cities looks up a
    ''' different row, which may not exist and then gives 0.
    ''' </summary>
    Public Function BuscarCodigoTipoPeso(ByVal varCodCiudadOrigen As Int32, ByVal varCodCiudadDestino As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codtipopes FROM t_m_origendestino WHERE codciudadori='" & varCodCiudadOrigen & "' AND codciudaddes='" & varCodCiudadDestino & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codtipopes")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Reads one line from the scale on COM1 and returns the weight as text with a comma decimal
    ''' separator. On any error it shows a message and returns Nothing, because the return value is
    ''' never assigned on that path.
    ''' </summary>
    Function fp_captura_peso() As String
        ' Any failure from here on (port missing or busy, read timeout, conversion) jumps to
        ' Error_PesoDigital instead of reaching the caller.
        On Error GoTo Error_PesoDigital
        Dim lngPeso As String
        Dim lngPuerto As Integer
        Dim strPuerto As String
        ' The port number is fixed at 1, so strPuerto is always "COM1".
        lngPuerto = 1
        lngPeso = ""
        strPuerto = "COM" & lngPuerto

        ' Using disposes the port when the block ends, including when an error sends control to
        ' the handler.
        Using objSerialPort As IO.Ports.SerialPort = My.Computer.Ports.OpenSerialPort(strPuerto)
            'Configuramos los parametros basicos del puerto serie
            With objSerialPort
                ' Only DataBits and ReadTimeout are set; baud rate, parity and stop bits stay at
                ' whatever the port was opened with.
                .DataBits = 8
                ' ReadLine gives up after 3600 ms without a newline and raises a timeout, which
                ' goes to the handler.
                .ReadTimeout = 3600
                ' The 70 ms pause gives the scale time to send its line before reading starts.
                System.Threading.Thread.Sleep(70) 'Esperamos mientras se recoge la cadena 
                ' ReadLine stops at the port's NewLine string and drops it; any other framing
                ' bytes stay in the text and are stripped below.
                lngPeso = .ReadLine() 'recogemos la cadena con la que nos responde el puerto
                'Quitamos los caracteres extraños con los que nos viene
                'el peso y comprobamos si se ha recogido o no el peso
                lngPeso = Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(lngPeso, Chr(1), ""), Chr(2), ""), Chr(3), ""), Chr(4), ""), " ", ""), vbLf, ""), vbCr, ""), "S", ""), Chr(14), ""), Chr(12), ""), Chr(11), ""), Chr(9), ""), Chr(8), ""), Chr(7), ""), Chr(6), ""), Chr(5), "")
                ' The Replace chain above has already removed framing control bytes, spaces, CR,
                ' LF and the letter S; LimpiarData then keeps only digits and '.'. Example:
                ' "ST,+012.50kg" becomes "T,+012.50kg" after the chain and "012.50" after
                ' LimpiarData.
                lngPeso = LimpiarData(lngPeso)
                .Close()
                ' Swaps the dot for a comma, so "012.50" is returned as "012,50", the same comma
                ' style used for the grid amounts.
                fp_captura_peso = Replace(lngPeso, ".", ",")
            End With
        End Using

        ' Leaves before the label so that a successful read does not run the error message.
        Exit Function
Error_PesoDigital:
        ' Err.Description is placed directly in front of the fixed text with no separator, so the
        ' two messages run together.
        MsgBox(Err.Description & "La balanza no esta conectada o no esta encendida. Verifique.", MsgBoxStyle.Critical)
        Exit Function
    End Function
    ''' <summary>
    ''' Keeps only ASCII digits (48–57) and '.' (46) from s, in their original order. "" or "0"
    ''' returns "0" (the integer 0 converted to String). Input with no digits at all, such as "kg",
    ''' returns "" and not "0".
    ''' </summary>
    Function LimpiarData(ByVal s As String) As String
        Dim i As Integer
        Dim str_salida As String
        Dim dato_N As Byte
        str_salida = ""
        If s = "" Or s = "0" Then
            LimpiarData = 0
            Exit Function
        End If
        ' Mid is 1-based, so i runs from 1 to Len(s) to visit every character once.
        For i = 1 To Len(s)
            dato_N = Asc(Microsoft.VisualBasic.Mid(s, i, 1))
            If (dato_N >= 48 And dato_N <= 57) Or dato_N = 46 Then
                str_salida = str_salida & Chr(dato_N)
            End If
        Next i
        LimpiarData = str_salida
    End Function
    ''' <summary>
    ''' Returns varFecha unchanged, or varFecha plus one day when varHora falls between the 22:30:00
    ''' and 23:59:59 bounds. The comparison is done on the text that Format produces, not on time
    ''' values. Only the time part of varHora is used.
    ''' </summary>
    Public Function BuscarDiaHabilFeriado(ByVal varFecha As Date, ByVal varHora As Date) As Date
        Dim dias As Integer = 0
        Dim contador As Integer = 0

        Dim nuevafecha As Date
        nuevafecha = varFecha


        If Format(varHora, "HH:mm:ss") >= Format("22:30:00", "hh:mm:ss") And Format(varHora, "HH:mm:ss") <= Format("23:59:59", "hh:mm:ss") Then
            dias = 1
            contador = 0
            ' AddDays keeps the time part of varFecha and moves only the date forward.
            nuevafecha = nuevafecha.AddDays(dias)
        End If
        Return nuevafecha
    End Function
    ''' <summary>
    ''' True when the guide number exists in t_guia_p; BuscarNumeroEnvio runs the same query.
    ''' </summary>
    Public Function ValidarGuiaRegistrada(ByVal varCodGuia As Double) As Boolean
        Dim strQuery As String
        Dim dt As New DataTable
        ' The Double guide number becomes text through the default Double-to-String conversion
        ' before being quoted into the SQL.
        strQuery = "SELECT codguia FROM t_guia_p WHERE codguia='" & varCodGuia & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Takes the date and time from the database server through GETDATE() so every station shares
    ''' one clock; with no row it falls back to the local machine's date at midnight.
    ''' </summary>
    Public Function BuscarFechaLocal() As Date
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT GETDATE() as Fecha"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("Fecha")
        Else
            Return Today
        End If
    End Function
    ''' <summary>
    ''' The column is read by the literal name "CURTIME()" because the query gives it no alias; its
    ''' text is converted to Date on return. With no row it falls back to the local time of day.
    ''' </summary>
    Public Function BuscarHoraLocal() As Date
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT CURTIME()"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("CURTIME()").ToString
        Else
            Return TimeOfDay
        End If
    End Function
    ''' <summary>
    ''' Returns 2 when the guide is a type-2 shipment for the client, otherwise 0; the filters only
    ''' allow codtipoenv='2', so no other value can come back. Any non-blank client code takes the
    ''' client-specific query; a blank one checks t_guia_p by guide code alone.
    ''' </summary>
    Public Function VerificarTipoEnvioGuia(ByVal varCodGuia As String, ByVal varCodCliente As String) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = ""
        If varCodCliente.Trim > "0" Or varCodCliente.Trim <> "" Then
            ' The UNION covers two ways a guide can belong to the client: as the sender
            ' (codtipopag 2), or as the owner of the destination mailbox on a mailbox service
            ' (codtipopag 1). Both parts match on the guide's referencia, not on codguia.
            strQuery = "SELECT guia.codtipoenv FROM guia INNER JOIN oficina ON (guia.codoficinaope=oficina.codoficina) WHERE guia.codtipoenv='2' AND guia.referencia='" & TextoSql(varCodGuia) & "' AND guia.codcliente='" & TextoSql(varCodCliente) & "' AND guia.codtipopag='2' UNION " & _
            "SELECT guia.codtipoenv FROM guia INNER JOIN oficina ON (guia.codoficinaope=oficina.codoficina) INNER JOIN casillero ON (guia.coddestinatario=casillero.codcasillero) INNER JOIN servicio ON (guia.codservicio=servicio.codservicio) WHERE guia.referencia='" & TextoSql(varCodGuia) & "' AND casillero.codcliente='" & TextoSql(varCodCliente) & "' AND servicio.casillero='t' AND guia.codtipoenv='2' AND guia.codtipopag='1'"
        Else
            strQuery = "SELECT codtipoenv FROM t_guia_p WHERE codguia='" & TextoSql(varCodGuia) & "' AND codtipoenv='2'"
        End If
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codtipoenv")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Same branching and UNION as VerificarTipoEnvioGuia, but returns the piece count (numeropie)
    ''' of the first matching row, or 0 when nothing matches.
    ''' </summary>
    Public Function VerificarTotalPiezaGuia(ByVal varCodGuia As String, ByVal varCodCliente As String) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = ""
        If varCodCliente.Trim > "0" Or varCodCliente.Trim <> "" Then
            strQuery = "SELECT guia.numeropie FROM guia INNER JOIN oficina ON (guia.codoficinaope=oficina.codoficina) WHERE guia.codtipoenv='2' AND guia.referencia='" & TextoSql(varCodGuia) & "' AND guia.codcliente='" & TextoSql(varCodCliente) & "' AND guia.codtipopag='2' UNION " & _
           "SELECT guia.numeropie FROM guia INNER JOIN oficina ON (guia.codoficinaope=oficina.codoficina) INNER JOIN casillero ON (guia.coddestinatario=casillero.codcasillero) INNER JOIN servicio ON (guia.codservicio=servicio.codservicio) WHERE guia.referencia='" & TextoSql(varCodGuia) & "' AND casillero.codcliente='" & TextoSql(varCodCliente) & "' AND servicio.casillero='t' AND guia.codtipoenv='2' AND guia.codtipopag='1'"
        Else
            strQuery = "SELECT numeropie FROM t_guia_p WHERE codguia='" & TextoSql(varCodGuia) & "' AND codtipoenv='2'"
        End If

        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("numeropie")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Reads valor1 from the settings table t_m_otros; BuscarValor2Otros and BuscarDescripcionOtros
    ''' read the other columns of the same row.
    ''' </summary>
    Public Function BuscarValorOtros(ByVal varCodOtros As Int32) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT valor1 FROM t_m_otros WHERE codotros='" & varCodOtros & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("valor1")
        Else
            Return 0.0
        End If
    End Function
    ''' <summary>
    ''' LIMIT 1 picks one office when several share the same abbreviation.
    ''' </summary>
    Public Function BuscarCodOficinaConSiglas(ByVal varSiglasOficina As String) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codoficina FROM t_m_oficina WHERE siglas='" & TextoSql(varSiglasOficina) & "' LIMIT 1"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codoficina")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' The manifiesta value is used as a Boolean, so a non-zero value means true; an unknown office
    ''' gives False.
    ''' </summary>
    Public Function VerificarOficinaManifiesta(ByVal varCodOficina As Int32) As Boolean
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT manifiesta FROM t_m_oficina WHERE codoficina='" & varCodOficina & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            If dt.Rows(0)("manifiesta") Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Client name by client code, or "" when not found.
    ''' </summary>
    Public Function BuscarNombreCliente(ByVal varCodCliente As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT t_m_cliente.nombre FROM t_m_cliente WHERE codcliente='" & varCodCliente & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Maximum weight of an active pickup route for the office. Dividing by 1000 turns the stored
    ''' value into larger units, for example 25000 becomes 25. Routes without retirarofi set, routes
    ''' with a zero or negative limit, and route 134 are left out.
    ''' </summary>
    Public Function ValidarPesoMaximoRuta(ByVal varCodRutaRet As Int32) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT (pesomax/1000) AS pesomax FROM t_m_ruta WHERE codoficinaret='" & varCodRutaRet & "' AND (retirarofi<>'0' AND retirarofi IS NOT NULL) AND inactivo='0' AND pesomax>'0' AND codruta NOT IN (134)"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("pesomax")
        Else
            Return 0.0
        End If
    End Function

    ''' <summary>
    ''' Exact match on the office name; with several offices of that name, the first row decides.
    ''' </summary>
    Public Function BuscarCodOficinaConNombre(ByVal varNombreOficina As String) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codoficina FROM t_m_oficina WHERE nombre='" & TextoSql(varNombreOficina) & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codoficina")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' True when the bag number is registered for that destination office; the same bag number for
    ''' another office does not count.
    ''' </summary>
    Public Function validarValija(ByVal varNoValija As String, ByVal varCodOficinades As Int32) As Boolean
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT novalija FROM t_novalija_p WHERE novalija='" & TextoSql(varNoValija) & "' AND codoficinades='" & varCodOficinades & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' True only when manifiestorapido equals 1; NULL or any other value gives False.
    ''' </summary>
    Public Function validarOficinaManifiestoRapido(ByVal varCodOficina As Int32) As Boolean
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT manifiestorapido FROM t_m_oficina WHERE codoficina='" & varCodOficina & "' AND manifiestorapido=1"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' User name by user code.
    ''' </summary>
    Public Function BuscarNombreUsuario(ByVal varCodUsuario As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT nombre FROM t_m_usuario WHERE codusuario='" & varCodUsuario & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Name of a shipment type; BuscarSiglasTipoEnvio reads its abbreviation.
    ''' </summary>
    Public Function BuscarNombreTipoEnvio(ByVal varCodTipoEnvio As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT nombre FROM t_m_tipoenv WHERE codtipoenv='" & varCodTipoEnvio & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Matches the document as typed, or with its first two characters removed (Mid from position
    ''' 3), so "X-1234" also finds a stored "1234". The client must also have the given payment
    ''' type.
    ''' </summary>
    Public Function BuscarNombreClienteConDocumento(ByVal varRifCi As String, ByVal varTipoCli As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT nombre FROM t_m_cliente WHERE (rifci='" & TextoSql(varRifCi) & "' OR rifci='" & TextoSql(Mid(varRifCi, 3)) & "') AND codtipopag='" & varTipoCli & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Same document matching as BuscarNombreClienteConDocumento but returns the client code, so
    ''' the two stay consistent for the same input.
    ''' </summary>
    Public Function BuscarCodigoClienteConDocumento(ByVal varRifCi As String, ByVal varTipoCli As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codcliente FROM t_m_cliente WHERE (rifci='" & TextoSql(varRifCi) & "' OR rifci='" & TextoSql(Mid(varRifCi, 3)) & "') AND codtipopag='" & varTipoCli & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codcliente")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Goes from an office to its city, then to that city's operative office (the second alias of
    ''' t_m_oficina), and returns the city of that operative office.
    ''' </summary>
    Public Function BuscarCodigoCiudadOperativa(ByVal varCodOficina As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT t_m_oficinaope.codciudad FROM t_m_ciudad INNER JOIN t_m_oficina ON (t_m_oficina.codciudad=t_m_ciudad.codciudad) INNER JOIN  t_m_oficina AS t_m_oficinaope ON (t_m_ciudad.codoficinaope=t_m_oficinaope.codoficina) WHERE t_m_oficina.codoficina='" & varCodOficina & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codciudad")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Weight type set on the city itself, as opposed to BuscarCodigoTipoPeso, which uses an
    ''' origin/destination pair.
    ''' </summary>
    Public Function BuscarCodTipoPesoCiudad(ByVal varCodCiudad As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codtipopes FROM t_m_ciudad WHERE codciudad='" & varCodCiudad & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codtipopes")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Gives the transfer code of a city; BuscarMontoTraslado turns that code into an amount.
    ''' </summary>
    Public Function BuscarCodigoTraslado(ByVal varCodCiudad As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codtraslado FROM t_m_ciudad WHERE codciudad='" & varCodCiudad & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codtraslado")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Transfer amount for a code from BuscarCodigoTraslado; 0.0 when the code has no row,
    ''' including the 0 that an unknown city produces.
    ''' </summary>
    Public Function BuscarMontoTraslado(ByVal varCodTraslado As Int32) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT traslado FROM t_t_traslado WHERE codtraslado='" & varCodTraslado & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("traslado")
        Else
            Return 0.0
        End If
    End Function
    ''' <summary>
    ''' National supplement amount stored on the city.
    ''' </summary>
    Public Function BuscarMontoComplementoNac(ByVal varCodCiudad As Int32) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT complementonac FROM t_m_ciudad WHERE codciudad='" & varCodCiudad & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("complementonac")
        Else
            Return 0.0
        End If
    End Function
    ''' <summary>
    ''' City's maximum weight, divided by 1000 in the query as in ValidarPesoMaximoRuta.
    ''' </summary>
    Public Function BuscarPesoMaximoCiudad(ByVal varCodCiudad As Int32) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT (pesomax/1000) AS pesomax FROM t_m_ciudad WHERE codciudad='" & varCodCiudad & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("pesomax")
        Else
            Return 0.0
        End If
    End Function
    ''' <summary>
    ''' Takes pesomax/1000 from the first active route whose pickup office is the given one; with
    ''' several active routes, which one is used depends on row order.
    ''' </summary>
    Public Function BuscarPesoMaximoOficina(ByVal varCodOficina As Int32) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT (pesomax/1000) AS pesomax FROM t_m_oficina INNER JOIN t_m_ruta ON (t_m_oficina.codoficina=t_m_ruta.codoficina) WHERE t_m_ruta.codoficinaret='" & varCodOficina & "' AND t_m_ruta.inactivo=0"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("pesomax")
        Else
            Return 0.0
        End If
    End Function
    ''' <summary>
    ''' Lower weight bound of the national overweight row for this weight type, service and
    ''' overweight type, with no weight filter.
    ''' </summary>
    Public Function BuscarPesoMinimoSobrePeso(ByVal varCodtipoPeso As Int32, ByVal varCodServicio As Int32, ByVal varCodTipoSobrePeso As Int32) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT pesomin FROM t_t_sobrepesonac WHERE codtipopes='" & varCodtipoPeso & "' AND codservicio='" & varCodServicio & "' AND codtiposob='" & varCodTipoSobrePeso & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("pesomin")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Base national charge from the band where pesomin &lt;= weight &lt;= pesomax. Both ends are
    ''' inclusive, so a weight equal to the top of one band and the bottom of the next matches two
    ''' rows, and the first returned wins. The Double is written into the SQL with the current
    ''' culture's decimal separator.
    ''' </summary>
    Public Function BuscarMontoBasicoNac(ByVal varCodtipoPeso As Int32, ByVal varCodServicio As Int32, ByVal varCodTipoBas As Int32, ByVal varPesoBasico As Double) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT basico FROM t_t_basiconac WHERE codtipopes='" & varCodtipoPeso & "' AND codservicio='" & varCodServicio & "' AND codtipobas='" & varCodTipoBas & "' AND (pesomin<='" & varPesoBasico & "' AND pesomax>='" & varPesoBasico & "')"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("basico")
        Else
            Return 0
        End If

    End Function
    ''' <summary>
    ''' Overweight charge for the band containing the weight, with the same inclusive bounds and
    ''' number formatting as BuscarMontoBasicoNac.
    ''' </summary>
    Public Function BuscarMontoSobrePesoNac(ByVal varCodtipoPeso As Int32, ByVal varCodServicio As Int32, ByVal varCodTipoSobrePeso As Int32, ByVal varPesoBasico As Double) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT sobrepeso FROM t_t_sobrepesonac WHERE codtipopes='" & varCodtipoPeso & "' AND codservicio='" & varCodServicio & "' AND codtiposob='" & varCodTipoSobrePeso & "' AND (pesomin<='" & varPesoBasico & "' AND pesomax>='" & varPesoBasico & "')"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("sobrepeso")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Postal fee by weight band for a weight type and service; BuscarMontoTasaPostalInt adds a
    ''' zone filter on the same table.
    ''' </summary>
    Public Function BuscarMontoTasaPostal(ByVal varCodtipoPeso As Int32, ByVal varCodServicio As Int32, ByVal varPesoBasico As Double) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT tasapos FROM t_t_tasapos WHERE codtipopes='" & varCodtipoPeso & "' AND codservicio='" & varCodServicio & "' AND (pesomin<='" & varPesoBasico & "' AND pesomax>='" & varPesoBasico & "')"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("tasapos")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' National tax rate stored on the city; BuscarImpuestoInt reads the international rate from
    ''' the same row.
    ''' </summary>
    Public Function BuscarImpuestoNac(ByVal varCodCiudad As Int32) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT ivanac FROM t_m_ciudad WHERE codciudad='" & varCodCiudad & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("ivanac")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Returns the insurance percentage of the declared-value band, not a premium. Example: a
    ''' declared 5000 inside a 1000–10000 band whose porcentaje is 1 returns 1, and callers apply
    ''' it.
    ''' </summary>
    Public Function BuscarPorcentajeSeguroNac(ByVal varMontoDeclarado As Double) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT porcentaje FROM t_t_seguro WHERE valormin<='" & varMontoDeclarado & "' AND valormax>='" & varMontoDeclarado & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("porcentaje")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Same as BuscarPorcentajeSeguroNac but uses the international insurance table t_t_seguroint.
    ''' </summary>
    Public Function BuscarPorcentajeSeguroInt(ByVal varMontoDeclarado As Double) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT porcentaje FROM t_t_seguroint WHERE valormin<='" & varMontoDeclarado & "' AND valormax>='" & varMontoDeclarado & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("porcentaje")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Municipality name from the listing tables.
    ''' </summary>
    Public Function BuscarNombreListadoMunicipio(ByVal varCodMunicipio As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT listm_nombre FROM t_m_list_municipio WHERE listm_codigo='" & varCodMunicipio & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("listm_nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Parish name from the listing tables.
    ''' </summary>
    Public Function BuscarNombreListadoParroquia(ByVal varCodParroquia As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT listprr_nombre FROM t_m_list_parroquia WHERE listprr_codigo='" & varCodParroquia & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("listprr_nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Looks up the listing city through listc_relacion2 instead of its own code;
    ''' BuscarNombreListadoCiudad uses listc_codigo.
    ''' </summary>
    Public Function BuscarNombreListadoCiudadRemitente(ByVal varCodCiudad As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT listc_nombre FROM t_m_list_ciudad WHERE listc_relacion2='" & varCodCiudad & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("listc_nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' State name reached through the master city listing t_m_list_ciudad_maestro and its
    ''' listcm_idestado column.
    ''' </summary>
    Public Function BuscarNombreListadoEstadoRemitente(ByVal varCodCiudad As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT t_m_list_estado.liste_nombre FROM t_m_list_ciudad_maestro INNER JOIN t_m_list_estado ON (t_m_list_ciudad_maestro.listcm_idestado=t_m_list_estado.liste_codigo)  WHERE t_m_list_ciudad_maestro.listcm_id='" & varCodCiudad & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("liste_nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Listing city name by the listing's own code.
    ''' </summary>
    Public Function BuscarNombreListadoCiudad(ByVal varCodCiudad As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT listc_nombre FROM t_m_list_ciudad WHERE listc_codigo='" & varCodCiudad & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("listc_nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Listing state name by the listing's own code.
    ''' </summary>
    Public Function BuscarNombreListadoEstado(ByVal varCodEstado As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT liste_nombre FROM t_m_list_estado WHERE liste_codigo='" & varCodEstado & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("liste_nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Maps an operational city code (stored as codciudadzoom) to the listing state code through
    ''' the listing city.
    ''' </summary>
    Public Function BuscarCodigoEstadoConCiudad(ByVal varCodCiudad As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT t_m_list_estado.liste_codigo FROM t_m_list_ciudad INNER JOIN t_m_list_estado ON (t_m_list_ciudad.codestado=t_m_list_estado.liste_codigo) WHERE t_m_list_ciudad.codciudadzoom='" & varCodCiudad & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("liste_codigo")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Goes the other way from BuscarCodigoEstadoConCiudad: takes the state of an operational city
    ''' and returns the matching codestadozoom held in the listing state table.
    ''' </summary>
    Public Function BuscarCodigoEstadoDesConCiudad(ByVal varCodCiudad As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT t_m_list_estado.codestadozoom FROM t_m_list_estado INNER JOIN t_m_ciudad ON (t_m_ciudad.codestado=t_m_list_estado.codestadozoom) WHERE t_m_ciudad.codciudad='" & varCodCiudad & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codestadozoom")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' For city code 19 the listing city is found through the municipality relation; for any other
    ''' code, through codciudadzoom. The argument not needed by the chosen branch is ignored.
    ''' </summary>
    Public Function BuscarCodigoDireccionIpo(ByVal varCodCiudad As Int32, ByVal varCodMunicipio As Int32, ByVal varCodCiudadZoom As Int32) As Int32
        Dim strQuery As String = ""
        Dim dt As New DataTable
        If varCodCiudad = 19 Then
            strQuery = "SELECT listc_codigo AS codciudadipo FROM t_m_list_ciudad WHERE listc_relacion='" & varCodMunicipio & "'"
        Else
            strQuery = "SELECT listc_codigo as codciudadipo FROM t_m_list_ciudad WHERE codciudadzoom='" & varCodCiudadZoom & "'"
        End If
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codciudadipo")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Looks up only by municipality and parish. CAST AS SIGNED compares the stored text as
    ''' numbers, so a stored "05" matches 5. LIMIT 1 returns one code when several rows share the
    ''' pair.
    ''' </summary>
    Public Function BuscarCodigoPostal(ByVal varCodCiudad As Int32, ByVal varCodEstado As Int32, ByVal varCodMunicipio As Int32, ByVal varCodParroquia As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codp_codigo FROM t_m_codigo_postal WHERE CAST(codp_municipio AS SIGNED)='" & varCodMunicipio & "' AND CAST(codp_parroquia AS SIGNED)='" & varCodParroquia & "' LIMIT 1"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codp_codigo")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Same join as BuscarCodigoEstadoDesConCiudad but returns the listing state's name.
    ''' </summary>
    Public Function BuscarNombreEstadoDesConCiudad(ByVal varCodCiudad As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT t_m_list_estado.liste_nombre FROM t_m_list_estado INNER JOIN t_m_ciudad ON (t_m_ciudad.codestado=t_m_list_estado.codestadozoom) WHERE t_m_ciudad.codciudad='" & varCodCiudad & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("liste_nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Tariff zone of a country; BuscarMontoBasicoInt, BuscarMontoSobrePesoInt and
    ''' BuscarPesoMinimoSobrePesoInt take this zone.
    ''' </summary>
    Public Function BuscarCodigoZona(ByVal varCodPais As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codzona FROM t_m_pais WHERE codpais='" & varCodPais & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codzona")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Cash-on-delivery commission. With no merchandise value it uses modalidad 1 rows, and the
    ''' percentage applies to varSubTotal; otherwise it uses the modalidad 2 band containing the
    ''' merchandise value, and the percentage applies to that value. In both cases a non-zero fixed
    ''' comision wins over the percentage.
    ''' </summary>
    Public Function BuscarComisionMercanciaCOD(ByVal varMontoMercancia As Double, ByVal varSubTotal As Double, ByVal varMontoSobrepeso As Double) As Double
        Dim strQuery As String = ""
        Dim dt As New DataTable
        If varMontoMercancia = 0 Then
            If varMontoSobrepeso = 0 Then
                ' No merchandise and no overweight: picks the modalidad 1 band that contains 0.
                strQuery = "SELECT * FROM t_t_comision WHERE valormin<='" & varMontoMercancia & "' AND valormax>='" & varMontoMercancia & "' AND modalidad='1'"
            Else
                ' No merchandise but with overweight: takes the first modalidad 1 row with a
                ' non-zero percentage, whatever its value band.
                strQuery = "SELECT * FROM t_t_comision WHERE porcentaje<>'0' AND modalidad='1'"
            End If

            dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
            If dt.Rows.Count > 0 Then
                If CDbl(dt.Rows(0)("comision")) <> 0 Then
                    Return dt.Rows(0)("comision")
                Else
                    ' Example: subtotal 200 and porcentaje 5 give 200 * 5 / 100 = 10.
                    Return varSubTotal * CDbl(dt.Rows(0)("porcentaje")) / 100
                End If
            Else
                Return 0
            End If
        Else
            strQuery = "SELECT * FROM t_t_comision WHERE valormin<='" & varMontoMercancia & "' AND valormax>='" & varMontoMercancia & "' AND modalidad='2'"
            dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
            If dt.Rows.Count > 0 Then
                If CDbl(dt.Rows(0)("comision")) <> 0 Then
                    Return dt.Rows(0)("comision")
                Else
                    ' Example: merchandise 1000 in a band with comision 0 and porcentaje 2 gives
                    ' 1000 * 2 / 100 = 20.
                    Return (varMontoMercancia * CDbl(dt.Rows(0)("porcentaje")) / 100)
                End If
            Else
                Return 0
            End If
        End If

    End Function
    ''' <summary>
    ''' Capital city of a country, or "" when the country is unknown.
    ''' </summary>
    Public Function BuscarNonbreCapitalInternacional(ByVal varCodPais As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT capital FROM t_m_pais WHERE codpais='" & varCodPais & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("capital")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' International base charge by zone, service, shipment type and weight band. The weight has
    ''' its comma changed to a dot, so 2,5 is sent as '2.5' whatever the culture. The other band
    ''' lookups do not make this change.
    ''' </summary>
    Public Function BuscarMontoBasicoInt(ByVal varCodZona As Int32, ByVal varCodServicio As Int32, ByVal varCodTipoEnv As Int32, ByVal varPesoBasico As Double) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT basico FROM t_t_basicoint WHERE codservicio='" & varCodServicio & "' AND codzona='" & varCodZona & "' AND codtipoenv='" & varCodTipoEnv & "' AND (pesomax>='" & Replace(CStr(varPesoBasico), ",", ".") & "' AND pesomin<='" & Replace(CStr(varPesoBasico), ",", ".") & "')"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("basico")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' International supplement of the city where the given office is located.
    ''' </summary>
    Public Function BuscarMontoComplementoInt(ByVal varCodOficina As Int32) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT t_m_ciudad.complementoint FROM t_m_ciudad INNER JOIN t_m_oficina ON (t_m_oficina.codciudad=t_m_ciudad.codciudad) WHERE t_m_oficina.codoficina='" & varCodOficina & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("complementoint")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' International overweight charge by zone, service and weight band; the weight is written in
    ''' the current culture's format.
    ''' </summary>
    Public Function BuscarMontoSobrePesoInt(ByVal varCodZona As Int32, ByVal varCodServicio As Int32, ByVal varPesoBasico As Double) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT sobrepeso FROM t_t_sobrepesoint WHERE codzona='" & varCodZona & "' AND codservicio='" & varCodServicio & "' AND (pesomin<='" & varPesoBasico & "' AND pesomax>='" & varPesoBasico & "')"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("sobrepeso")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Returns the highest pesomax among the basic international bands for the zone and service.
    ''' The aggregate returns one row even when no band matches, so the 0 branch is reached only if
    ''' the query returns no row at all.
    ''' </summary>
    Public Function BuscarPesoMinimoSobrePesoInt(ByVal varCodZona As Int32, ByVal varCodServicio As Int32) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT MAX(pesomax) AS pesomax  FROM t_t_basicoint WHERE codzona='" & varCodZona & "' AND codservicio='" & varCodServicio & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("pesomax")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Same postal-fee band as BuscarMontoTasaPostal, limited to one zone.
    ''' </summary>
    Public Function BuscarMontoTasaPostalInt(ByVal varCodtipoPeso As Int32, ByVal varCodServicio As Int32, ByVal varPesoBasico As Double, ByVal varCodZona As Int32) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT tasapos FROM t_t_tasapos WHERE codtipopes='" & varCodtipoPeso & "' AND codservicio='" & varCodServicio & "' AND (pesomin<='" & varPesoBasico & "' AND pesomax>='" & varPesoBasico & "') AND codzona='" & varCodZona & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("tasapos")
        Else
            Return 0.0
        End If
    End Function
    ''' <summary>
    ''' International tax rate stored on the city.
    ''' </summary>
    Public Function BuscarImpuestoInt(ByVal varCodCiudad As Int32) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT ivaint FROM t_m_ciudad WHERE codciudad='" & varCodCiudad & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("ivaint")
        Else
            Return 0.0
        End If
    End Function
    ''' <summary>
    ''' Counts half-kilo steps in the overweight, rounding any remainder up. Example: 1.2 / 0.5 =
    ''' 2.4, which has a fraction, so 3; 1.0 gives exactly 2; 0.5 gives 1. The first branch returns
    ''' the same value the last branch would.
    ''' </summary>
    Public Function BuscarNumeroMedioKilos(ByVal varSobrePeso As Double) As Integer
        Dim numero As Double = 0
        numero = 0.5
        If varSobrePeso = numero Then
            Return Int(varSobrePeso / 0.5)
        ElseIf (varSobrePeso / 0.5) - Int(varSobrePeso / 0.5) > 0 Then
            Return Int(varSobrePeso / 0.5) + 1
        Else
            Return Int(varSobrePeso / 0.5)
        End If

    End Function
    ''' <summary>
    ''' Fixed surcharge from t_m_otros row 2: valor2 is the weight threshold and valor1 the amount.
    ''' The test is strict, so with valor2 30, a weight of 31 returns valor1 and exactly 30 returns
    ''' 0.
    ''' </summary>
    Public Function BuscarRecargoFijo(ByVal varPesoBruto As Double) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT valor1, valor2 FROM t_m_otros WHERE codotros='2'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            If varPesoBruto > CDbl(dt.Rows(0)("valor2")) Then
                Return dt.Rows(0)("valor1")
            End If
        End If
        Return 0.0
    End Function
    ''' <summary>
    ''' Country abbreviation.
    ''' </summary>
    Public Function BuscarSiglasPais(ByVal varCodPais As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT siglas FROM t_m_pais WHERE codpais='" & varCodPais & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("siglas")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Builds the office address line for invoices as direccion, city, "EDO:" and state, then
    ''' "Telef:" and phone 1. A NULL in any of these columns becomes empty text in the
    ''' concatenation.
    ''' </summary>
    Public Function BuscarDireccionOficinaFactura(ByVal varCodOficina As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT t_m_oficina.direccion,t_m_ciudad.nombre AS ciudad,t_m_estado.nombre AS estado,t_m_oficina.telefono1 FROM t_m_oficina INNER JOIN t_m_ciudad ON (t_m_oficina.codciudad=t_m_ciudad.codciudad) INNER JOIN t_m_estado ON (t_m_ciudad.codestado=t_m_estado.codestado) WHERE t_m_oficina.codoficina='" & varCodOficina & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("direccion") & " " & dt.Rows(0)("ciudad") & ", EDO: " & dt.Rows(0)("estado") & ", Telef: " & dt.Rows(0)("telefono1")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Series number: "01" followed by the office's codlocal, so codlocal 5 gives "015".
    ''' </summary>
    Public Function BuscarNumeroSerie(ByVal varCodOficina As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codlocal FROM t_m_oficina WHERE codoficina='" & varCodOficina & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return "01" & dt.Rows(0)("codlocal")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Route number of an active pickup route for the office; retirarofi must be exactly '1' here,
    ''' not just non-zero as in ValidarPesoMaximoRuta.
    ''' </summary>
    Public Function BuscarNumeroRutaOficinaRetiro(ByVal varCodOficinaRet As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT numerorut FROM t_m_ruta WHERE codoficinaret='" & varCodOficinaRet & "' AND retirarofi='1' AND inactivo='0'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("numerorut")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Street address of the office only; BuscarDireccionOficinaFactura adds city, state and phone.
    ''' </summary>
    Public Function BuscarDireccionRetirarOficina(ByVal varCodOficina As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT t_m_oficina.direccion FROM t_m_oficina WHERE codoficina='" & varCodOficina & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("direccion")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Phone prefix for a prefix id, returned as an Int32, so any leading zero in the stored prefix
    ''' is lost.
    ''' </summary>
    Public Function BuscarCodigoCelular(ByVal varCodCodigo As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codigo FROM t_m_codigotelef WHERE codcodigo='" & varCodCodigo & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codigo")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Same query as ValidarGuiaRegistrada: True when the guide exists in t_guia_p.
    ''' </summary>
    Public Function BuscarNumeroEnvio(ByVal varCodGuia As Double) As Boolean
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codguia FROM t_guia_p WHERE codguia='" & varCodGuia & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns the same code that was passed in when it exists and 0 otherwise, so it works as an
    ''' existence check.
    ''' </summary>
    Public Function BuscarCodigoTipoDocumento(ByVal varCodCodigo As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codtipodoc FROM t_m_tipodoc WHERE codtipodoc='" & varCodCodigo & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codtipodoc")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Seeds Random with the user code, so the same user gets the same number on every call. The
    ''' value is converted to text and back to Int32 when returned.
    ''' </summary>
    Public Function GenerarNumeroAleatorioCon(ByVal varCodUsuario As Int32) As Int32
        Dim semilla As New Random(Convert.ToInt32(varCodUsuario))
        Return Convert.ToString(semilla.Next)
    End Function
    ''' <summary>
    ''' Takes the first five digits of a clock-seeded random number. Example: 987654321 becomes
    ''' "98765", so 98765; a value with fewer digits, such as 4321, is kept whole.
    ''' </summary>
    Public Function GenerarNumeroAleatorioSin() As Int32
        Dim semilla As New Random
        Return Mid(Convert.ToString(semilla.Next), 1, 5)
    End Function
    ''' <summary>
    ''' Payment-type name.
    ''' </summary>
    Public Function BuscarNombreTipoPago(ByVal varCodTipoPago As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT nombre FROM t_m_tipopag WHERE codtipopag='" & varCodTipoPago & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' International dialling code of the country, or the text "000" when the country is unknown
    ''' instead of "".
    ''' </summary>
    Public Function BuscarCodigoAreaInternacional(ByVal varCodPais As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codareaint FROM t_m_pais WHERE codpais='" & varCodPais & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codareaint")
        Else
            Return "000"
        End If
    End Function
    ''' <summary>
    ''' True when t_m_codfactura has at least one row; the argument plays no part in the query.
    ''' </summary>
    Public Function BuscarNumeroCorrelativoInicial(ByVal varCodOficina As Int32) As Boolean
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codfactura FROM t_m_codfactura ORDER BY codfactura DESC  LIMIT 1"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Abbreviation of the client's document type; the client must also have the given payment
    ''' type.
    ''' </summary>
    Public Function BuscarSiglasTipoDocumento(ByVal varCodCliente As Int32, ByVal varCodTipoCliente As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT t_m_tipodoc.siglas FROM t_m_cliente INNER JOIN t_m_tipodoc ON (t_m_cliente.codtipodoc=t_m_tipodoc.codtipodoc) WHERE t_m_cliente.codcliente='" & varCodCliente & "' AND t_m_cliente.codtipopag='" & varCodTipoCliente & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("siglas")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Time the guide was registered, taken from its text form. With no row it returns the text
    ''' "00:00:00" converted to Date, which is midnight.
    ''' </summary>
    Public Function BuscarHoraRegistroEnvio(ByVal varCodGuia As Double) As Date
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT horaregistro FROM t_guiafactura WHERE codguia='" & varCodGuia & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("horaregistro").ToString
        Else
            Return "00:00:00"
        End If
    End Function
    ''' <summary>
    ''' Operational closing time from the configuration row, converted from text to Date.
    ''' </summary>
    Public Function BuscarHoraCierreOperativo() As Date
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT horacierreope FROM t_a_configuracion"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("horacierreope").ToString
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Type code of a status.
    ''' </summary>
    Public Function BuscarCodigoTipoEstatus(ByVal Varcodestatus As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codtipo FROM t_m_estatus WHERE codestatus='" & Varcodestatus & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codtipo")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Wraps the status abbreviation as "ESTATUS - (X)" for display; an unknown status gives ""
    ''' without the wrapper.
    ''' </summary>
    Public Function BuscarSiglasEstatus(ByVal Varcodestatus As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT siglas FROM t_m_estatus WHERE codestatus='" & Varcodestatus & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return "ESTATUS - (" & dt.Rows(0)("siglas") & ")"
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Accepts a pickup route either at the office itself or at its city's operative office, and
    ''' returns the highest codruta among active routes with a positive weight limit. An unknown
    ''' office chains to 0, which adds codoficinaret='0' to the OR.
    ''' </summary>
    Public Function BuscarCodigoRutaRetirarOficina(ByVal Varcodoficina As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codruta FROM t_m_ruta WHERE (codoficinaret='" & Varcodoficina & "' OR codoficinaret='" & BuscarCodigoOficinaOperativa(BuscarCodigoCiudad(Varcodoficina)) & "') AND retirarofi=1 AND inactivo=0 AND pesomax>0 ORDER BY codruta DESC"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codruta")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Name of a collecting recipient by document, matched exactly after escaping.
    ''' </summary>
    Public Function BuscarNombreDestinatarioRetira(ByVal Varrifcides As String) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT nombre FROM t_m_destinatarioret WHERE rifcides='" & TextoSql(Varrifcides) & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Route number for a route code, only while the route is active and marked for pickup.
    ''' </summary>
    Public Function BuscarNumeroRutaRetirarOficina(ByVal varCodRuta As Int32) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT numerorut FROM t_m_ruta WHERE codruta='" & varCodRuta & "' AND retirarofi=1 AND inactivo=0"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("numerorut")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' The cod column is used as a Boolean; an unknown city counts as not accepting cash on
    ''' delivery.
    ''' </summary>
    Public Function ValidarCiudadAceptaCOD(ByVal varCodCiudad As Int32) As Boolean
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT cod FROM t_m_ciudad WHERE codciudad='" & varCodCiudad & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            If dt.Rows(0)("cod") Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Name of an invoice service type.
    ''' </summary>
    Public Function BuscarNombreFacturaServicio(ByVal varCodTipoFacSer As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT nombre FROM t_m_tipofacturaser WHERE codtipofacser='" & varCodTipoFacSer & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' True when the mailbox is flagged inactive; a mailbox that does not exist gives False, the
    ''' same as an active one.
    ''' </summary>
    Public Function ValidarCasilleroInactivo(ByVal varCodOficina As Int32, ByVal varCodCasillero As Int32) As Boolean
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT inactivo FROM t_m_casillero WHERE codcasillero='" & varCodCasillero & "' AND codoficina='" & varCodOficina & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            If dt.Rows(0)("inactivo") Then
                Return True
            Else
                Return False
            End If

        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Client's document by client code, the reverse of BuscarCodigoClienteConDocumento.
    ''' </summary>
    Public Function BuscarDocumentoClienteConCodcliente(ByVal varCodCliente As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT t_m_cliente.rifci FROM t_m_cliente WHERE codcliente='" & varCodCliente & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("rifci")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Returns the guide's ingreso flag. A guide with no row in t_guia_p returns True, the same as
    ''' a guide that has been entered.
    ''' </summary>
    Public Function ValidarGuiaIngresoManifiesto(ByVal varCodGuia As Double) As Boolean
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT ingreso FROM t_guia_p WHERE codguia='" & varCodGuia & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            If dt.Rows(0)("ingreso") Then
                Return True
            Else
                Return False
            End If

        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Document-type code from its abbreviation, the reverse of BuscarSiglasTipoDocumento.
    ''' </summary>
    Public Function BuscarCodigoTipoDocumentoSiglas(ByVal varSiglas As String) As Int32
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codtipodoc FROM t_m_tipodoc WHERE siglas='" & TextoSql(varSiglas) & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("codtipodoc")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' True when the guide has a cash-on-delivery record with an invoice number; an empty string
    ''' counts the same as NULL.
    ''' </summary>
    Public Function ValidarFacturaCodOpe(ByVal varCodguia As Double) As Boolean
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codguia FROM t_guiacodope WHERE codguia='" & varCodguia & "' AND (numerofac<>'' AND numerofac IS NOT NULL)"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Invoice number of the guide's cash-on-delivery record, whether or not one was stored.
    ''' </summary>
    Public Function BuscarNumeroFacturaCodOpe(ByVal varCodguia As Double) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT numerofac FROM t_guiacodope WHERE codguia='" & varCodguia & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("numerofac")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Courier name; an inactive courier returns "" like a missing one.
    ''' </summary>
    Public Function BuscarNombreMensajero(ByVal varCodMensajero As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT nombre FROM t_m_mensajero WHERE codmensajero='" & varCodMensajero & "' AND inactivo='0'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("nombre")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Like ValidarFacturaCodOpe, but also requires that no receipt number is recorded yet:
    ''' invoiced and not yet paid.
    ''' </summary>
    Public Function ValidarEnvioCodOpe(ByVal varCodguia As Double) As Boolean
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT codguia FROM t_guiacodope WHERE codguia='" & varCodguia & "' AND (numerofac<>'' AND numerofac IS NOT NULL) AND (numerorec='' OR numerorec IS NULL)"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The anulada column is used as a Boolean; an invoice number that does not exist gives False,
    ''' the same as a valid invoice.
    ''' </summary>
    Public Function ValidarFacturaAnulada(ByVal varNumeroFactura As String) As Boolean
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT anulada FROM t_factura WHERE numerofac='" & TextoSql(varNumeroFactura) & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            If dt.Rows(0)("anulada") Then
                Return True
            Else
                Return False
            End If

        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Description text of a t_m_otros row.
    ''' </summary>
    Public Function BuscarDescripcionOtros(ByVal varCodOtros As Int32) As String
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT descripcion FROM t_m_otros WHERE codotros='" & varCodOtros & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("descripcion")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' valor2 of a t_m_otros row; for row 2 this is the weight threshold that BuscarRecargoFijo
    ''' uses.
    ''' </summary>
    Public Function BuscarValor2Otros(ByVal varCodOtros As Int32) As Double
        Dim strQuery As String
        Dim dt As New DataTable
        strQuery = "SELECT valor2 FROM t_m_otros WHERE codotros='" & varCodOtros & "'"
        dt = HacerQuery(strQuery, CadenaConexTelreLia).Copy
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("valor2")
        Else
            Return 0.0
        End If
    End Function
    ''' <summary>
    ''' Doubles every single quote so text can sit inside a quoted SQL literal, for example O'Hara
    ''' becomes O''Hara; other characters pass through unchanged.
    ''' </summary>
    Private Function TextoSql(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

End Module
End Namespace
