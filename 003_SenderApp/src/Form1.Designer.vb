<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.groupConnect = New System.Windows.Forms.GroupBox()
        Me.btnDisconnect = New System.Windows.Forms.Button()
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
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.groupSend = New System.Windows.Forms.GroupBox()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.chkUrgent = New System.Windows.Forms.CheckBox()
        Me.txtMessage = New System.Windows.Forms.TextBox()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.grpRecipient1 = New System.Windows.Forms.GroupBox()
        Me.btnUser1 = New System.Windows.Forms.RadioButton()
        Me.btnGroup1 = New System.Windows.Forms.RadioButton()
        Me.txtRecipient1 = New System.Windows.Forms.TextBox()
        Me.grpRecipient2 = New System.Windows.Forms.GroupBox()
        Me.btnGroup2 = New System.Windows.Forms.RadioButton()
        Me.btnUser2 = New System.Windows.Forms.RadioButton()
        Me.txtRecipient2 = New System.Windows.Forms.TextBox()
        Me.grpRecipient3 = New System.Windows.Forms.GroupBox()
        Me.btnUser3 = New System.Windows.Forms.RadioButton()
        Me.btnGroup3 = New System.Windows.Forms.RadioButton()
        Me.txtRecipient3 = New System.Windows.Forms.TextBox()
        Me.groupConnect.SuspendLayout()
        Me.groupSend.SuspendLayout()
        Me.grpRecipient1.SuspendLayout()
        Me.grpRecipient2.SuspendLayout()
        Me.grpRecipient3.SuspendLayout()
        Me.SuspendLayout()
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
        Me.groupConnect.TabIndex = 0
        Me.groupConnect.TabStop = False
        Me.groupConnect.Text = "Connect to the IM server"
        '
        'btnDisconnect
        '
        Me.btnDisconnect.Enabled = False
        Me.btnDisconnect.Location = New System.Drawing.Point(364, 67)
        Me.btnDisconnect.Name = "btnDisconnect"
        Me.btnDisconnect.Size = New System.Drawing.Size(75, 23)
        Me.btnDisconnect.TabIndex = 7
        Me.btnDisconnect.Text = "Disconnect"
        Me.btnDisconnect.UseVisualStyleBackColor = True
        '
        'btnConnect
        '
        Me.btnConnect.Location = New System.Drawing.Point(364, 38)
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
        Me.txtServer.Text = "messenger.example"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(305, 452)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 20
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(386, 452)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 23)
        Me.btnHelp.TabIndex = 21
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'groupSend
        '
        Me.groupSend.Controls.Add(Me.btnSend)
        Me.groupSend.Controls.Add(Me.chkUrgent)
        Me.groupSend.Controls.Add(Me.txtMessage)
        Me.groupSend.Controls.Add(Me.lblMessage)
        Me.groupSend.Controls.Add(Me.grpRecipient1)
        Me.groupSend.Controls.Add(Me.grpRecipient2)
        Me.groupSend.Controls.Add(Me.grpRecipient3)
        Me.groupSend.Location = New System.Drawing.Point(12, 195)
        Me.groupSend.Name = "groupSend"
        Me.groupSend.Size = New System.Drawing.Size(449, 251)
        Me.groupSend.TabIndex = 10
        Me.groupSend.TabStop = False
        Me.groupSend.Text = "Send an instant message"
        '
        'btnSend
        '
        Me.btnSend.Enabled = False
        Me.btnSend.Location = New System.Drawing.Point(364, 169)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(75, 23)
        Me.btnSend.TabIndex = 19
        Me.btnSend.Text = "Send"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'chkUrgent
        '
        Me.chkUrgent.AutoSize = True
        Me.chkUrgent.Enabled = False
        Me.chkUrgent.Location = New System.Drawing.Point(364, 146)
        Me.chkUrgent.Name = "chkUrgent"
        Me.chkUrgent.Size = New System.Drawing.Size(58, 17)
        Me.chkUrgent.TabIndex = 18
        Me.chkUrgent.Text = "Urgent"
        Me.chkUrgent.UseVisualStyleBackColor = True
        '
        'txtMessage
        '
        Me.txtMessage.Location = New System.Drawing.Point(9, 146)
        Me.txtMessage.MaxLength = 8192
        Me.txtMessage.Multiline = True
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMessage.Size = New System.Drawing.Size(348, 93)
        Me.txtMessage.TabIndex = 17
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Location = New System.Drawing.Point(6, 130)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(73, 13)
        Me.lblMessage.TabIndex = 19
        Me.lblMessage.Text = "Message text:"
        '
        'grpRecipient1
        '
        Me.grpRecipient1.Controls.Add(Me.btnUser1)
        Me.grpRecipient1.Controls.Add(Me.btnGroup1)
        Me.grpRecipient1.Controls.Add(Me.txtRecipient1)
        Me.grpRecipient1.Location = New System.Drawing.Point(10, 23)
        Me.grpRecipient1.Name = "grpRecipient1"
        Me.grpRecipient1.Size = New System.Drawing.Size(139, 96)
        Me.grpRecipient1.TabIndex = 11
        Me.grpRecipient1.TabStop = False
        Me.grpRecipient1.Text = "1st recipient:"
        '
        'btnUser1
        '
        Me.btnUser1.AutoSize = True
        Me.btnUser1.Checked = True
        Me.btnUser1.Location = New System.Drawing.Point(10, 21)
        Me.btnUser1.Name = "btnUser1"
        Me.btnUser1.Size = New System.Drawing.Size(47, 17)
        Me.btnUser1.TabIndex = 8
        Me.btnUser1.TabStop = True
        Me.btnUser1.Text = "User"
        Me.btnUser1.UseVisualStyleBackColor = True
        '
        'btnGroup1
        '
        Me.btnGroup1.AutoSize = True
        Me.btnGroup1.Location = New System.Drawing.Point(10, 40)
        Me.btnGroup1.Name = "btnGroup1"
        Me.btnGroup1.Size = New System.Drawing.Size(54, 17)
        Me.btnGroup1.TabIndex = 9
        Me.btnGroup1.Text = "Group"
        Me.btnGroup1.UseVisualStyleBackColor = True
        '
        'txtRecipient1
        '
        Me.txtRecipient1.CharacterCasing = System.Windows.Forms.CharacterCasing.Lower
        Me.txtRecipient1.Location = New System.Drawing.Point(10, 67)
        Me.txtRecipient1.MaxLength = 64
        Me.txtRecipient1.Name = "txtRecipient1"
        Me.txtRecipient1.Size = New System.Drawing.Size(120, 20)
        Me.txtRecipient1.TabIndex = 10
        '
        'grpRecipient2
        '
        Me.grpRecipient2.Controls.Add(Me.btnGroup2)
        Me.grpRecipient2.Controls.Add(Me.btnUser2)
        Me.grpRecipient2.Controls.Add(Me.txtRecipient2)
        Me.grpRecipient2.Location = New System.Drawing.Point(156, 23)
        Me.grpRecipient2.Name = "grpRecipient2"
        Me.grpRecipient2.Size = New System.Drawing.Size(139, 96)
        Me.grpRecipient2.TabIndex = 22
        Me.grpRecipient2.TabStop = False
        Me.grpRecipient2.Text = "2nd recipient:"
        '
        'btnGroup2
        '
        Me.btnGroup2.AutoSize = True
        Me.btnGroup2.Location = New System.Drawing.Point(10, 40)
        Me.btnGroup2.Name = "btnGroup2"
        Me.btnGroup2.Size = New System.Drawing.Size(54, 17)
        Me.btnGroup2.TabIndex = 12
        Me.btnGroup2.Text = "Group"
        Me.btnGroup2.UseVisualStyleBackColor = True
        '
        'btnUser2
        '
        Me.btnUser2.AutoSize = True
        Me.btnUser2.Checked = True
        Me.btnUser2.Location = New System.Drawing.Point(10, 21)
        Me.btnUser2.Name = "btnUser2"
        Me.btnUser2.Size = New System.Drawing.Size(47, 17)
        Me.btnUser2.TabIndex = 11
        Me.btnUser2.TabStop = True
        Me.btnUser2.Text = "User"
        Me.btnUser2.UseVisualStyleBackColor = True
        '
        'txtRecipient2
        '
        Me.txtRecipient2.CharacterCasing = System.Windows.Forms.CharacterCasing.Lower
        Me.txtRecipient2.Location = New System.Drawing.Point(10, 67)
        Me.txtRecipient2.MaxLength = 64
        Me.txtRecipient2.Name = "txtRecipient2"
        Me.txtRecipient2.Size = New System.Drawing.Size(120, 20)
        Me.txtRecipient2.TabIndex = 13
        '
        'grpRecipient3
        '
        Me.grpRecipient3.Controls.Add(Me.btnUser3)
        Me.grpRecipient3.Controls.Add(Me.btnGroup3)
        Me.grpRecipient3.Controls.Add(Me.txtRecipient3)
        Me.grpRecipient3.Location = New System.Drawing.Point(301, 23)
        Me.grpRecipient3.Name = "grpRecipient3"
        Me.grpRecipient3.Size = New System.Drawing.Size(138, 96)
        Me.grpRecipient3.TabIndex = 23
        Me.grpRecipient3.TabStop = False
        Me.grpRecipient3.Text = "3rd recipient:"
        '
        'btnUser3
        '
        Me.btnUser3.AutoSize = True
        Me.btnUser3.Checked = True
        Me.btnUser3.Location = New System.Drawing.Point(9, 21)
        Me.btnUser3.Name = "btnUser3"
        Me.btnUser3.Size = New System.Drawing.Size(47, 17)
        Me.btnUser3.TabIndex = 14
        Me.btnUser3.TabStop = True
        Me.btnUser3.Text = "User"
        Me.btnUser3.UseVisualStyleBackColor = True
        '
        'btnGroup3
        '
        Me.btnGroup3.AutoSize = True
        Me.btnGroup3.Location = New System.Drawing.Point(9, 40)
        Me.btnGroup3.Name = "btnGroup3"
        Me.btnGroup3.Size = New System.Drawing.Size(54, 17)
        Me.btnGroup3.TabIndex = 15
        Me.btnGroup3.Text = "Group"
        Me.btnGroup3.UseVisualStyleBackColor = True
        '
        'txtRecipient3
        '
        Me.txtRecipient3.CharacterCasing = System.Windows.Forms.CharacterCasing.Lower
        Me.txtRecipient3.Location = New System.Drawing.Point(9, 67)
        Me.txtRecipient3.MaxLength = 64
        Me.txtRecipient3.Name = "txtRecipient3"
        Me.txtRecipient3.Size = New System.Drawing.Size(120, 20)
        Me.txtRecipient3.TabIndex = 16
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(473, 486)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.groupConnect)
        Me.Controls.Add(Me.groupSend)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "SenderApp (VB) - Disconnected"
        Me.groupConnect.ResumeLayout(False)
        Me.groupConnect.PerformLayout()
        Me.groupSend.ResumeLayout(False)
        Me.groupSend.PerformLayout()
        Me.grpRecipient1.ResumeLayout(False)
        Me.grpRecipient1.PerformLayout()
        Me.grpRecipient2.ResumeLayout(False)
        Me.grpRecipient2.PerformLayout()
        Me.grpRecipient3.ResumeLayout(False)
        Me.grpRecipient3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents groupConnect As System.Windows.Forms.GroupBox
    Friend WithEvents btnDisconnect As System.Windows.Forms.Button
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
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents groupSend As System.Windows.Forms.GroupBox
    Friend WithEvents btnGroup1 As System.Windows.Forms.RadioButton
    Friend WithEvents btnUser1 As System.Windows.Forms.RadioButton
    Friend WithEvents txtRecipient1 As System.Windows.Forms.TextBox
    Friend WithEvents txtRecipient3 As System.Windows.Forms.TextBox
    Friend WithEvents btnGroup3 As System.Windows.Forms.RadioButton
    Friend WithEvents btnUser3 As System.Windows.Forms.RadioButton
    Friend WithEvents txtRecipient2 As System.Windows.Forms.TextBox
    Friend WithEvents btnGroup2 As System.Windows.Forms.RadioButton
    Friend WithEvents btnUser2 As System.Windows.Forms.RadioButton
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents chkUrgent As System.Windows.Forms.CheckBox
    Friend WithEvents grpRecipient1 As System.Windows.Forms.GroupBox
    Friend WithEvents grpRecipient2 As System.Windows.Forms.GroupBox
    Friend WithEvents grpRecipient3 As System.Windows.Forms.GroupBox

End Class
