' A Windows form lists every product from the SAPROD table in a grid, each with a 60x60 thumbnail
' taken from the Imagen folder under the current working directory. CargarGrid fills the grid on
' load and again after each image change, so the thumbnails always reflect the files on disk.
' Pressing Enter in the search box jumps to the first matching row, by code or by description
' depending on the radio buttons. Clicking a row's button cell lets the user pick a jpg, which is
' saved as that product's image and then shown after the grid reloads.
Namespace Visor
Public Class frmConfiImagen
    ''' <summary>
    ''' GetThumbnailImage requires an abort callback; returning False lets each thumbnail finish.
    ''' </summary>
    Public Function MycallBack() As Boolean 'funcion para obtener minuaturas
        Return False
    End Function

    Private Sub frmConfiImagen_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        CargarGrid()
    End Sub
    ''' <summary>
    ''' With op = 1 it matches the text anywhere inside CodProd; any other op matches it inside
    ''' Descrip. Single quotes are doubled so the text stays inside the SQL literal, e.g. O'Brien
    ''' becomes O''Brien.
    ''' </summary>
    Function Filtro(ByVal busqueda As String, ByVal op As Integer) As DataTable 'metodo para buscar producto en la tabla
        Dim dt As New DataTable
        dt = New DataTable
        If op = 1 Then
            dt = HacerQuery("SELECT CodProd,Descrip FROM SAPROD WHERE CodProd LIKE '%" & Replace(busqueda, "'", "''") & "%' ", CadenaConexTelreLia)
        Else
            dt = HacerQuery("SELECT CodProd,Descrip FROM SAPROD WHERE Descrip LIKE '%" & Replace(busqueda, "'", "''") & "%' ", CadenaConexTelreLia)

        End If
        Return dt
    End Function
    ''' <summary>
    ''' The folder path depends on Environment.CurrentDirectory, so the images are only found when
    ''' the working directory holds the Imagen folder.
    ''' </summary>
    Private Sub CargarGrid()
        Dim carpeta As String
        Dim imagenProd As Image

        carpeta = IO.Path.Combine(Environment.CurrentDirectory, "Imagen") & IO.Path.DirectorySeparatorChar
        imagenProd = Image.FromFile(carpeta & "sin-imagen.jpg")

        Dim dt As DataTable
        dt = New DataTable
        ' Products come back sorted by description, which sets the row order used by the Enter
        ' search.
        dt = HacerQuery("SELECT CodProd,Descrip FROM SAPROD Order By Descrip ", CadenaConexTelreLia)
        ' The search controls are enabled only when at least one product exists. With no rows the
        ' grid is left unchanged.
        If dt.Rows.Count > 0 Then
            RadioButton1.Enabled = True
            RadioButton2.Enabled = True
            txtBusqueda.Enabled = True
            ' Clearing first keeps repeated calls from duplicating rows.
            DataGridView1.Rows.Clear()
            For i = 0 To dt.Rows.Count - 1
                Dim nombreImagen As String
                ' Each product's image file is named by its code, e.g. code A12 maps to A12.jpg.
                nombreImagen = CStr(dt.Rows(i)("CodProd") & ".jpg")
                Dim callbackMiniatura As New System.Drawing.Image.GetThumbnailImageAbort(AddressOf MycallBack)
                If System.IO.File.Exists(carpeta & nombreImagen) = True Then
                    imagenProd = Image.FromFile(carpeta & nombreImagen)
                Else
                    ' Products without their own file fall back to the shared placeholder image.
                    imagenProd = Image.FromFile(carpeta & "sin-imagen.jpg")
                End If
                ' The first added row is reached through CurrentRow and later rows by the last
                ' index; both write code, description and thumbnail to columns 0, 1 and 3.
                If DataGridView1.Rows.Count > 0 Then
                    DataGridView1.Rows.Add()
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = dt.Rows(i)("CodProd")
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = dt.Rows(i)("Descrip")
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = imagenProd.GetThumbnailImage(60, 60, callbackMiniatura, IntPtr.Zero)
                Else
                    DataGridView1.Rows.Add()
                    DataGridView1.CurrentRow.Cells(0).Value = dt.Rows(i)("CodProd")
                    DataGridView1.CurrentRow.Cells(1).Value = dt.Rows(i)("Descrip")
                    DataGridView1.CurrentRow.Cells(3).Value = imagenProd.GetThumbnailImage(60, 60, callbackMiniatura, IntPtr.Zero)
                End If
                ' The full-size image is released once its thumbnail is in the grid, so a
                ' product's file is not left open.
                imagenProd.Dispose()

            Next
        End If
    End Sub

    Private Sub txtBusqueda_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtBusqueda.KeyPress
        Dim value As String
        Dim value1 As String
        Dim x As Integer
        Dim y As Integer
        ' Only Enter (carriage return) triggers a search. Other keys just type into the box.
        If e.KeyChar = Chr(&HD) Then
            DataGridView1.ClearSelection()
            If RadioButton1.Checked = True Then
                For x = 0 To DataGridView1.Rows.Count - 1
                    ' Cell text is upper-cased before Contains, while the typed text is compared
                    ' as entered.
                    value = DataGridView1.Rows(x).Cells(0).Value.ToString.ToUpper
                    If value.Contains(txtBusqueda.Text) Then
                        DataGridView1.Rows(x).Cells(0).Selected = True
                        DataGridView1.CurrentCell = DataGridView1.Rows(x).Cells(0)
                        DataGridView1.Refresh()
                        txtBusqueda.Text = ""
                        ' Only the first match is selected. If nothing matches, the selection
                        ' stays cleared and the typed text remains.
                        Exit Sub
                    End If
                Next
            ElseIf RadioButton2.Checked = True Then
                For y = 0 To DataGridView1.Rows.Count - 1
                    value1 = DataGridView1.Rows(y).Cells(1).Value.ToString.ToUpper
                    If value1.Contains(txtBusqueda.Text) Then
                        DataGridView1.Rows(y).Cells(1).Selected = True
                        DataGridView1.CurrentCell = DataGridView1.Rows(y).Cells(1)
                        DataGridView1.Refresh()
                        txtBusqueda.Text = ""
                        Exit Sub
                    End If
                Next
            End If
        End If
    End Sub
    Private Sub DataGridView1_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        Dim carpeta As String
        carpeta = IO.Path.Combine(Environment.CurrentDirectory, "Imagen") & IO.Path.DirectorySeparatorChar
        ' Header clicks (RowIndex -1) and clicks outside the column named Boton are ignored.
        If e.RowIndex >= 0 AndAlso DataGridView1.Columns(e.ColumnIndex).Name = "Boton" Then
            Dim fileLocation As String
            Dim codProducto As String
            codProducto = DataGridView1.Rows(e.RowIndex).Cells("Codigo").Value

            Dim openFileDialogTest As New OpenFileDialog
            openFileDialogTest.Filter = "Imagenes (*.jpg)|*.jpg"
            openFileDialogTest.FilterIndex = 2
            openFileDialogTest.RestoreDirectory = True
            If openFileDialogTest.ShowDialog() = DialogResult.OK Then
                Cursor.Current = Cursors.WaitCursor
                fileLocation = openFileDialogTest.FileName
                ' Read through memory, so the chosen file stays unlocked when it is the product's own jpg.
                Dim newImage As Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(fileLocation)))
                Dim cargarImagen As New PictureBox

                cargarImagen.Image = newImage

                Dim ArchivoDestino As String
                ' Any existing image for the product is overwritten at this path.
                ArchivoDestino = carpeta & codProducto & ".jpg"
                cargarImagen.Image.Save(ArchivoDestino, System.Drawing.Imaging.ImageFormat.Jpeg)
                ' Reloading rebuilds every row so the new thumbnail appears.
                CargarGrid()
                Cursor.Current = Cursors.Default
            End If
        End If
    End Sub
End Class
End Namespace
