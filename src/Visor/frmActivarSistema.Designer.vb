Namespace Visor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmActivarSistema
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmActivarSistema))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblSerial = New System.Windows.Forms.Label()
        Me.cmdCancelar = New System.Windows.Forms.Button()
        Me.cmdRegresar = New System.Windows.Forms.Button()
        Me.cmdProbar = New System.Windows.Forms.Button()
        Me.cmdAceptar = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtRazonSocial = New System.Windows.Forms.Label()
        Me.txtCodigoActivacion = New System.Windows.Forms.TextBox()
        Me.cmbTipoDocumentoCliente = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtRif = New System.Windows.Forms.TextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.cmdBuscarActivacion = New System.Windows.Forms.Button()
        Me.cmdSalir = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.lblSerial)
        Me.GroupBox1.Controls.Add(Me.cmdCancelar)
        Me.GroupBox1.Controls.Add(Me.cmdRegresar)
        Me.GroupBox1.Controls.Add(Me.cmdProbar)
        Me.GroupBox1.Controls.Add(Me.cmdAceptar)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtRazonSocial)
        Me.GroupBox1.Controls.Add(Me.txtCodigoActivacion)
        Me.GroupBox1.Controls.Add(Me.cmbTipoDocumentoCliente)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtRif)
        Me.GroupBox1.Location = New System.Drawing.Point(274, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(330, 255)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Datos del Cliente"
        Me.GroupBox1.Visible = False
        '
        'lblSerial
        '
        Me.lblSerial.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblSerial.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSerial.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblSerial.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSerial.Location = New System.Drawing.Point(12, 21)
        Me.lblSerial.Name = "lblSerial"
        Me.lblSerial.Size = New System.Drawing.Size(312, 41)
        Me.lblSerial.TabIndex = 8
        Me.lblSerial.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdCancelar
        '
        Me.cmdCancelar.FlatAppearance.BorderSize = 0
        Me.cmdCancelar.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.cmdCancelar.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.cmdCancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancelar.Image = Global.My.Resources.Resources.button_cancelar16
        Me.cmdCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCancelar.Location = New System.Drawing.Point(245, 185)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(76, 24)
        Me.cmdCancelar.TabIndex = 7
        Me.cmdCancelar.Text = "Cancelar"
        Me.cmdCancelar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdCancelar.UseVisualStyleBackColor = True
        '
        'cmdRegresar
        '
        Me.cmdRegresar.FlatAppearance.BorderSize = 0
        Me.cmdRegresar.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.cmdRegresar.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.cmdRegresar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRegresar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdRegresar.Location = New System.Drawing.Point(130, 185)
        Me.cmdRegresar.Name = "cmdRegresar"
        Me.cmdRegresar.Size = New System.Drawing.Size(76, 24)
        Me.cmdRegresar.TabIndex = 6
        Me.cmdRegresar.Text = "Limpiar"
        Me.cmdRegresar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdRegresar.UseVisualStyleBackColor = True
        '
        'cmdProbar
        '
        Me.cmdProbar.FlatAppearance.BorderSize = 0
        Me.cmdProbar.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.cmdProbar.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.cmdProbar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdProbar.Image = Global.My.Resources.Resources.restart
        Me.cmdProbar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdProbar.Location = New System.Drawing.Point(15, 185)
        Me.cmdProbar.Name = "cmdProbar"
        Me.cmdProbar.Size = New System.Drawing.Size(76, 24)
        Me.cmdProbar.TabIndex = 4
        Me.cmdProbar.Text = "Probar"
        Me.cmdProbar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdProbar.UseVisualStyleBackColor = True
        '
        'cmdAceptar
        '
        Me.cmdAceptar.FlatAppearance.BorderSize = 0
        Me.cmdAceptar.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.cmdAceptar.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.cmdAceptar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAceptar.Image = Global.My.Resources.Resources.button_aceptar16
        Me.cmdAceptar.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.cmdAceptar.Location = New System.Drawing.Point(130, 218)
        Me.cmdAceptar.Name = "cmdAceptar"
        Me.cmdAceptar.Size = New System.Drawing.Size(76, 24)
        Me.cmdAceptar.TabIndex = 5
        Me.cmdAceptar.Text = "Activar"
        Me.cmdAceptar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdAceptar.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 114)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Código: "
        '
        'txtRazonSocial
        '
        Me.txtRazonSocial.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtRazonSocial.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRazonSocial.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtRazonSocial.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRazonSocial.Location = New System.Drawing.Point(60, 200)
        Me.txtRazonSocial.Name = "txtRazonSocial"
        Me.txtRazonSocial.Size = New System.Drawing.Size(243, 41)
        Me.txtRazonSocial.TabIndex = 5
        Me.txtRazonSocial.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.txtRazonSocial.Visible = False
        '
        'txtCodigoActivacion
        '
        Me.txtCodigoActivacion.BackColor = System.Drawing.Color.Black
        Me.txtCodigoActivacion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodigoActivacion.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodigoActivacion.ForeColor = System.Drawing.Color.LimeGreen
        Me.txtCodigoActivacion.Location = New System.Drawing.Point(12, 130)
        Me.txtCodigoActivacion.MaxLength = 15
        Me.txtCodigoActivacion.Multiline = True
        Me.txtCodigoActivacion.Name = "txtCodigoActivacion"
        Me.txtCodigoActivacion.Size = New System.Drawing.Size(312, 41)
        Me.txtCodigoActivacion.TabIndex = 3
        Me.txtCodigoActivacion.Text = "----"
        Me.txtCodigoActivacion.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmbTipoDocumentoCliente
        '
        Me.cmbTipoDocumentoCliente.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbTipoDocumentoCliente.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbTipoDocumentoCliente.DropDownWidth = 40
        Me.cmbTipoDocumentoCliente.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbTipoDocumentoCliente.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTipoDocumentoCliente.FormattingEnabled = True
        Me.cmbTipoDocumentoCliente.Location = New System.Drawing.Point(15, 82)
        Me.cmbTipoDocumentoCliente.MaxLength = 2
        Me.cmbTipoDocumentoCliente.Name = "cmbTipoDocumentoCliente"
        Me.cmbTipoDocumentoCliente.Size = New System.Drawing.Size(42, 32)
        Me.cmbTipoDocumentoCliente.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(15, 66)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "N° de Rif.:"
        '
        'txtRif
        '
        Me.txtRif.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRif.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtRif.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRif.Location = New System.Drawing.Point(60, 82)
        Me.txtRif.MaxLength = 9
        Me.txtRif.Name = "txtRif"
        Me.txtRif.Size = New System.Drawing.Size(264, 29)
        Me.txtRif.TabIndex = 1
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.My.Resources.Resources.Software_Legal
        Me.PictureBox1.Location = New System.Drawing.Point(100, 2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(81, 78)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 39
        Me.PictureBox1.TabStop = False
        '
        'cmdBuscarActivacion
        '
        Me.cmdBuscarActivacion.BackColor = System.Drawing.Color.LimeGreen
        Me.cmdBuscarActivacion.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdBuscarActivacion.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBuscarActivacion.Location = New System.Drawing.Point(15, 230)
        Me.cmdBuscarActivacion.Name = "cmdBuscarActivacion"
        Me.cmdBuscarActivacion.Size = New System.Drawing.Size(140, 73)
        Me.cmdBuscarActivacion.TabIndex = 45
        Me.cmdBuscarActivacion.Text = "Verificar Licencia"
        Me.cmdBuscarActivacion.UseVisualStyleBackColor = False
        '
        'cmdSalir
        '
        Me.cmdSalir.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSalir.Location = New System.Drawing.Point(161, 230)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(95, 73)
        Me.cmdSalir.TabIndex = 46
        Me.cmdSalir.Text = "Salir"
        Me.cmdSalir.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.Color.White
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox2.Font = New System.Drawing.Font("Tahoma", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TextBox2.Location = New System.Drawing.Point(7, 179)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(256, 37)
        Me.TextBox2.TabIndex = 48
        Me.TextBox2.Text = "info@proveedor.example"
        Me.TextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(17, 85)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(236, 120)
        Me.TextBox1.TabIndex = 47
        Me.TextBox1.Text = "Para verificar la licencia, debe tener" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "dias disponible" & _
            "s en el portal y luego pulse" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & """Verificar Licencia""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Si d" & _
            "esea usar SAINT Precios sin " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "limitaciones contacte con nosotros" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "al email:" & _
            " " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'frmActivarSistema
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(271, 314)
        Me.ControlBox = False
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.cmdBuscarActivacion)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmActivarSistema"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Activar Licencia del Sistema"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtRif As System.Windows.Forms.TextBox
    Friend WithEvents txtCodigoActivacion As System.Windows.Forms.TextBox
    Friend WithEvents cmdRegresar As System.Windows.Forms.Button
    Friend WithEvents cmdAceptar As System.Windows.Forms.Button
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents cmdProbar As System.Windows.Forms.Button
    Friend WithEvents cmbTipoDocumentoCliente As System.Windows.Forms.ComboBox
    Friend WithEvents txtRazonSocial As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblSerial As System.Windows.Forms.Label
    Friend WithEvents cmdBuscarActivacion As System.Windows.Forms.Button
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
End Class
End Namespace
