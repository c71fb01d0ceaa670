Imports System.Data.SqlClient

Namespace Visor
''' <summary>
''' The price viewer's main window. A product code typed or scanned (Enter) is looked up in the
''' accounting database and its description, prices, stock and image are shown until Timer1
''' clears them. Settings are read from "Garrarix_Vysor"/"Counts" as frmParametros saves them.
''' </summary>
Public Class frmVisordePrecios

    Private Sub frmVisordePrecios_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AplicarParametros()
        CargarGrid1()
        Limpiar()
    End Sub

    ''' <summary>
    ''' Applies the saved settings to this window, as frmParametros applies them on Aceptar.
    ''' A missing Ver* key hides its fields; a missing Timer is 5 seconds and a missing label
    ''' "Total a Pagar", as frmParametros reads them.
    ''' </summary>
    Private Sub AplicarParametros()
        PAIS = GetSetting("Garrarix_Vysor", "Counts", "Pais", "")
        MONEDA = GetSetting("Garrarix_Vysor", "Counts", "Moneda", "")
        lblNombrePrecio.Text = "Precio " & GetSetting("Garrarix_Vysor", "Counts", "Precio", "")

        txtExistencia.Visible = Ver("VerExistencia")
        lblExistencia.Visible = txtExistencia.Visible
        txtMarca.Visible = Ver("VerMarca")
        lblMarca.Visible = txtMarca.Visible
        txtUnidad.Visible = Ver("VerUnidad")
        lblUnidad.Visible = txtUnidad.Visible
        txtBaseImponible.Visible = Ver("VerBaseImponible")
        lblPrecio.Visible = txtBaseImponible.Visible
        lblPrecioUsd.Visible = txtBaseImponible.Visible
        txtImpuesto.Visible = Ver("VerImpuesto")
        lblImpuesto.Visible = txtImpuesto.Visible
        lblImpuestoUsd.Visible = txtImpuesto.Visible
        txtDivisas.Visible = Ver("VerTotalDivisas")
        lblDivisas.Visible = txtDivisas.Visible
        txtPrecioU.Visible = Ver("VerPrecioU")
        lblPrecioU.Visible = txtPrecioU.Visible
        txtPrecioUD.Visible = Ver("VerPrecioUD")
        lblPrecioUD.Visible = txtPrecioUD.Visible

        varTimer = CInt(GetSetting("Garrarix_Vysor", "Counts", "Timer", "5"))
        Timer1.Interval = varTimer * 1000
        varEtiquetaTotal = GetSetting("Garrarix_Vysor", "Counts", "EtiquetaTotal", "Total a Pagar")
        lblEtiqPrecioIva.Text = varEtiquetaTotal & " " & MONEDA

        Dim contacto As String = GetSetting("Garrarix_Vysor", "Counts", "Contacto", "")
        Text = "Visor de Precios - " & PAIS.ToUpper & " - " & wi & " x " & he & IIf(contacto <> "", " - " & contacto, "")
    End Sub

    Private Function Ver(ByVal clave As String) As Boolean
        Return GetSetting("Garrarix_Vysor", "Counts", clave, "") = "1"
    End Function

    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        BuscarProducto(txtCodigo.Text.Trim)
    End Sub

    ''' <summary>
    ''' Looks a product code up and shows it: the price level set by Precio, its tax (Impuesto is
    ''' a rate in percent), the total, the package total (CantEmpaq units), the foreign-currency
    ''' values through Factor, and the stock of each warehouse in the grid. An unknown code says so.
    ''' Timer1 then clears the window.
    ''' </summary>
    Public Sub BuscarProducto(ByVal codigo As String)
        Timer1.Stop()
        Limpiar()
        If codigo = "" Then Exit Sub

        Dim producto As DataTable = HacerQuery("SELECT CodProd, Descrip, Marca, Unidad, Precio1, Precio2, Precio3, Impuesto, Existen, CantEmpaq FROM SAPROD WHERE CodProd = @CodProd", CadenaConexTelreLia, New SqlParameter("@CodProd", codigo))
        If producto.Rows.Count = 0 Then
            lblDescripcion.Text = "Producto no encontrado: " & codigo
        Else
            Dim fila As DataRow = producto.Rows(0)
            Dim precio As Double = CDbl(fila("Precio" & GetSetting("Garrarix_Vysor", "Counts", "Precio", "1")))
            Dim impuesto As Double = precio * CDbl(fila("Impuesto")) / 100
            Dim total As Double = precio + impuesto

            lblDescripcion.Text = fila("Descrip")
            lblMarca.Text = fila("Marca")
            lblUnidad.Text = fila("Unidad")
            lblExistencia.Text = FormatNumber(fila("Existen"), 2)
            lblPrecio.Text = FormatNumber(precio, 2)
            lblImpuesto.Text = FormatNumber(impuesto, 2)
            lblPrecioIva.Text = FormatNumber(total, 2)
            lblPrecioU.Text = FormatNumber(total * CDbl(fila("CantEmpaq")), 2)
            If Factor <> 0 Then
                lblPrecioUsd.Text = FormatNumber(precio / Factor, 2)
                lblImpuestoUsd.Text = FormatNumber(impuesto / Factor, 2)
                lblPrecioUD.Text = FormatNumber(total / Factor, 2)
                lblDivisas.Text = FormatNumber(total * CDbl(fila("CantEmpaq")) / Factor, 2)
            End If

            Dim existencias As DataTable = HacerQuery("SELECT CodUbic, Existen FROM SAEXIS WHERE CodProd = @CodProd", CadenaConexTelreLia, New SqlParameter("@CodProd", codigo))
            For Each deposito As DataGridViewRow In DataGridView1.Rows
                For Each existencia As DataRow In existencias.Rows
                    If CStr(existencia("CodUbic")) = CStr(deposito.Cells(0).Value) Then
                        deposito.Cells(2).Value = Format(CDbl(existencia("Existen")), "0.00").Replace(".", ",")
                    End If
                Next
            Next

            Dim ruta As String = IO.Path.Combine(Environment.CurrentDirectory, "Imagen", codigo & ".jpg")
            If IO.File.Exists(ruta) Then
                Using imagen As Image = Image.FromFile(ruta)
                    PictureBox1.Image = New Bitmap(imagen)
                End Using
            Else
                PictureBox1.Image = My.Resources.sin_imagen
            End If
        End If
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Empties the shown product: the value labels, the image and the grid's stock column.
    ''' </summary>
    Private Sub Limpiar()
        For Each valor As Label In {lblDescripcion, lblPrecio, lblPrecioUsd, lblImpuesto, lblImpuestoUsd, lblPrecioIva, lblPrecioUD, lblPrecioU, lblDivisas, lblMarca, lblUnidad, lblExistencia}
            valor.Text = ""
        Next
        PictureBox1.Image = Nothing
        For Each deposito As DataGridViewRow In DataGridView1.Rows
            deposito.Cells(2).Value = "0,00"
        Next
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        Limpiar()
        txtCodigo.Text = ""
        txtCodigo.Focus()
    End Sub

    Private Sub cmdParametros_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdParametros.Click
        Dim f As New frmParametros
        f.ShowDialog()
    End Sub

    Private Sub cmdReConectar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReConectar.Click
        Dim f As New frmReConectar
        f.ShowDialog()
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Close()
    End Sub

End Class
End Namespace
