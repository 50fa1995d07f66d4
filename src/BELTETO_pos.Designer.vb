Partial Class BELTETO_pos
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents clcampo As System.Windows.Forms.ColumnHeader
    Friend WithEvents clValor As System.Windows.Forms.ColumnHeader
    Friend WithEvents lstCampo As System.Windows.Forms.ListView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btncancelar As System.Windows.Forms.Button
    Friend WithEvents lblactual As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Pbar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblEstadoOper As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblTipoOper As System.Windows.Forms.Label
    Friend WithEvents GrpRespuesta As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSalida As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblEntrada As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lblpuertoserie As System.Windows.Forms.TextBox
    Friend WithEvents lblconfiguracion As System.Windows.Forms.TextBox
    Friend WithEvents lblmaxtime As System.Windows.Forms.TextBox
    Friend WithEvents lblmaxtimeout As System.Windows.Forms.TextBox
    Friend WithEvents txtidterminal As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkcodigocajero As System.Windows.Forms.CheckBox
    Friend WithEvents txtVisible As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnadmin As System.Windows.Forms.Button
    Friend WithEvents Com As System.IO.Ports.SerialPort
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Lblcliente As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lblLicencia As System.Windows.Forms.Label
    Friend WithEvents LblVersion As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cmbVisible As System.Windows.Forms.ComboBox
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents GrpEntrada As System.Windows.Forms.GroupBox
    Friend WithEvents lstEntrada As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents GrpConfirma As System.Windows.Forms.GroupBox
    Friend WithEvents btnCerrar As System.Windows.Forms.Button
    Friend WithEvents GrpError As System.Windows.Forms.GroupBox
    Friend WithEvents lblerror As System.Windows.Forms.Label
    Friend WithEvents btncerrar1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label6 As System.Windows.Forms.Label

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BELTETO_pos))
        Me.lstCampo = New System.Windows.Forms.ListView()
        Me.clcampo = New System.Windows.Forms.ColumnHeader()
        Me.clValor = New System.Windows.Forms.ColumnHeader()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmbVisible = New System.Windows.Forms.ComboBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.chkcodigocajero = New System.Windows.Forms.CheckBox()
        Me.txtidterminal = New System.Windows.Forms.TextBox()
        Me.txtVisible = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblmaxtimeout = New System.Windows.Forms.TextBox()
        Me.lblmaxtime = New System.Windows.Forms.TextBox()
        Me.lblconfiguracion = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblpuertoserie = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblactual = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btncancelar = New System.Windows.Forms.Button()
        Me.Pbar1 = New System.Windows.Forms.ProgressBar()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblEstadoOper = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblTipoOper = New System.Windows.Forms.Label()
        Me.GrpRespuesta = New System.Windows.Forms.GroupBox()
        Me.btnCerrar = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lblSalida = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblEntrada = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnadmin = New System.Windows.Forms.Button()
        Me.Com = New System.IO.Ports.SerialPort(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Lblcliente = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblLicencia = New System.Windows.Forms.Label()
        Me.LblVersion = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.picLogo = New System.Windows.Forms.PictureBox()
        Me.GrpEntrada = New System.Windows.Forms.GroupBox()
        Me.lstEntrada = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.GrpConfirma = New System.Windows.Forms.GroupBox()
        Me.GrpError = New System.Windows.Forms.GroupBox()
        Me.lblerror = New System.Windows.Forms.Label()
        Me.btncerrar1 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GrpRespuesta.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpEntrada.SuspendLayout()
        Me.GrpConfirma.SuspendLayout()
        Me.GrpError.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstCampo
        '
        Me.lstCampo.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clcampo, Me.clValor})
        Me.lstCampo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstCampo.Location = New System.Drawing.Point(3, 16)
        Me.lstCampo.Name = "lstCampo"
        Me.lstCampo.Size = New System.Drawing.Size(196, 324)
        Me.lstCampo.TabIndex = 0
        Me.lstCampo.UseCompatibleStateImageBehavior = False
        Me.lstCampo.View = System.Windows.Forms.View.Details
        '
        'clcampo
        '
        Me.clcampo.Text = "Campo"
        Me.clcampo.Width = 100
        '
        'clValor
        '
        Me.clValor.Text = "Valor"
        Me.clValor.Width = 130
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.DarkGray
        Me.btnOk.Enabled = False
        Me.btnOk.Location = New System.Drawing.Point(4, 32)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(193, 24)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "Confirmar"
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmbVisible)
        Me.GroupBox2.Controls.Add(Me.btnSave)
        Me.GroupBox2.Controls.Add(Me.chkcodigocajero)
        Me.GroupBox2.Controls.Add(Me.txtidterminal)
        Me.GroupBox2.Controls.Add(Me.txtVisible)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.lblmaxtimeout)
        Me.GroupBox2.Controls.Add(Me.lblmaxtime)
        Me.GroupBox2.Controls.Add(Me.lblconfiguracion)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.lblpuertoserie)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 15)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(210, 254)
        Me.GroupBox2.TabIndex = 27
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Parámetros Generales:"
        '
        'cmbVisible
        '
        Me.cmbVisible.FormattingEnabled = True
        Me.cmbVisible.Items.AddRange(New Object() {"Invisible", "Impresión", "Visible", "Admin."})
        Me.cmbVisible.Location = New System.Drawing.Point(99, 154)
        Me.cmbVisible.Name = "cmbVisible"
        Me.cmbVisible.Size = New System.Drawing.Size(91, 21)
        Me.cmbVisible.TabIndex = 44
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnSave.Location = New System.Drawing.Point(54, 215)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(119, 22)
        Me.btnSave.TabIndex = 36
        Me.btnSave.Text = "Guardar"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'chkcodigocajero
        '
        Me.chkcodigocajero.AutoSize = True
        Me.chkcodigocajero.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkcodigocajero.Location = New System.Drawing.Point(19, 179)
        Me.chkcodigocajero.Name = "chkcodigocajero"
        Me.chkcodigocajero.Size = New System.Drawing.Size(92, 17)
        Me.chkcodigocajero.TabIndex = 41
        Me.chkcodigocajero.Text = "Código Cajero"
        Me.chkcodigocajero.UseVisualStyleBackColor = True
        '
        'txtidterminal
        '
        Me.txtidterminal.Location = New System.Drawing.Point(99, 127)
        Me.txtidterminal.Name = "txtidterminal"
        Me.txtidterminal.Size = New System.Drawing.Size(91, 20)
        Me.txtidterminal.TabIndex = 43
        '
        'txtVisible
        '
        Me.txtVisible.Location = New System.Drawing.Point(99, 154)
        Me.txtVisible.Name = "txtVisible"
        Me.txtVisible.Size = New System.Drawing.Size(21, 20)
        Me.txtVisible.TabIndex = 40
        Me.txtVisible.Visible = False
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(19, 154)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(56, 16)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Visibilidad:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(19, 129)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 42
        Me.Label4.Text = "ID Terminal:"
        '
        'lblmaxtimeout
        '
        Me.lblmaxtimeout.Location = New System.Drawing.Point(99, 101)
        Me.lblmaxtimeout.Name = "lblmaxtimeout"
        Me.lblmaxtimeout.Size = New System.Drawing.Size(91, 20)
        Me.lblmaxtimeout.TabIndex = 40
        '
        'lblmaxtime
        '
        Me.lblmaxtime.Location = New System.Drawing.Point(99, 75)
        Me.lblmaxtime.Name = "lblmaxtime"
        Me.lblmaxtime.Size = New System.Drawing.Size(91, 20)
        Me.lblmaxtime.TabIndex = 39
        '
        'lblconfiguracion
        '
        Me.lblconfiguracion.Location = New System.Drawing.Point(99, 49)
        Me.lblconfiguracion.Name = "lblconfiguracion"
        Me.lblconfiguracion.Size = New System.Drawing.Size(91, 20)
        Me.lblconfiguracion.TabIndex = 38
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(19, 104)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(72, 16)
        Me.Label13.TabIndex = 10
        Me.Label13.Text = "MaxTimeOut:"
        '
        'lblpuertoserie
        '
        Me.lblpuertoserie.Location = New System.Drawing.Point(99, 23)
        Me.lblpuertoserie.Name = "lblpuertoserie"
        Me.lblpuertoserie.Size = New System.Drawing.Size(91, 20)
        Me.lblpuertoserie.TabIndex = 37
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(19, 79)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(55, 16)
        Me.Label12.TabIndex = 9
        Me.Label12.Text = "Sleep:"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(19, 54)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(77, 16)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Configuracion:"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(19, 29)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(85, 16)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Puerto Serial:"
        '
        'lblactual
        '
        Me.lblactual.BackColor = System.Drawing.Color.Silver
        Me.lblactual.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblactual.Location = New System.Drawing.Point(4, 12)
        Me.lblactual.Name = "lblactual"
        Me.lblactual.Size = New System.Drawing.Size(56, 17)
        Me.lblactual.TabIndex = 14
        Me.lblactual.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(497, 276)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(41, 16)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "Actual:"
        '
        'btncancelar
        '
        Me.btncancelar.BackColor = System.Drawing.Color.Brown
        Me.btncancelar.ForeColor = System.Drawing.Color.White
        Me.btncancelar.Location = New System.Drawing.Point(6, 32)
        Me.btncancelar.Name = "btncancelar"
        Me.btncancelar.Size = New System.Drawing.Size(191, 24)
        Me.btncancelar.TabIndex = 28
        Me.btncancelar.Text = "Cancelar"
        Me.btncancelar.UseVisualStyleBackColor = False
        '
        'Pbar1
        '
        Me.Pbar1.BackColor = System.Drawing.Color.White
        Me.Pbar1.Location = New System.Drawing.Point(62, 12)
        Me.Pbar1.Name = "Pbar1"
        Me.Pbar1.Size = New System.Drawing.Size(135, 19)
        Me.Pbar1.TabIndex = 29
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(702, 450)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(91, 13)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Versión "
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 24)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Tipo Operación:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblEstadoOper)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Location = New System.Drawing.Point(225, 15)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(374, 120)
        Me.GroupBox3.TabIndex = 33
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Operación"
        '
        'lblEstadoOper
        '
        Me.lblEstadoOper.BackColor = System.Drawing.Color.Silver
        Me.lblEstadoOper.Location = New System.Drawing.Point(90, 43)
        Me.lblEstadoOper.Name = "lblEstadoOper"
        Me.lblEstadoOper.Size = New System.Drawing.Size(264, 20)
        Me.lblEstadoOper.TabIndex = 34
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 24)
        Me.Label3.TabIndex = 33
        Me.Label3.Text = "Estado:"
        '
        'lblTipoOper
        '
        Me.lblTipoOper.BackColor = System.Drawing.Color.Silver
        Me.lblTipoOper.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTipoOper.Location = New System.Drawing.Point(6, 64)
        Me.lblTipoOper.Name = "lblTipoOper"
        Me.lblTipoOper.Size = New System.Drawing.Size(198, 21)
        Me.lblTipoOper.TabIndex = 32
        Me.lblTipoOper.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GrpRespuesta
        '
        Me.GrpRespuesta.Controls.Add(Me.btnCerrar)
        Me.GrpRespuesta.Controls.Add(Me.lstCampo)
        Me.GrpRespuesta.Location = New System.Drawing.Point(287, 450)
        Me.GrpRespuesta.Name = "GrpRespuesta"
        Me.GrpRespuesta.Size = New System.Drawing.Size(202, 343)
        Me.GrpRespuesta.TabIndex = 34
        Me.GrpRespuesta.TabStop = False
        Me.GrpRespuesta.Text = "Respuesta"
        '
        'btnCerrar
        '
        Me.btnCerrar.BackColor = System.Drawing.Color.DarkGray
        Me.btnCerrar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnCerrar.Location = New System.Drawing.Point(3, 316)
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Size = New System.Drawing.Size(196, 24)
        Me.btnCerrar.TabIndex = 2
        Me.btnCerrar.Text = "Cerrar"
        Me.btnCerrar.UseVisualStyleBackColor = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lblSalida)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.lblEntrada)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Location = New System.Drawing.Point(225, 141)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(374, 126)
        Me.GroupBox4.TabIndex = 35
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Mensajeria"
        '
        'lblSalida
        '
        Me.lblSalida.BackColor = System.Drawing.Color.Silver
        Me.lblSalida.Location = New System.Drawing.Point(56, 69)
        Me.lblSalida.Name = "lblSalida"
        Me.lblSalida.Size = New System.Drawing.Size(298, 47)
        Me.lblSalida.TabIndex = 35
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(7, 69)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 16)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "Salida:"
        '
        'lblEntrada
        '
        Me.lblEntrada.BackColor = System.Drawing.Color.Silver
        Me.lblEntrada.Location = New System.Drawing.Point(55, 25)
        Me.lblEntrada.Name = "lblEntrada"
        Me.lblEntrada.Size = New System.Drawing.Size(299, 35)
        Me.lblEntrada.TabIndex = 33
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Entrada:"
        '
        'btnadmin
        '
        Me.btnadmin.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnadmin.Font = New System.Drawing.Font("Arial", 5.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnadmin.Location = New System.Drawing.Point(194, 3)
        Me.btnadmin.Name = "btnadmin"
        Me.btnadmin.Size = New System.Drawing.Size(12, 60)
        Me.btnadmin.TabIndex = 36
        Me.btnadmin.Text = ">"
        Me.btnadmin.UseVisualStyleBackColor = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Lblcliente
        '
        Me.Lblcliente.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lblcliente.ForeColor = System.Drawing.Color.FromArgb(0, 64, 64)
        Me.Lblcliente.Location = New System.Drawing.Point(305, 276)
        Me.Lblcliente.Name = "Lblcliente"
        Me.Lblcliente.Size = New System.Drawing.Size(167, 13)
        Me.Lblcliente.TabIndex = 41
        Me.Lblcliente.Text = "BELTETO Ltda."
        Me.Lblcliente.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Navy
        Me.Label14.Location = New System.Drawing.Point(157, 276)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(48, 13)
        Me.Label14.TabIndex = 40
        Me.Label14.Text = "Licencia:"
        '
        'lblLicencia
        '
        Me.lblLicencia.AutoSize = True
        Me.lblLicencia.Location = New System.Drawing.Point(211, 276)
        Me.lblLicencia.Name = "lblLicencia"
        Me.lblLicencia.Size = New System.Drawing.Size(88, 13)
        Me.lblLicencia.TabIndex = 39
        Me.lblLicencia.Text = "000-000-000-000"
        '
        'LblVersion
        '
        Me.LblVersion.AutoSize = True
        Me.LblVersion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblVersion.ForeColor = System.Drawing.Color.Navy
        Me.LblVersion.Location = New System.Drawing.Point(113, 276)
        Me.LblVersion.Name = "LblVersion"
        Me.LblVersion.Size = New System.Drawing.Size(23, 13)
        Me.LblVersion.TabIndex = 43
        Me.LblVersion.Text = "0.0"
        Me.LblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Navy
        Me.Label15.Location = New System.Drawing.Point(72, 276)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(42, 13)
        Me.Label15.TabIndex = 42
        Me.Label15.Text = "Versión"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picLogo
        '
        Me.picLogo.BackColor = System.Drawing.Color.White
        Me.picLogo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.Location = New System.Drawing.Point(2, 2)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(203, 62)
        Me.picLogo.TabIndex = 44
        Me.picLogo.TabStop = False
        '
        'GrpEntrada
        '
        Me.GrpEntrada.Controls.Add(Me.lstEntrada)
        Me.GrpEntrada.Location = New System.Drawing.Point(3, 51)
        Me.GrpEntrada.Name = "GrpEntrada"
        Me.GrpEntrada.Size = New System.Drawing.Size(202, 204)
        Me.GrpEntrada.TabIndex = 45
        Me.GrpEntrada.TabStop = False
        '
        'lstEntrada
        '
        Me.lstEntrada.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lstEntrada.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstEntrada.FullRowSelect = True
        Me.lstEntrada.GridLines = True
        Me.lstEntrada.Location = New System.Drawing.Point(3, 16)
        Me.lstEntrada.MultiSelect = False
        Me.lstEntrada.Name = "lstEntrada"
        Me.lstEntrada.Scrollable = False
        Me.lstEntrada.Size = New System.Drawing.Size(196, 185)
        Me.lstEntrada.TabIndex = 1
        Me.lstEntrada.UseCompatibleStateImageBehavior = False
        Me.lstEntrada.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Campo"
        Me.ColumnHeader1.Width = 100
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Valor"
        Me.ColumnHeader2.Width = 130
        '
        'GrpConfirma
        '
        Me.GrpConfirma.Controls.Add(Me.Pbar1)
        Me.GrpConfirma.Controls.Add(Me.lblactual)
        Me.GrpConfirma.Controls.Add(Me.btnOk)
        Me.GrpConfirma.Controls.Add(Me.btncancelar)
        Me.GrpConfirma.Location = New System.Drawing.Point(3, 265)
        Me.GrpConfirma.Name = "GrpConfirma"
        Me.GrpConfirma.Size = New System.Drawing.Size(202, 60)
        Me.GrpConfirma.TabIndex = 46
        Me.GrpConfirma.TabStop = False
        '
        'GrpError
        '
        Me.GrpError.Controls.Add(Me.lblerror)
        Me.GrpError.Controls.Add(Me.btncerrar1)
        Me.GrpError.Location = New System.Drawing.Point(450, 450)
        Me.GrpError.Name = "GrpError"
        Me.GrpError.Size = New System.Drawing.Size(202, 220)
        Me.GrpError.TabIndex = 47
        Me.GrpError.TabStop = False
        Me.GrpError.Text = "Mensaje:"
        Me.GrpError.Visible = False
        '
        'lblerror
        '
        Me.lblerror.BackColor = System.Drawing.Color.White
        Me.lblerror.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblerror.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblerror.Location = New System.Drawing.Point(3, 16)
        Me.lblerror.Name = "lblerror"
        Me.lblerror.Size = New System.Drawing.Size(196, 177)
        Me.lblerror.TabIndex = 4
        '
        'btncerrar1
        '
        Me.btncerrar1.BackColor = System.Drawing.Color.DarkGray
        Me.btncerrar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btncerrar1.Location = New System.Drawing.Point(3, 193)
        Me.btncerrar1.Name = "btncerrar1"
        Me.btncerrar1.Size = New System.Drawing.Size(196, 24)
        Me.btncerrar1.TabIndex = 3
        Me.btncerrar1.Text = "Cerrar"
        Me.btncerrar1.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Silver
        Me.GroupBox1.Controls.Add(Me.LblVersion)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Lblcliente)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.lblLicencia)
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(217, -2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(617, 302)
        Me.GroupBox1.TabIndex = 48
        Me.GroupBox1.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(164, 36)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(28, 25)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 50
        Me.PictureBox1.TabStop = False
        '
        'BELTETO_pos
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.CornflowerBlue
        Me.ClientSize = New System.Drawing.Size(204, 300)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnadmin)
        Me.Controls.Add(Me.GrpError)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GrpRespuesta)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblTipoOper)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.GrpEntrada)
        Me.Controls.Add(Me.GrpConfirma)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(0, 329)
        Me.Name = "BELTETO_pos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pagos Ejemplo S.A."
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GrpRespuesta.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpEntrada.ResumeLayout(False)
        Me.GrpConfirma.ResumeLayout(False)
        Me.GrpError.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
