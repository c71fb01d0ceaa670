Namespace Visor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVisordePrecios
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
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCodigo = New System.Windows.Forms.TextBox()
        Me.cmdBuscar = New System.Windows.Forms.Button()
        Me.lblDescripcion = New System.Windows.Forms.Label()
        Me.lblNombrePrecio = New System.Windows.Forms.Label()
        Me.lblUsd = New System.Windows.Forms.Label()
        Me.txtBaseImponible = New System.Windows.Forms.TextBox()
        Me.lblPrecio = New System.Windows.Forms.Label()
        Me.lblPrecioUsd = New System.Windows.Forms.Label()
        Me.txtImpuesto = New System.Windows.Forms.TextBox()
        Me.lblImpuesto = New System.Windows.Forms.Label()
        Me.lblImpuestoUsd = New System.Windows.Forms.Label()
        Me.lblEtiqPrecioIva = New System.Windows.Forms.Label()
        Me.lblPrecioIva = New System.Windows.Forms.Label()
        Me.txtPrecioUD = New System.Windows.Forms.TextBox()
        Me.lblPrecioUD = New System.Windows.Forms.Label()
        Me.txtPrecioU = New System.Windows.Forms.TextBox()
        Me.lblPrecioU = New System.Windows.Forms.Label()
        Me.txtDivisas = New System.Windows.Forms.TextBox()
        Me.lblDivisas = New System.Windows.Forms.Label()
        Me.txtMarca = New System.Windows.Forms.TextBox()
        Me.lblMarca = New System.Windows.Forms.Label()
        Me.txtUnidad = New System.Windows.Forms.TextBox()
        Me.lblUnidad = New System.Windows.Forms.Label()
        Me.txtExistencia = New System.Windows.Forms.TextBox()
        Me.lblExistencia = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.CodUbic = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Deposito = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Existencia = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdParametros = New System.Windows.Forms.Button()
        Me.cmdReConectar = New System.Windows.Forms.Button()
        Me.cmdSalir = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(20, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 24)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Código:"
        '
        'txtCodigo
        '
        Me.txtCodigo.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCodigo.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodigo.Location = New System.Drawing.Point(100, 18)
        Me.txtCodigo.Name = "txtCodigo"
        Me.txtCodigo.Size = New System.Drawing.Size(250, 30)
        Me.txtCodigo.TabIndex = 0
        '
        'cmdBuscar
        '
        Me.cmdBuscar.Image = Global.My.Resources.Resources.buscar
        Me.cmdBuscar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdBuscar.Location = New System.Drawing.Point(360, 17)
        Me.cmdBuscar.Name = "cmdBuscar"
        Me.cmdBuscar.Size = New System.Drawing.Size(110, 32)
        Me.cmdBuscar.TabIndex = 2
        Me.cmdBuscar.Text = "Buscar"
        Me.cmdBuscar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdBuscar.UseVisualStyleBackColor = True
        '
        'lblDescripcion
        '
        Me.lblDescripcion.Font = New System.Drawing.Font("Tahoma", 18!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescripcion.ForeColor = System.Drawing.Color.DodgerBlue
        Me.lblDescripcion.Location = New System.Drawing.Point(20, 60)
        Me.lblDescripcion.Name = "lblDescripcion"
        Me.lblDescripcion.Size = New System.Drawing.Size(620, 36)
        Me.lblDescripcion.TabIndex = 3
        Me.lblDescripcion.Text = ""
        Me.lblDescripcion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNombrePrecio
        '
        Me.lblNombrePrecio.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNombrePrecio.Location = New System.Drawing.Point(220, 115)
        Me.lblNombrePrecio.Name = "lblNombrePrecio"
        Me.lblNombrePrecio.Size = New System.Drawing.Size(190, 24)
        Me.lblNombrePrecio.TabIndex = 4
        Me.lblNombrePrecio.Text = "Precio 1"
        Me.lblNombrePrecio.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUsd
        '
        Me.lblUsd.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUsd.Location = New System.Drawing.Point(420, 115)
        Me.lblUsd.Name = "lblUsd"
        Me.lblUsd.Size = New System.Drawing.Size(160, 24)
        Me.lblUsd.TabIndex = 5
        Me.lblUsd.Text = "USD"
        Me.lblUsd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtBaseImponible
        '
        Me.txtBaseImponible.BackColor = System.Drawing.SystemColors.Window
        Me.txtBaseImponible.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBaseImponible.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBaseImponible.Location = New System.Drawing.Point(20, 153)
        Me.txtBaseImponible.Name = "txtBaseImponible"
        Me.txtBaseImponible.ReadOnly = True
        Me.txtBaseImponible.Size = New System.Drawing.Size(200, 20)
        Me.txtBaseImponible.TabIndex = 6
        Me.txtBaseImponible.TabStop = False
        Me.txtBaseImponible.Text = "Base Imponible"
        '
        'lblPrecio
        '
        Me.lblPrecio.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrecio.Location = New System.Drawing.Point(220, 150)
        Me.lblPrecio.Name = "lblPrecio"
        Me.lblPrecio.Size = New System.Drawing.Size(190, 28)
        Me.lblPrecio.TabIndex = 7
        Me.lblPrecio.Text = ""
        Me.lblPrecio.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPrecioUsd
        '
        Me.lblPrecioUsd.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrecioUsd.Location = New System.Drawing.Point(420, 150)
        Me.lblPrecioUsd.Name = "lblPrecioUsd"
        Me.lblPrecioUsd.Size = New System.Drawing.Size(160, 28)
        Me.lblPrecioUsd.TabIndex = 8
        Me.lblPrecioUsd.Text = ""
        Me.lblPrecioUsd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtImpuesto
        '
        Me.txtImpuesto.BackColor = System.Drawing.SystemColors.Window
        Me.txtImpuesto.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtImpuesto.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtImpuesto.Location = New System.Drawing.Point(20, 188)
        Me.txtImpuesto.Name = "txtImpuesto"
        Me.txtImpuesto.ReadOnly = True
        Me.txtImpuesto.Size = New System.Drawing.Size(200, 20)
        Me.txtImpuesto.TabIndex = 9
        Me.txtImpuesto.TabStop = False
        Me.txtImpuesto.Text = "Impuesto"
        '
        'lblImpuesto
        '
        Me.lblImpuesto.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImpuesto.Location = New System.Drawing.Point(220, 185)
        Me.lblImpuesto.Name = "lblImpuesto"
        Me.lblImpuesto.Size = New System.Drawing.Size(190, 28)
        Me.lblImpuesto.TabIndex = 10
        Me.lblImpuesto.Text = ""
        Me.lblImpuesto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImpuestoUsd
        '
        Me.lblImpuestoUsd.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImpuestoUsd.Location = New System.Drawing.Point(420, 185)
        Me.lblImpuestoUsd.Name = "lblImpuestoUsd"
        Me.lblImpuestoUsd.Size = New System.Drawing.Size(160, 28)
        Me.lblImpuestoUsd.TabIndex = 11
        Me.lblImpuestoUsd.Text = ""
        Me.lblImpuestoUsd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEtiqPrecioIva
        '
        Me.lblEtiqPrecioIva.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtiqPrecioIva.Location = New System.Drawing.Point(20, 220)
        Me.lblEtiqPrecioIva.Name = "lblEtiqPrecioIva"
        Me.lblEtiqPrecioIva.Size = New System.Drawing.Size(200, 28)
        Me.lblEtiqPrecioIva.TabIndex = 12
        Me.lblEtiqPrecioIva.Text = "Total a Pagar Bs."
        Me.lblEtiqPrecioIva.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPrecioIva
        '
        Me.lblPrecioIva.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrecioIva.Location = New System.Drawing.Point(220, 220)
        Me.lblPrecioIva.Name = "lblPrecioIva"
        Me.lblPrecioIva.Size = New System.Drawing.Size(190, 28)
        Me.lblPrecioIva.TabIndex = 13
        Me.lblPrecioIva.Text = ""
        Me.lblPrecioIva.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPrecioUD
        '
        Me.txtPrecioUD.BackColor = System.Drawing.SystemColors.Window
        Me.txtPrecioUD.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPrecioUD.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPrecioUD.Location = New System.Drawing.Point(20, 258)
        Me.txtPrecioUD.Name = "txtPrecioUD"
        Me.txtPrecioUD.ReadOnly = True
        Me.txtPrecioUD.Size = New System.Drawing.Size(200, 20)
        Me.txtPrecioUD.TabIndex = 14
        Me.txtPrecioUD.TabStop = False
        Me.txtPrecioUD.Text = "Total a Pagar USD"
        '
        'lblPrecioUD
        '
        Me.lblPrecioUD.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrecioUD.Location = New System.Drawing.Point(420, 255)
        Me.lblPrecioUD.Name = "lblPrecioUD"
        Me.lblPrecioUD.Size = New System.Drawing.Size(160, 28)
        Me.lblPrecioUD.TabIndex = 15
        Me.lblPrecioUD.Text = ""
        Me.lblPrecioUD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPrecioU
        '
        Me.txtPrecioU.BackColor = System.Drawing.SystemColors.Window
        Me.txtPrecioU.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPrecioU.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPrecioU.Location = New System.Drawing.Point(20, 293)
        Me.txtPrecioU.Name = "txtPrecioU"
        Me.txtPrecioU.ReadOnly = True
        Me.txtPrecioU.Size = New System.Drawing.Size(200, 20)
        Me.txtPrecioU.TabIndex = 16
        Me.txtPrecioU.TabStop = False
        Me.txtPrecioU.Text = "Total Emp. Bs."
        '
        'lblPrecioU
        '
        Me.lblPrecioU.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrecioU.Location = New System.Drawing.Point(220, 290)
        Me.lblPrecioU.Name = "lblPrecioU"
        Me.lblPrecioU.Size = New System.Drawing.Size(190, 28)
        Me.lblPrecioU.TabIndex = 17
        Me.lblPrecioU.Text = ""
        Me.lblPrecioU.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDivisas
        '
        Me.txtDivisas.BackColor = System.Drawing.SystemColors.Window
        Me.txtDivisas.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDivisas.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDivisas.Location = New System.Drawing.Point(20, 328)
        Me.txtDivisas.Name = "txtDivisas"
        Me.txtDivisas.ReadOnly = True
        Me.txtDivisas.Size = New System.Drawing.Size(200, 20)
        Me.txtDivisas.TabIndex = 18
        Me.txtDivisas.TabStop = False
        Me.txtDivisas.Text = "Total Emp. USD"
        '
        'lblDivisas
        '
        Me.lblDivisas.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDivisas.Location = New System.Drawing.Point(420, 325)
        Me.lblDivisas.Name = "lblDivisas"
        Me.lblDivisas.Size = New System.Drawing.Size(160, 28)
        Me.lblDivisas.TabIndex = 19
        Me.lblDivisas.Text = ""
        Me.lblDivisas.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMarca
        '
        Me.txtMarca.BackColor = System.Drawing.SystemColors.Window
        Me.txtMarca.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMarca.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMarca.Location = New System.Drawing.Point(20, 363)
        Me.txtMarca.Name = "txtMarca"
        Me.txtMarca.ReadOnly = True
        Me.txtMarca.Size = New System.Drawing.Size(200, 20)
        Me.txtMarca.TabIndex = 20
        Me.txtMarca.TabStop = False
        Me.txtMarca.Text = "Marca"
        '
        'lblMarca
        '
        Me.lblMarca.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMarca.Location = New System.Drawing.Point(220, 360)
        Me.lblMarca.Name = "lblMarca"
        Me.lblMarca.Size = New System.Drawing.Size(190, 28)
        Me.lblMarca.TabIndex = 21
        Me.lblMarca.Text = ""
        Me.lblMarca.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtUnidad
        '
        Me.txtUnidad.BackColor = System.Drawing.SystemColors.Window
        Me.txtUnidad.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtUnidad.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUnidad.Location = New System.Drawing.Point(20, 398)
        Me.txtUnidad.Name = "txtUnidad"
        Me.txtUnidad.ReadOnly = True
        Me.txtUnidad.Size = New System.Drawing.Size(200, 20)
        Me.txtUnidad.TabIndex = 22
        Me.txtUnidad.TabStop = False
        Me.txtUnidad.Text = "Unidad"
        '
        'lblUnidad
        '
        Me.lblUnidad.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnidad.Location = New System.Drawing.Point(220, 395)
        Me.lblUnidad.Name = "lblUnidad"
        Me.lblUnidad.Size = New System.Drawing.Size(190, 28)
        Me.lblUnidad.TabIndex = 23
        Me.lblUnidad.Text = ""
        Me.lblUnidad.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtExistencia
        '
        Me.txtExistencia.BackColor = System.Drawing.SystemColors.Window
        Me.txtExistencia.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtExistencia.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExistencia.Location = New System.Drawing.Point(20, 433)
        Me.txtExistencia.Name = "txtExistencia"
        Me.txtExistencia.ReadOnly = True
        Me.txtExistencia.Size = New System.Drawing.Size(200, 20)
        Me.txtExistencia.TabIndex = 24
        Me.txtExistencia.TabStop = False
        Me.txtExistencia.Text = "Existencia"
        '
        'lblExistencia
        '
        Me.lblExistencia.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExistencia.Location = New System.Drawing.Point(220, 430)
        Me.lblExistencia.Name = "lblExistencia"
        Me.lblExistencia.Size = New System.Drawing.Size(190, 28)
        Me.lblExistencia.TabIndex = 25
        Me.lblExistencia.Text = ""
        Me.lblExistencia.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(600, 115)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(180, 180)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 26
        Me.PictureBox1.TabStop = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CodUbic, Me.Deposito, Me.Existencia})
        Me.DataGridView1.Location = New System.Drawing.Point(20, 470)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.Size = New System.Drawing.Size(560, 110)
        Me.DataGridView1.TabIndex = 27
        Me.DataGridView1.TabStop = False
        '
        'CodUbic
        '
        Me.CodUbic.HeaderText = "Código"
        Me.CodUbic.Name = "CodUbic"
        Me.CodUbic.ReadOnly = True
        Me.CodUbic.Width = 80
        '
        'Deposito
        '
        Me.Deposito.HeaderText = "Depósito"
        Me.Deposito.Name = "Deposito"
        Me.Deposito.ReadOnly = True
        Me.Deposito.Width = 250
        '
        'Existencia
        '
        Me.Existencia.HeaderText = "Existencia"
        Me.Existencia.Name = "Existencia"
        Me.Existencia.ReadOnly = True
        Me.Existencia.Width = 100
        '
        'cmdParametros
        '
        Me.cmdParametros.Image = Global.My.Resources.Resources.gear
        Me.cmdParametros.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdParametros.Location = New System.Drawing.Point(620, 470)
        Me.cmdParametros.Name = "cmdParametros"
        Me.cmdParametros.Size = New System.Drawing.Size(110, 32)
        Me.cmdParametros.TabIndex = 28
        Me.cmdParametros.Text = "Parámetros"
        Me.cmdParametros.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdParametros.UseVisualStyleBackColor = True
        '
        'cmdReConectar
        '
        Me.cmdReConectar.Image = Global.My.Resources.Resources.database_icon
        Me.cmdReConectar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdReConectar.Location = New System.Drawing.Point(620, 508)
        Me.cmdReConectar.Name = "cmdReConectar"
        Me.cmdReConectar.Size = New System.Drawing.Size(110, 32)
        Me.cmdReConectar.TabIndex = 29
        Me.cmdReConectar.Text = "Conexión"
        Me.cmdReConectar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdReConectar.UseVisualStyleBackColor = True
        '
        'cmdSalir
        '
        Me.cmdSalir.Image = Global.My.Resources.Resources._exit
        Me.cmdSalir.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSalir.Location = New System.Drawing.Point(620, 546)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(110, 32)
        Me.cmdSalir.TabIndex = 30
        Me.cmdSalir.Text = "Salir"
        Me.cmdSalir.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdSalir.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 5000
        '
        'frmVisordePrecios
        '
        Me.AcceptButton = Me.cmdBuscar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtCodigo)
        Me.Controls.Add(Me.cmdBuscar)
        Me.Controls.Add(Me.lblDescripcion)
        Me.Controls.Add(Me.lblNombrePrecio)
        Me.Controls.Add(Me.lblUsd)
        Me.Controls.Add(Me.txtBaseImponible)
        Me.Controls.Add(Me.lblPrecio)
        Me.Controls.Add(Me.lblPrecioUsd)
        Me.Controls.Add(Me.txtImpuesto)
        Me.Controls.Add(Me.lblImpuesto)
        Me.Controls.Add(Me.lblImpuestoUsd)
        Me.Controls.Add(Me.lblEtiqPrecioIva)
        Me.Controls.Add(Me.lblPrecioIva)
        Me.Controls.Add(Me.txtPrecioUD)
        Me.Controls.Add(Me.lblPrecioUD)
        Me.Controls.Add(Me.txtPrecioU)
        Me.Controls.Add(Me.lblPrecioU)
        Me.Controls.Add(Me.txtDivisas)
        Me.Controls.Add(Me.lblDivisas)
        Me.Controls.Add(Me.txtMarca)
        Me.Controls.Add(Me.lblMarca)
        Me.Controls.Add(Me.txtUnidad)
        Me.Controls.Add(Me.lblUnidad)
        Me.Controls.Add(Me.txtExistencia)
        Me.Controls.Add(Me.lblExistencia)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.cmdParametros)
        Me.Controls.Add(Me.cmdReConectar)
        Me.Controls.Add(Me.cmdSalir)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmVisordePrecios"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Visor de Precios"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCodigo As System.Windows.Forms.TextBox
    Friend WithEvents cmdBuscar As System.Windows.Forms.Button
    Friend WithEvents lblDescripcion As System.Windows.Forms.Label
    Friend WithEvents lblNombrePrecio As System.Windows.Forms.Label
    Friend WithEvents lblUsd As System.Windows.Forms.Label
    Friend WithEvents txtBaseImponible As System.Windows.Forms.TextBox
    Friend WithEvents lblPrecio As System.Windows.Forms.Label
    Friend WithEvents lblPrecioUsd As System.Windows.Forms.Label
    Friend WithEvents txtImpuesto As System.Windows.Forms.TextBox
    Friend WithEvents lblImpuesto As System.Windows.Forms.Label
    Friend WithEvents lblImpuestoUsd As System.Windows.Forms.Label
    Friend WithEvents lblEtiqPrecioIva As System.Windows.Forms.Label
    Friend WithEvents lblPrecioIva As System.Windows.Forms.Label
    Friend WithEvents txtPrecioUD As System.Windows.Forms.TextBox
    Friend WithEvents lblPrecioUD As System.Windows.Forms.Label
    Friend WithEvents txtPrecioU As System.Windows.Forms.TextBox
    Friend WithEvents lblPrecioU As System.Windows.Forms.Label
    Friend WithEvents txtDivisas As System.Windows.Forms.TextBox
    Friend WithEvents lblDivisas As System.Windows.Forms.Label
    Friend WithEvents txtMarca As System.Windows.Forms.TextBox
    Friend WithEvents lblMarca As System.Windows.Forms.Label
    Friend WithEvents txtUnidad As System.Windows.Forms.TextBox
    Friend WithEvents lblUnidad As System.Windows.Forms.Label
    Friend WithEvents txtExistencia As System.Windows.Forms.TextBox
    Friend WithEvents lblExistencia As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents CodUbic As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Deposito As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Existencia As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdParametros As System.Windows.Forms.Button
    Friend WithEvents cmdReConectar As System.Windows.Forms.Button
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
End Namespace
