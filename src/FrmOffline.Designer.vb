Partial Class FrmOffline
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chk1 As System.Windows.Forms.RadioButton
    Friend WithEvents gprechazada As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents gpaprobada As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txttarjeta As System.Windows.Forms.TextBox
    Friend WithEvents chk2 As System.Windows.Forms.RadioButton
    Friend WithEvents chk3 As System.Windows.Forms.RadioButton
    Friend WithEvents chk4 As System.Windows.Forms.RadioButton
    Friend WithEvents chk5 As System.Windows.Forms.RadioButton
    Friend WithEvents chk6 As System.Windows.Forms.RadioButton
    Friend WithEvents txtid As System.Windows.Forms.TextBox
    Friend WithEvents txtnombres As System.Windows.Forms.TextBox
    Friend WithEvents txtvalor As System.Windows.Forms.TextBox
    Friend WithEvents txtIva As System.Windows.Forms.TextBox
    Friend WithEvents txtfactura As System.Windows.Forms.TextBox
    Friend WithEvents txtBaseDevolucion As System.Windows.Forms.TextBox
    Friend WithEvents btnprocesar As System.Windows.Forms.Button
    Friend WithEvents btncancel As System.Windows.Forms.Button
    Friend WithEvents btnok1 As System.Windows.Forms.Button
    Friend WithEvents btnok2 As System.Windows.Forms.Button
    Friend WithEvents lstCampo As System.Windows.Forms.ListView
    Friend WithEvents clcampo As System.Windows.Forms.ColumnHeader
    Friend WithEvents clValor As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Com As System.IO.Ports.SerialPort
    Friend WithEvents chk7 As System.Windows.Forms.RadioButton

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmOffline))
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.txttarjeta = New System.Windows.Forms.TextBox
        Me.txtid = New System.Windows.Forms.TextBox
        Me.chk1 = New System.Windows.Forms.RadioButton
        Me.chk2 = New System.Windows.Forms.RadioButton
        Me.chk3 = New System.Windows.Forms.RadioButton
        Me.chk4 = New System.Windows.Forms.RadioButton
        Me.chk5 = New System.Windows.Forms.RadioButton
        Me.chk6 = New System.Windows.Forms.RadioButton
        Me.txtnombres = New System.Windows.Forms.TextBox
        Me.txtvalor = New System.Windows.Forms.TextBox
        Me.txtIva = New System.Windows.Forms.TextBox
        Me.txtfactura = New System.Windows.Forms.TextBox
        Me.txtBaseDevolucion = New System.Windows.Forms.TextBox
        Me.btnprocesar = New System.Windows.Forms.Button
        Me.btncancel = New System.Windows.Forms.Button
        Me.gprechazada = New System.Windows.Forms.GroupBox
        Me.btnok1 = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.gpaprobada = New System.Windows.Forms.GroupBox
        Me.btnok2 = New System.Windows.Forms.Button
        Me.lstCampo = New System.Windows.Forms.ListView
        Me.clcampo = New System.Windows.Forms.ColumnHeader
        Me.clValor = New System.Windows.Forms.ColumnHeader
        Me.Label11 = New System.Windows.Forms.Label
        Me.chk7 = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.Com = New System.IO.Ports.SerialPort(Me.components)
        Me.gprechazada.SuspendLayout()
        Me.gpaprobada.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(-6, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 21)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Referencia:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(14, 237)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(115, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Tipo Id del paciente:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(32, 265)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(97, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Id Cliente:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(7, 287)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(122, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Nombres y Apellidos :"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(22, 68)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(43, 15)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Valor:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(36, 96)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(29, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "IVA:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(19, 121)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(46, 12)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Factura:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(1, 144)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 32)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Base de Devolucion: "
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txttarjeta
        '
        Me.txttarjeta.Location = New System.Drawing.Point(69, 39)
        Me.txttarjeta.MaxLength = 23
        Me.txttarjeta.Name = "txttarjeta"
        Me.txttarjeta.Size = New System.Drawing.Size(135, 20)
        Me.txttarjeta.TabIndex = 0
        '
        'txtid
        '
        Me.txtid.Location = New System.Drawing.Point(135, 261)
        Me.txtid.MaxLength = 15
        Me.txtid.Name = "txtid"
        Me.txtid.Size = New System.Drawing.Size(293, 20)
        Me.txtid.TabIndex = 7
        '
        'chk1
        '
        Me.chk1.Checked = True
        Me.chk1.Location = New System.Drawing.Point(135, 237)
        Me.chk1.Name = "chk1"
        Me.chk1.Size = New System.Drawing.Size(49, 21)
        Me.chk1.TabIndex = 1
        Me.chk1.TabStop = True
        Me.chk1.Text = "C.C."
        '
        'chk2
        '
        Me.chk2.Location = New System.Drawing.Point(175, 237)
        Me.chk2.Name = "chk2"
        Me.chk2.Size = New System.Drawing.Size(49, 21)
        Me.chk2.TabIndex = 2
        Me.chk2.Text = "T.I."
        '
        'chk3
        '
        Me.chk3.Location = New System.Drawing.Point(211, 237)
        Me.chk3.Name = "chk3"
        Me.chk3.Size = New System.Drawing.Size(49, 21)
        Me.chk3.TabIndex = 3
        Me.chk3.Text = "C.E."
        '
        'chk4
        '
        Me.chk4.Location = New System.Drawing.Point(251, 237)
        Me.chk4.Name = "chk4"
        Me.chk4.Size = New System.Drawing.Size(49, 21)
        Me.chk4.TabIndex = 4
        Me.chk4.Text = "PAS"
        '
        'chk5
        '
        Me.chk5.Location = New System.Drawing.Point(295, 237)
        Me.chk5.Name = "chk5"
        Me.chk5.Size = New System.Drawing.Size(49, 21)
        Me.chk5.TabIndex = 5
        Me.chk5.Text = "NIT"
        '
        'chk6
        '
        Me.chk6.Location = New System.Drawing.Point(335, 237)
        Me.chk6.Name = "chk6"
        Me.chk6.Size = New System.Drawing.Size(49, 21)
        Me.chk6.TabIndex = 6
        Me.chk6.Text = "RC"
        '
        'txtnombres
        '
        Me.txtnombres.Location = New System.Drawing.Point(135, 283)
        Me.txtnombres.MaxLength = 80
        Me.txtnombres.Name = "txtnombres"
        Me.txtnombres.Size = New System.Drawing.Size(293, 20)
        Me.txtnombres.TabIndex = 8
        '
        'txtvalor
        '
        Me.txtvalor.Location = New System.Drawing.Point(69, 66)
        Me.txtvalor.MaxLength = 16
        Me.txtvalor.Name = "txtvalor"
        Me.txtvalor.Size = New System.Drawing.Size(135, 20)
        Me.txtvalor.TabIndex = 1
        '
        'txtIva
        '
        Me.txtIva.Location = New System.Drawing.Point(69, 93)
        Me.txtIva.MaxLength = 16
        Me.txtIva.Name = "txtIva"
        Me.txtIva.Size = New System.Drawing.Size(135, 20)
        Me.txtIva.TabIndex = 2
        Me.txtIva.Text = "0"
        '
        'txtfactura
        '
        Me.txtfactura.Location = New System.Drawing.Point(69, 120)
        Me.txtfactura.MaxLength = 20
        Me.txtfactura.Name = "txtfactura"
        Me.txtfactura.Size = New System.Drawing.Size(135, 20)
        Me.txtfactura.TabIndex = 3
        Me.txtfactura.Text = "0"
        '
        'txtBaseDevolucion
        '
        Me.txtBaseDevolucion.Location = New System.Drawing.Point(69, 147)
        Me.txtBaseDevolucion.MaxLength = 16
        Me.txtBaseDevolucion.Name = "txtBaseDevolucion"
        Me.txtBaseDevolucion.Size = New System.Drawing.Size(135, 20)
        Me.txtBaseDevolucion.TabIndex = 4
        Me.txtBaseDevolucion.Text = "0"
        '
        'btnprocesar
        '
        Me.btnprocesar.BackColor = System.Drawing.Color.Silver
        Me.btnprocesar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnprocesar.Image = CType(resources.GetObject("btnprocesar.Image"), System.Drawing.Image)
        Me.btnprocesar.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnprocesar.Location = New System.Drawing.Point(222, 35)
        Me.btnprocesar.Name = "btnprocesar"
        Me.btnprocesar.Size = New System.Drawing.Size(113, 103)
        Me.btnprocesar.TabIndex = 13
        Me.btnprocesar.Text = "Realizar operacion del datáfono"
        Me.btnprocesar.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnprocesar.UseVisualStyleBackColor = False
        '
        'btncancel
        '
        Me.btncancel.BackColor = System.Drawing.Color.IndianRed
        Me.btncancel.Enabled = False
        Me.btncancel.ForeColor = System.Drawing.Color.White
        Me.btncancel.Location = New System.Drawing.Point(223, 142)
        Me.btncancel.Name = "btncancel"
        Me.btncancel.Size = New System.Drawing.Size(111, 27)
        Me.btncancel.TabIndex = 14
        Me.btncancel.Text = "Cancelar"
        Me.btncancel.UseVisualStyleBackColor = False
        '
        'gprechazada
        '
        Me.gprechazada.Controls.Add(Me.btnok1)
        Me.gprechazada.Controls.Add(Me.Label10)
        Me.gprechazada.Location = New System.Drawing.Point(562, 12)
        Me.gprechazada.Name = "gprechazada"
        Me.gprechazada.Size = New System.Drawing.Size(345, 188)
        Me.gprechazada.TabIndex = 24
        Me.gprechazada.TabStop = False
        Me.gprechazada.Visible = False
        '
        'btnok1
        '
        Me.btnok1.BackColor = System.Drawing.Color.Silver
        Me.btnok1.Location = New System.Drawing.Point(146, 118)
        Me.btnok1.Name = "btnok1"
        Me.btnok1.Size = New System.Drawing.Size(100, 27)
        Me.btnok1.TabIndex = 16
        Me.btnok1.Text = "Aceptar"
        Me.btnok1.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Red
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(69, 69)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(215, 36)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "Transacción Rechazada"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gpaprobada
        '
        Me.gpaprobada.Controls.Add(Me.btnok2)
        Me.gpaprobada.Controls.Add(Me.lstCampo)
        Me.gpaprobada.Controls.Add(Me.Label11)
        Me.gpaprobada.Location = New System.Drawing.Point(406, 197)
        Me.gpaprobada.Name = "gpaprobada"
        Me.gpaprobada.Size = New System.Drawing.Size(345, 188)
        Me.gpaprobada.TabIndex = 25
        Me.gpaprobada.TabStop = False
        Me.gpaprobada.Visible = False
        '
        'btnok2
        '
        Me.btnok2.BackColor = System.Drawing.Color.Silver
        Me.btnok2.Location = New System.Drawing.Point(261, 153)
        Me.btnok2.Name = "btnok2"
        Me.btnok2.Size = New System.Drawing.Size(78, 27)
        Me.btnok2.TabIndex = 15
        Me.btnok2.Text = "Aceptar"
        Me.btnok2.UseVisualStyleBackColor = False
        '
        'lstCampo
        '
        Me.lstCampo.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clcampo, Me.clValor})
        Me.lstCampo.Location = New System.Drawing.Point(6, 28)
        Me.lstCampo.Name = "lstCampo"
        Me.lstCampo.Size = New System.Drawing.Size(251, 152)
        Me.lstCampo.TabIndex = 16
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
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.PaleGreen
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.DimGray
        Me.Label11.Location = New System.Drawing.Point(6, 8)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(251, 19)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Transacción Aprobada"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk7
        '
        Me.chk7.Location = New System.Drawing.Point(376, 237)
        Me.chk7.Name = "chk7"
        Me.chk7.Size = New System.Drawing.Size(69, 21)
        Me.chk7.TabIndex = 27
        Me.chk7.Text = "NUIP"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Gray
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(3, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(339, 21)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Operación Fuera de Línea"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmOffline
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.CornflowerBlue
        Me.ClientSize = New System.Drawing.Size(346, 188)
        Me.Controls.Add(Me.gpaprobada)
        Me.Controls.Add(Me.gprechazada)
        Me.Controls.Add(Me.chk7)
        Me.Controls.Add(Me.btncancel)
        Me.Controls.Add(Me.btnprocesar)
        Me.Controls.Add(Me.txtBaseDevolucion)
        Me.Controls.Add(Me.txtfactura)
        Me.Controls.Add(Me.txtIva)
        Me.Controls.Add(Me.txtvalor)
        Me.Controls.Add(Me.txtnombres)
        Me.Controls.Add(Me.chk6)
        Me.Controls.Add(Me.chk5)
        Me.Controls.Add(Me.chk4)
        Me.Controls.Add(Me.chk3)
        Me.Controls.Add(Me.chk2)
        Me.Controls.Add(Me.chk1)
        Me.Controls.Add(Me.txtid)
        Me.Controls.Add(Me.txttarjeta)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FrmOffline"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Recaudo Electrónico Fuera de Línea"
        Me.gprechazada.ResumeLayout(False)
        Me.gpaprobada.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
