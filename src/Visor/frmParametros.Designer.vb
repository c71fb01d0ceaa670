Namespace Visor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmParametros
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cmdAceptar = New System.Windows.Forms.Button()
        Me.cmdCancelar = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.txtTimer = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtEtiquetaTotal = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.cmdImagenes = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.chk = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.CodUbic = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.deposito = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.inactivo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.rbDominicana = New System.Windows.Forms.RadioButton()
        Me.rbPeru = New System.Windows.Forms.RadioButton()
        Me.rbPanama = New System.Windows.Forms.RadioButton()
        Me.rbHonduras = New System.Windows.Forms.RadioButton()
        Me.rbGuatemala = New System.Windows.Forms.RadioButton()
        Me.rbEcuador = New System.Windows.Forms.RadioButton()
        Me.rbCurazao = New System.Windows.Forms.RadioButton()
        Me.rbCostarica = New System.Windows.Forms.RadioButton()
        Me.rbColombia = New System.Windows.Forms.RadioButton()
        Me.rbAruba = New System.Windows.Forms.RadioButton()
        Me.rbVenezuela = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtContacto = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.RadioButton3)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(26, 175)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(375, 40)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Precio a Mostrar"
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton3.Location = New System.Drawing.Point(290, 17)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(63, 17)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "Precio 3"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton2.Location = New System.Drawing.Point(158, 17)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(63, 17)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "Precio 2"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton1.Location = New System.Drawing.Point(21, 17)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(63, 17)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Precio 1"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.My.Resources.Resources.kbackgammon_engine
        Me.PictureBox1.Location = New System.Drawing.Point(348, 13)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(46, 47)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.SystemColors.Window
        Me.GroupBox4.Controls.Add(Me.cmdAceptar)
        Me.GroupBox4.Controls.Add(Me.cmdCancelar)
        Me.GroupBox4.Location = New System.Drawing.Point(27, 514)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(374, 50)
        Me.GroupBox4.TabIndex = 20
        Me.GroupBox4.TabStop = False
        '
        'cmdAceptar
        '
        Me.cmdAceptar.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdAceptar.FlatAppearance.BorderSize = 0
        Me.cmdAceptar.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.cmdAceptar.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.cmdAceptar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAceptar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAceptar.Image = Global.My.Resources.Resources.button_aceptar16
        Me.cmdAceptar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdAceptar.Location = New System.Drawing.Point(96, 16)
        Me.cmdAceptar.Name = "cmdAceptar"
        Me.cmdAceptar.Size = New System.Drawing.Size(75, 24)
        Me.cmdAceptar.TabIndex = 18
        Me.cmdAceptar.Text = "Aceptar"
        Me.cmdAceptar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdAceptar.UseVisualStyleBackColor = True
        '
        'cmdCancelar
        '
        Me.cmdCancelar.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdCancelar.FlatAppearance.BorderSize = 0
        Me.cmdCancelar.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.cmdCancelar.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.cmdCancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancelar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancelar.Image = Global.My.Resources.Resources.button_cancelar16
        Me.cmdCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCancelar.Location = New System.Drawing.Point(199, 16)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(75, 24)
        Me.cmdCancelar.TabIndex = 19
        Me.cmdCancelar.Text = "Cancelar"
        Me.cmdCancelar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdCancelar.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.CheckBox8)
        Me.GroupBox2.Controls.Add(Me.CheckBox7)
        Me.GroupBox2.Controls.Add(Me.txtTimer)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtEtiquetaTotal)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.CheckBox6)
        Me.GroupBox2.Controls.Add(Me.CheckBox5)
        Me.GroupBox2.Controls.Add(Me.CheckBox4)
        Me.GroupBox2.Controls.Add(Me.CheckBox3)
        Me.GroupBox2.Controls.Add(Me.CheckBox2)
        Me.GroupBox2.Controls.Add(Me.CheckBox1)
        Me.GroupBox2.Controls.Add(Me.cmdImagenes)
        Me.GroupBox2.Location = New System.Drawing.Point(27, 260)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(374, 139)
        Me.GroupBox2.TabIndex = 21
        Me.GroupBox2.TabStop = False
        '
        'CheckBox8
        '
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckBox8.Location = New System.Drawing.Point(134, 64)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(116, 17)
        Me.CheckBox8.TabIndex = 23
        Me.CheckBox8.Text = "Total a Pagar USD"
        Me.CheckBox8.UseVisualStyleBackColor = True
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckBox7.Location = New System.Drawing.Point(134, 42)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(95, 17)
        Me.CheckBox7.TabIndex = 11
        Me.CheckBox7.Text = "Total Emp. Bs."
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'txtTimer
        '
        Me.txtTimer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTimer.Location = New System.Drawing.Point(258, 108)
        Me.txtTimer.Name = "txtTimer"
        Me.txtTimer.Size = New System.Drawing.Size(109, 20)
        Me.txtTimer.TabIndex = 10
        Me.txtTimer.Text = "5"
        Me.txtTimer.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(150, 111)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(102, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Timer en Segundos:"
        '
        'txtEtiquetaTotal
        '
        Me.txtEtiquetaTotal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEtiquetaTotal.Location = New System.Drawing.Point(258, 82)
        Me.txtEtiquetaTotal.Name = "txtEtiquetaTotal"
        Me.txtEtiquetaTotal.Size = New System.Drawing.Size(109, 20)
        Me.txtEtiquetaTotal.TabIndex = 8
        Me.txtEtiquetaTotal.Text = "Total a Pagar Bs."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(176, 85)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Etiqueta Total:"
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckBox6.Location = New System.Drawing.Point(134, 19)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(103, 17)
        Me.CheckBox6.TabIndex = 6
        Me.CheckBox6.Text = "Total Emp. USD"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckBox5.Location = New System.Drawing.Point(16, 111)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(69, 17)
        Me.CheckBox5.TabIndex = 5
        Me.CheckBox5.Text = "Impuesto"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckBox4.Location = New System.Drawing.Point(16, 88)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(98, 17)
        Me.CheckBox4.TabIndex = 4
        Me.CheckBox4.Text = "Base Imponible"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckBox3.Location = New System.Drawing.Point(16, 65)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(60, 17)
        Me.CheckBox3.TabIndex = 3
        Me.CheckBox3.Text = "Unidad"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckBox2.Location = New System.Drawing.Point(16, 42)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(56, 17)
        Me.CheckBox2.TabIndex = 2
        Me.CheckBox2.Text = "Marca"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckBox1.Location = New System.Drawing.Point(16, 19)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(74, 17)
        Me.CheckBox1.TabIndex = 1
        Me.CheckBox1.Text = "Existencia"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'cmdImagenes
        '
        Me.cmdImagenes.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdImagenes.Location = New System.Drawing.Point(276, 15)
        Me.cmdImagenes.Name = "cmdImagenes"
        Me.cmdImagenes.Size = New System.Drawing.Size(91, 61)
        Me.cmdImagenes.TabIndex = 0
        Me.cmdImagenes.Text = "Imagen Productos"
        Me.cmdImagenes.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridView1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.chk, Me.CodUbic, Me.deposito, Me.inactivo})
        Me.DataGridView1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DataGridView1.Location = New System.Drawing.Point(27, 405)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.Size = New System.Drawing.Size(367, 109)
        Me.DataGridView1.TabIndex = 22
        '
        'chk
        '
        Me.chk.HeaderText = ""
        Me.chk.Name = "chk"
        Me.chk.ReadOnly = True
        Me.chk.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.chk.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.chk.Width = 30
        '
        'CodUbic
        '
        Me.CodUbic.HeaderText = "CodUbic"
        Me.CodUbic.Name = "CodUbic"
        Me.CodUbic.ReadOnly = True
        Me.CodUbic.Visible = False
        '
        'deposito
        '
        Me.deposito.HeaderText = "Depositos"
        Me.deposito.Name = "deposito"
        Me.deposito.ReadOnly = True
        Me.deposito.ToolTipText = "Depositos de Productos"
        Me.deposito.Width = 300
        '
        'inactivo
        '
        Me.inactivo.HeaderText = "Inactivo"
        Me.inactivo.Name = "inactivo"
        Me.inactivo.ReadOnly = True
        Me.inactivo.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.rbDominicana)
        Me.GroupBox3.Controls.Add(Me.rbPeru)
        Me.GroupBox3.Controls.Add(Me.rbPanama)
        Me.GroupBox3.Controls.Add(Me.rbHonduras)
        Me.GroupBox3.Controls.Add(Me.rbGuatemala)
        Me.GroupBox3.Controls.Add(Me.rbEcuador)
        Me.GroupBox3.Controls.Add(Me.rbCurazao)
        Me.GroupBox3.Controls.Add(Me.rbCostarica)
        Me.GroupBox3.Controls.Add(Me.rbColombia)
        Me.GroupBox3.Controls.Add(Me.rbAruba)
        Me.GroupBox3.Controls.Add(Me.rbVenezuela)
        Me.GroupBox3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(26, 61)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(375, 114)
        Me.GroupBox3.TabIndex = 22
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Pais"
        '
        'rbDominicana
        '
        Me.rbDominicana.AutoSize = True
        Me.rbDominicana.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rbDominicana.Location = New System.Drawing.Point(266, 65)
        Me.rbDominicana.Name = "rbDominicana"
        Me.rbDominicana.Size = New System.Drawing.Size(105, 17)
        Me.rbDominicana.TabIndex = 10
        Me.rbDominicana.TabStop = True
        Me.rbDominicana.Text = "R. Dominicana"
        Me.rbDominicana.UseVisualStyleBackColor = True
        '
        'rbPeru
        '
        Me.rbPeru.AutoSize = True
        Me.rbPeru.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rbPeru.Location = New System.Drawing.Point(266, 42)
        Me.rbPeru.Name = "rbPeru"
        Me.rbPeru.Size = New System.Drawing.Size(51, 17)
        Me.rbPeru.TabIndex = 9
        Me.rbPeru.TabStop = True
        Me.rbPeru.Text = "Perú"
        Me.rbPeru.UseVisualStyleBackColor = True
        '
        'rbPanama
        '
        Me.rbPanama.AutoSize = True
        Me.rbPanama.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rbPanama.Location = New System.Drawing.Point(266, 19)
        Me.rbPanama.Name = "rbPanama"
        Me.rbPanama.Size = New System.Drawing.Size(71, 17)
        Me.rbPanama.TabIndex = 8
        Me.rbPanama.TabStop = True
        Me.rbPanama.Text = "Panamá"
        Me.rbPanama.UseVisualStyleBackColor = True
        '
        'rbHonduras
        '
        Me.rbHonduras.AutoSize = True
        Me.rbHonduras.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rbHonduras.Location = New System.Drawing.Point(134, 88)
        Me.rbHonduras.Name = "rbHonduras"
        Me.rbHonduras.Size = New System.Drawing.Size(79, 17)
        Me.rbHonduras.TabIndex = 7
        Me.rbHonduras.TabStop = True
        Me.rbHonduras.Text = "Honduras"
        Me.rbHonduras.UseVisualStyleBackColor = True
        '
        'rbGuatemala
        '
        Me.rbGuatemala.AutoSize = True
        Me.rbGuatemala.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rbGuatemala.Location = New System.Drawing.Point(134, 65)
        Me.rbGuatemala.Name = "rbGuatemala"
        Me.rbGuatemala.Size = New System.Drawing.Size(87, 17)
        Me.rbGuatemala.TabIndex = 6
        Me.rbGuatemala.TabStop = True
        Me.rbGuatemala.Text = "Guatemala"
        Me.rbGuatemala.UseVisualStyleBackColor = True
        '
        'rbEcuador
        '
        Me.rbEcuador.AutoSize = True
        Me.rbEcuador.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rbEcuador.Location = New System.Drawing.Point(134, 42)
        Me.rbEcuador.Name = "rbEcuador"
        Me.rbEcuador.Size = New System.Drawing.Size(70, 17)
        Me.rbEcuador.TabIndex = 5
        Me.rbEcuador.TabStop = True
        Me.rbEcuador.Text = "Ecuador"
        Me.rbEcuador.UseVisualStyleBackColor = True
        '
        'rbCurazao
        '
        Me.rbCurazao.AutoSize = True
        Me.rbCurazao.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rbCurazao.Location = New System.Drawing.Point(134, 19)
        Me.rbCurazao.Name = "rbCurazao"
        Me.rbCurazao.Size = New System.Drawing.Size(71, 17)
        Me.rbCurazao.TabIndex = 4
        Me.rbCurazao.TabStop = True
        Me.rbCurazao.Text = "Curazao"
        Me.rbCurazao.UseVisualStyleBackColor = True
        '
        'rbCostarica
        '
        Me.rbCostarica.AutoSize = True
        Me.rbCostarica.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rbCostarica.Location = New System.Drawing.Point(17, 88)
        Me.rbCostarica.Name = "rbCostarica"
        Me.rbCostarica.Size = New System.Drawing.Size(84, 17)
        Me.rbCostarica.TabIndex = 3
        Me.rbCostarica.TabStop = True
        Me.rbCostarica.Text = "Costa Rica"
        Me.rbCostarica.UseVisualStyleBackColor = True
        '
        'rbColombia
        '
        Me.rbColombia.AutoSize = True
        Me.rbColombia.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rbColombia.Location = New System.Drawing.Point(17, 65)
        Me.rbColombia.Name = "rbColombia"
        Me.rbColombia.Size = New System.Drawing.Size(77, 17)
        Me.rbColombia.TabIndex = 2
        Me.rbColombia.TabStop = True
        Me.rbColombia.Text = "Colombia"
        Me.rbColombia.UseVisualStyleBackColor = True
        '
        'rbAruba
        '
        Me.rbAruba.AutoSize = True
        Me.rbAruba.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rbAruba.Location = New System.Drawing.Point(17, 42)
        Me.rbAruba.Name = "rbAruba"
        Me.rbAruba.Size = New System.Drawing.Size(59, 17)
        Me.rbAruba.TabIndex = 1
        Me.rbAruba.TabStop = True
        Me.rbAruba.Text = "Aruba"
        Me.rbAruba.UseVisualStyleBackColor = True
        '
        'rbVenezuela
        '
        Me.rbVenezuela.AutoSize = True
        Me.rbVenezuela.Checked = True
        Me.rbVenezuela.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rbVenezuela.Location = New System.Drawing.Point(17, 19)
        Me.rbVenezuela.Name = "rbVenezuela"
        Me.rbVenezuela.Size = New System.Drawing.Size(83, 17)
        Me.rbVenezuela.TabIndex = 0
        Me.rbVenezuela.TabStop = True
        Me.rbVenezuela.Text = "Venezuela"
        Me.rbVenezuela.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.DodgerBlue
        Me.Label1.Location = New System.Drawing.Point(36, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(206, 23)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Parametros del Sistema"
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(425, 570)
        Me.ShapeContainer1.TabIndex = 24
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape1
        '
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 23
        Me.LineShape1.X2 = 400
        Me.LineShape1.Y1 = 45
        Me.LineShape1.Y2 = 45
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.White
        Me.GroupBox5.Controls.Add(Me.txtContacto)
        Me.GroupBox5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.Location = New System.Drawing.Point(27, 216)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(374, 47)
        Me.GroupBox5.TabIndex = 25
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Contacto"
        '
        'txtContacto
        '
        Me.txtContacto.Location = New System.Drawing.Point(10, 19)
        Me.txtContacto.Name = "txtContacto"
        Me.txtContacto.Size = New System.Drawing.Size(354, 21)
        Me.txtContacto.TabIndex = 0
        '
        'frmParametros
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(425, 570)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmParametros"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Parametros del Sistema"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdAceptar As System.Windows.Forms.Button
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents chk As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents CodUbic As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents deposito As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents inactivo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rbCostarica As System.Windows.Forms.RadioButton
    Friend WithEvents rbColombia As System.Windows.Forms.RadioButton
    Friend WithEvents rbAruba As System.Windows.Forms.RadioButton
    Friend WithEvents rbVenezuela As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents rbPeru As System.Windows.Forms.RadioButton
    Friend WithEvents rbPanama As System.Windows.Forms.RadioButton
    Friend WithEvents rbHonduras As System.Windows.Forms.RadioButton
    Friend WithEvents rbGuatemala As System.Windows.Forms.RadioButton
    Friend WithEvents rbEcuador As System.Windows.Forms.RadioButton
    Friend WithEvents rbCurazao As System.Windows.Forms.RadioButton
    Friend WithEvents rbDominicana As System.Windows.Forms.RadioButton
    Friend WithEvents cmdImagenes As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents txtEtiquetaTotal As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtTimer As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents txtContacto As System.Windows.Forms.TextBox
End Class
End Namespace
