<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnDisconnect = New System.Windows.Forms.Button()
        Me.groupConnect = New System.Windows.Forms.GroupBox()
        Me.btnConnect = New System.Windows.Forms.Button()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblLogin = New System.Windows.Forms.Label()
        Me.txtLogin = New System.Windows.Forms.TextBox()
        Me.btnPrivate = New System.Windows.Forms.RadioButton()
        Me.btnWindows = New System.Windows.Forms.RadioButton()
        Me.btnSimple = New System.Windows.Forms.RadioButton()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.groupResults = New System.Windows.Forms.GroupBox()
        Me.txtResults = New System.Windows.Forms.TextBox()
        Me.groupConnect.SuspendLayout()
        Me.groupResults.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDisconnect
        '
        Me.btnDisconnect.Enabled = False
        Me.btnDisconnect.Location = New System.Drawing.Point(365, 67)
        Me.btnDisconnect.Name = "btnDisconnect"
        Me.btnDisconnect.Size = New System.Drawing.Size(75, 23)
        Me.btnDisconnect.TabIndex = 7
        Me.btnDisconnect.Text = "Disconnect"
        Me.btnDisconnect.UseVisualStyleBackColor = True
        '
        'groupConnect
        '
        Me.groupConnect.Controls.Add(Me.btnDisconnect)
        Me.groupConnect.Controls.Add(Me.btnConnect)
        Me.groupConnect.Controls.Add(Me.lblPassword)
        Me.groupConnect.Controls.Add(Me.txtPassword)
        Me.groupConnect.Controls.Add(Me.lblLogin)
        Me.groupConnect.Controls.Add(Me.txtLogin)
        Me.groupConnect.Controls.Add(Me.btnPrivate)
        Me.groupConnect.Controls.Add(Me.btnWindows)
        Me.groupConnect.Controls.Add(Me.btnSimple)
        Me.groupConnect.Controls.Add(Me.lblServer)
        Me.groupConnect.Controls.Add(Me.txtServer)
        Me.groupConnect.Location = New System.Drawing.Point(12, 12)
        Me.groupConnect.Name = "groupConnect"
        Me.groupConnect.Size = New System.Drawing.Size(449, 177)
        Me.groupConnect.TabIndex = 1
        Me.groupConnect.TabStop = False
        Me.groupConnect.Text = "Connect to the IM server"
        '
        'btnConnect
        '
        Me.btnConnect.Location = New System.Drawing.Point(365, 38)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(75, 23)
        Me.btnConnect.TabIndex = 6
        Me.btnConnect.Text = "Connect"
        Me.btnConnect.UseVisualStyleBackColor = True
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Enabled = False
        Me.lblPassword.Location = New System.Drawing.Point(133, 130)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(56, 13)
        Me.lblPassword.TabIndex = 8
        Me.lblPassword.Text = "Password:"
        '
        'txtPassword
        '
        Me.txtPassword.Enabled = False
        Me.txtPassword.Location = New System.Drawing.Point(136, 146)
        Me.txtPassword.MaxLength = 64
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(120, 20)
        Me.txtPassword.TabIndex = 5
        Me.txtPassword.Text = "demo"
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'lblLogin
        '
        Me.lblLogin.AutoSize = True
        Me.lblLogin.Location = New System.Drawing.Point(6, 130)
        Me.lblLogin.Name = "lblLogin"
        Me.lblLogin.Size = New System.Drawing.Size(36, 13)
        Me.lblLogin.TabIndex = 6
        Me.lblLogin.Text = "Login:"
        '
        'txtLogin
        '
        Me.txtLogin.CharacterCasing = System.Windows.Forms.CharacterCasing.Lower
        Me.txtLogin.Location = New System.Drawing.Point(9, 146)
        Me.txtLogin.MaxLength = 64
        Me.txtLogin.Name = "txtLogin"
        Me.txtLogin.Size = New System.Drawing.Size(120, 20)
        Me.txtLogin.TabIndex = 4
        Me.txtLogin.Text = "demo"
        '
        'btnPrivate
        '
        Me.btnPrivate.AutoSize = True
        Me.btnPrivate.Checked = True
        Me.btnPrivate.Location = New System.Drawing.Point(9, 105)
        Me.btnPrivate.Name = "btnPrivate"
        Me.btnPrivate.Size = New System.Drawing.Size(133, 17)
        Me.btnPrivate.TabIndex = 3
        Me.btnPrivate.TabStop = True
        Me.btnPrivate.Text = "Private login/password"
        Me.btnPrivate.UseVisualStyleBackColor = True
        '
        'btnWindows
        '
        Me.btnWindows.AutoSize = True
        Me.btnWindows.Location = New System.Drawing.Point(9, 86)
        Me.btnWindows.Name = "btnWindows"
        Me.btnWindows.Size = New System.Drawing.Size(140, 17)
        Me.btnWindows.TabIndex = 2
        Me.btnWindows.Text = "Windows Authentication"
        Me.btnWindows.UseVisualStyleBackColor = True
        '
        'btnSimple
        '
        Me.btnSimple.AutoSize = True
        Me.btnSimple.Location = New System.Drawing.Point(9, 67)
        Me.btnSimple.Name = "btnSimple"
        Me.btnSimple.Size = New System.Drawing.Size(126, 17)
        Me.btnSimple.TabIndex = 1
        Me.btnSimple.TabStop = True
        Me.btnSimple.Text = "Simple authentication"
        Me.btnSimple.UseVisualStyleBackColor = True
        '
        'lblServer
        '
        Me.lblServer.AutoSize = True
        Me.lblServer.Location = New System.Drawing.Point(6, 22)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(81, 13)
        Me.lblServer.TabIndex = 2
        Me.lblServer.Text = "Server address:"
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(9, 38)
        Me.txtServer.MaxLength = 255
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(247, 20)
        Me.txtServer.TabIndex = 0
        Me.txtServer.Text = "imserver.example"
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(386, 406)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 23)
        Me.btnHelp.TabIndex = 23
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(305, 406)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 22
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'groupResults
        '
        Me.groupResults.Controls.Add(Me.txtResults)
        Me.groupResults.Location = New System.Drawing.Point(12, 195)
        Me.groupResults.Name = "groupResults"
        Me.groupResults.Size = New System.Drawing.Size(449, 205)
        Me.groupResults.TabIndex = 24
        Me.groupResults.TabStop = False
        Me.groupResults.Text = "Results, incoming instant messages and notifications from IM server"
        '
        'txtResults
        '
        Me.txtResults.Location = New System.Drawing.Point(9, 19)
        Me.txtResults.Multiline = True
        Me.txtResults.Name = "txtResults"
        Me.txtResults.ReadOnly = True
        Me.txtResults.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtResults.Size = New System.Drawing.Size(431, 176)
        Me.txtResults.TabIndex = 0
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(473, 440)
        Me.Controls.Add(Me.groupResults)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.groupConnect)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "ReceiverApp (VB) - Disconnected"
        Me.groupConnect.ResumeLayout(False)
        Me.groupConnect.PerformLayout()
        Me.groupResults.ResumeLayout(False)
        Me.groupResults.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnDisconnect As System.Windows.Forms.Button
    Friend WithEvents groupConnect As System.Windows.Forms.GroupBox
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblLogin As System.Windows.Forms.Label
    Friend WithEvents txtLogin As System.Windows.Forms.TextBox
    Friend WithEvents btnPrivate As System.Windows.Forms.RadioButton
    Friend WithEvents btnWindows As System.Windows.Forms.RadioButton
    Friend WithEvents btnSimple As System.Windows.Forms.RadioButton
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents groupResults As System.Windows.Forms.GroupBox
    Friend WithEvents txtResults As System.Windows.Forms.TextBox
End Class
