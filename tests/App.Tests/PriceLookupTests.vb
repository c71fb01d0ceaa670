Imports System.Drawing

''' <summary>
''' The main window's price look-up against the SQL Server stand-in's sample data, driven
''' directly, as the start leaves it once the activation is checked: the window is the default
''' instance that the start opens and CargarGrid1 fills.
''' </summary>
Public Class PriceLookupTests
    Implements IClassFixture(Of ServidorSql), IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from an empty working
    ''' directory and cleared settings, with Factor loaded from SACONF through BuscarDatosSaint and
    ''' every Ver* field shown; a test saves any setting it changes before calling Principal.
    ''' </summary>
    Public Sub New(ByVal sql As ServidorSql)
        NuevoDirectorio()
        CadenaConexTelreLia = sql.Cadena
        BuscarDatosSaint()
        ' BuscarProducto reads column "Precio" & this value, so 1 selects Precio1.
        SaveSetting("Garrarix_Vysor", "Counts", "Precio", 1)
        For Each ver As String In {"VerExistencia", "VerMarca", "VerUnidad", "VerBaseImponible", "VerImpuesto", "VerTotalDivisas", "VerPrecioU", "VerPrecioUD"}
            SaveSetting("Garrarix_Vysor", "Counts", ver, 1)
        Next
    End Sub

    ''' <summary>
    ''' The click handler trims the text and passes it to BuscarProducto.
    ''' </summary>
    Private Sub Buscar(ByVal f As frmVisordePrecios, ByVal codigo As String)
        f.txtCodigo.Text = codigo
        f.cmdBuscar.PerformClick()
    End Sub

    ''' <summary>
    ''' Each grid row gives "CodUbic=stock", taken from cells 0 and 2, the cells that Limpiar and
    ''' BuscarProducto write.
    ''' </summary>
    Private Function Existencias(ByVal f As frmVisordePrecios) As String()
        Return f.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value & "=" & r.Cells(2).Value)).ToArray
    End Function

    ''' <summary>
    ''' Dropping the default instance makes the next test's Principal create a new window, whose
    ''' Load applies that test's settings.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Global.My.MyProject.Forms.frmVisordePrecios = Nothing
    End Sub

    <Fact>
    Public Sub AlCargarAplicaLosParametrosGuardados()
        SaveSetting("Garrarix_Vysor", "Counts", "Pais", "Venezuela")
        SaveSetting("Garrarix_Vysor", "Counts", "Moneda", "Bs.")
        SaveSetting("Garrarix_Vysor", "Counts", "Precio", 3)
        SaveSetting("Garrarix_Vysor", "Counts", "VerMarca", 0)
        SaveSetting("Garrarix_Vysor", "Counts", "Timer", 7)
        SaveSetting("Garrarix_Vysor", "Counts", "Contacto", "0414-5550101")

        ' Load applies the settings only once, so they are saved first.
        Dim f As frmVisordePrecios = Principal()

        Assert.Equal("Precio 3", f.lblNombrePrecio.Text)
        ' With no saved EtiquetaTotal the label is "Total a Pagar" followed by the Moneda value.
        Assert.Equal("Total a Pagar Bs.", f.lblEtiqPrecioIva.Text)
        Assert.False(f.txtMarca.Visible OrElse f.lblMarca.Visible)
        Assert.True(f.txtUnidad.Visible AndAlso f.lblUnidad.Visible)
        ' A saved Timer of 7 seconds becomes 7 * 1000 ms.
        Assert.Equal(7000, f.Timer1.Interval)
        Assert.EndsWith(" - 0414-5550101", f.Text)
        Assert.Equal({"01=0,00", "02=0,00"}, Existencias(f))
    End Sub

    <Fact>
    Public Sub DosProductosMuestranSusValores()
        ' BuscarProducto looks for Imagen\<code>.jpg under the working directory.
        Directory.CreateDirectory(Path.Combine(Environment.CurrentDirectory, "Imagen"))
        Using foto As New Bitmap(7, 5)
            foto.Save(Path.Combine(Environment.CurrentDirectory, "Imagen", "P001.jpg"), Imaging.ImageFormat.Jpeg)
        End Using
        Dim f As frmVisordePrecios = Principal()

        Buscar(f, "P001")

        Assert.Equal("ARROZ 1KG", f.lblDescripcion.Text)
        Assert.Equal({"MARY", "UND", FormatNumber(30, 2)}, {f.lblMarca.Text, f.lblUnidad.Text, f.lblExistencia.Text})
        ' The price is 73 and the tax 73 * 16 / 100 = 11.68, so the total is 84.68; with 24 units
        ' per package that gives 2032.32.
        Assert.Equal({FormatNumber(73, 2), FormatNumber(11.68, 2), FormatNumber(84.68, 2), FormatNumber(2032.32, 2)}, {f.lblPrecio.Text, f.lblImpuesto.Text, f.lblPrecioIva.Text, f.lblPrecioU.Text})
        ' Each value is divided by Factor 36.5: 73 gives 2, 84.68 gives 2.32 and 2032.32 gives
        ' 55.68.
        Assert.Equal({FormatNumber(2, 2), FormatNumber(0.32, 2), FormatNumber(2.32, 2), FormatNumber(55.68, 2)}, {f.lblPrecioUsd.Text, f.lblImpuestoUsd.Text, f.lblPrecioUD.Text, f.lblDivisas.Text})
        Assert.Equal({"01=20,00", "02=10,00"}, Existencias(f))
        Assert.Equal(New Size(7, 5), f.PictureBox1.Image.Size)

        ' The setting is read at each look-up, so P002 uses Precio2 without the window reloading.
        SaveSetting("Garrarix_Vysor", "Counts", "Precio", 2)
        Buscar(f, "P002")

        Assert.Equal("ACEITE 1L", f.lblDescripcion.Text)
        Assert.Equal({FormatNumber(140, 2), FormatNumber(0, 2), FormatNumber(140, 2), FormatNumber(1680, 2)}, {f.lblPrecio.Text, f.lblImpuesto.Text, f.lblPrecioIva.Text, f.lblPrecioU.Text})
        Assert.Equal(FormatNumber(140 / 36.5, 2), f.lblPrecioUD.Text)
        Assert.Equal({"01=12,00", "02=0,00"}, Existencias(f))
        ' P002 has no image file, so the sin_imagen resource is shown.
        Assert.NotEqual(New Size(7, 5), f.PictureBox1.Image.Size)
    End Sub

    <Fact>
    Public Sub CodigoDesconocidoLoDiceYLimpia()
        Dim f As frmVisordePrecios = Principal()
        Buscar(f, "P001")

        ' Limpiar runs before the query, so nothing from P001 remains.
        Buscar(f, "X999")

        Assert.Contains("no encontrado", f.lblDescripcion.Text)
        Assert.Equal({"", "", ""}, {f.lblPrecio.Text, f.lblPrecioIva.Text, f.lblMarca.Text})
        Assert.Equal({"01=0,00", "02=0,00"}, Existencias(f))
        Assert.Null(f.PictureBox1.Image)
    End Sub

    <Fact>
    Public Sub ElTimerLimpiaElProducto()
        SaveSetting("Garrarix_Vysor", "Counts", "Timer", 1)
        Dim f As frmVisordePrecios = Principal()

        Buscar(f, "P001")
        Assert.Equal("ARROZ 1KG", f.lblDescripcion.Text)

        ' Esperar pumps messages so that the one-second Tick can fire.
        Assert.True(Esperar(Function() f.lblDescripcion.Text = "", 5))
        Assert.Equal({"", ""}, {f.lblPrecioIva.Text, f.txtCodigo.Text})
        Assert.Equal({"01=0,00", "02=0,00"}, Existencias(f))
    End Sub

End Class
