Public Class Splash
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend WithEvents Lblcliente As System.Windows.Forms.Label
    Friend WithEvents lblLicencia As System.Windows.Forms.Label
    Friend WithEvents LblVersion As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Lblcliente = New System.Windows.Forms.Label
        Me.lblLicencia = New System.Windows.Forms.Label
        Me.LblVersion = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Lblcliente
        '
        Me.Lblcliente.Location = New System.Drawing.Point(12, 12)
        Me.Lblcliente.Name = "Lblcliente"
        Me.Lblcliente.Size = New System.Drawing.Size(260, 13)
        Me.Lblcliente.TabIndex = 0
        '
        'lblLicencia
        '
        Me.lblLicencia.Location = New System.Drawing.Point(12, 32)
        Me.lblLicencia.Name = "lblLicencia"
        Me.lblLicencia.Size = New System.Drawing.Size(260, 13)
        Me.lblLicencia.TabIndex = 1
        '
        'LblVersion
        '
        Me.LblVersion.Location = New System.Drawing.Point(12, 52)
        Me.LblVersion.Name = "LblVersion"
        Me.LblVersion.Size = New System.Drawing.Size(260, 13)
        Me.LblVersion.TabIndex = 2
        '
        'Splash
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(284, 77)
        Me.Controls.Add(Me.LblVersion)
        Me.Controls.Add(Me.lblLicencia)
        Me.Controls.Add(Me.Lblcliente)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Splash"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
