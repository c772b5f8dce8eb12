<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Boersendruck
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Boersendruck))
        Me.status = New System.Windows.Forms.Label()
        Me.Aktiv = New System.Windows.Forms.CheckBox()
        Me.check = New System.Windows.Forms.Timer(Me.components)
        Me.printDoc = New System.Drawing.Printing.PrintDocument()
        Me.cbDrucker = New System.Windows.Forms.ComboBox()
        Me.cron = New System.Windows.Forms.Timer(Me.components)
        Me.txtcron = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkCron = New System.Windows.Forms.CheckBox()
        Me.txtProxyAd = New System.Windows.Forms.TextBox()
        Me.lblProxy = New System.Windows.Forms.Label()
        Me.cbProxy = New System.Windows.Forms.CheckBox()
        Me.txtProxyUser = New System.Windows.Forms.TextBox()
        Me.txtProxyPass = New System.Windows.Forms.TextBox()
        Me.lblProxyUser = New System.Windows.Forms.Label()
        Me.lblProxyPass = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'status
        '
        Me.status.Font = New System.Drawing.Font("Arial Narrow", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.status.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.status.Location = New System.Drawing.Point(8, 9)
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(606, 85)
        Me.status.TabIndex = 0
        Me.status.Text = "...."
        Me.status.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Aktiv
        '
        Me.Aktiv.AutoSize = True
        Me.Aktiv.Location = New System.Drawing.Point(205, 113)
        Me.Aktiv.Name = "Aktiv"
        Me.Aktiv.Size = New System.Drawing.Size(50, 17)
        Me.Aktiv.TabIndex = 1
        Me.Aktiv.Text = "Aktiv"
        Me.Aktiv.UseVisualStyleBackColor = True
        '
        'check
        '
        Me.check.Interval = 1000
        '
        'cbDrucker
        '
        Me.cbDrucker.FormattingEnabled = True
        Me.cbDrucker.Location = New System.Drawing.Point(12, 109)
        Me.cbDrucker.Name = "cbDrucker"
        Me.cbDrucker.Size = New System.Drawing.Size(187, 21)
        Me.cbDrucker.TabIndex = 2
        '
        'cron
        '
        Me.cron.Interval = 3000000
        '
        'txtcron
        '
        Me.txtcron.Location = New System.Drawing.Point(370, 110)
        Me.txtcron.MaxLength = 8
        Me.txtcron.Name = "txtcron"
        Me.txtcron.Size = New System.Drawing.Size(117, 20)
        Me.txtcron.TabIndex = 3
        Me.txtcron.Text = "300000"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(261, 114)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Statistik erneuern in:"
        '
        'chkCron
        '
        Me.chkCron.AutoSize = True
        Me.chkCron.Location = New System.Drawing.Point(493, 112)
        Me.chkCron.Name = "chkCron"
        Me.chkCron.Size = New System.Drawing.Size(50, 17)
        Me.chkCron.TabIndex = 5
        Me.chkCron.Text = "Aktiv"
        Me.chkCron.UseVisualStyleBackColor = True
        '
        'txtProxyAd
        '
        Me.txtProxyAd.Location = New System.Drawing.Point(51, 140)
        Me.txtProxyAd.MaxLength = 1000
        Me.txtProxyAd.Name = "txtProxyAd"
        Me.txtProxyAd.Size = New System.Drawing.Size(198, 20)
        Me.txtProxyAd.TabIndex = 6
        '
        'lblProxy
        '
        Me.lblProxy.AutoSize = True
        Me.lblProxy.Location = New System.Drawing.Point(9, 144)
        Me.lblProxy.Name = "lblProxy"
        Me.lblProxy.Size = New System.Drawing.Size(36, 13)
        Me.lblProxy.TabIndex = 7
        Me.lblProxy.Text = "Proxy:"
        '
        'cbProxy
        '
        Me.cbProxy.AutoSize = True
        Me.cbProxy.Location = New System.Drawing.Point(549, 112)
        Me.cbProxy.Name = "cbProxy"
        Me.cbProxy.Size = New System.Drawing.Size(52, 17)
        Me.cbProxy.TabIndex = 8
        Me.cbProxy.Text = "Proxy"
        Me.cbProxy.UseVisualStyleBackColor = True
        '
        'txtProxyUser
        '
        Me.txtProxyUser.Location = New System.Drawing.Point(313, 140)
        Me.txtProxyUser.MaxLength = 10000
        Me.txtProxyUser.Name = "txtProxyUser"
        Me.txtProxyUser.Size = New System.Drawing.Size(117, 20)
        Me.txtProxyUser.TabIndex = 9
        '
        'txtProxyPass
        '
        Me.txtProxyPass.Location = New System.Drawing.Point(495, 140)
        Me.txtProxyPass.MaxLength = 10000
        Me.txtProxyPass.Name = "txtProxyPass"
        Me.txtProxyPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(183)
        Me.txtProxyPass.Size = New System.Drawing.Size(104, 20)
        Me.txtProxyPass.TabIndex = 10
        '
        'lblProxyUser
        '
        Me.lblProxyUser.AutoSize = True
        Me.lblProxyUser.Location = New System.Drawing.Point(255, 144)
        Me.lblProxyUser.Name = "lblProxyUser"
        Me.lblProxyUser.Size = New System.Drawing.Size(52, 13)
        Me.lblProxyUser.TabIndex = 11
        Me.lblProxyUser.Text = "Benutzer:"
        '
        'lblProxyPass
        '
        Me.lblProxyPass.AutoSize = True
        Me.lblProxyPass.Location = New System.Drawing.Point(436, 143)
        Me.lblProxyPass.Name = "lblProxyPass"
        Me.lblProxyPass.Size = New System.Drawing.Size(53, 13)
        Me.lblProxyPass.TabIndex = 12
        Me.lblProxyPass.Text = "Passwort:"
        '
        'Boersendruck
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(611, 163)
        Me.Controls.Add(Me.lblProxyPass)
        Me.Controls.Add(Me.lblProxyUser)
        Me.Controls.Add(Me.txtProxyPass)
        Me.Controls.Add(Me.txtProxyUser)
        Me.Controls.Add(Me.cbProxy)
        Me.Controls.Add(Me.lblProxy)
        Me.Controls.Add(Me.txtProxyAd)
        Me.Controls.Add(Me.chkCron)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtcron)
        Me.Controls.Add(Me.cbDrucker)
        Me.Controls.Add(Me.Aktiv)
        Me.Controls.Add(Me.status)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Boersendruck"
        Me.Text = "Börse - Version 1.4 Pringing Server"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents status As System.Windows.Forms.Label
    Friend WithEvents Aktiv As System.Windows.Forms.CheckBox
    Friend WithEvents check As System.Windows.Forms.Timer
    Friend WithEvents printDoc As System.Drawing.Printing.PrintDocument
    Friend WithEvents cbDrucker As System.Windows.Forms.ComboBox
    Friend WithEvents cron As System.Windows.Forms.Timer
    Friend WithEvents txtcron As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkCron As System.Windows.Forms.CheckBox
    Friend WithEvents txtProxyAd As System.Windows.Forms.TextBox
    Friend WithEvents lblProxy As System.Windows.Forms.Label
    Friend WithEvents cbProxy As System.Windows.Forms.CheckBox
    Friend WithEvents txtProxyUser As System.Windows.Forms.TextBox
    Friend WithEvents txtProxyPass As System.Windows.Forms.TextBox
    Friend WithEvents lblProxyUser As System.Windows.Forms.Label
    Friend WithEvents lblProxyPass As System.Windows.Forms.Label

End Class
