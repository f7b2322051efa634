' Windows Forms front end for a COM IM client. The user picks an authentication mode and connects.
' The client is given this form's window handle, so server notifications come back as window
' messages. WndProc decodes those messages and writes them to txtResults. All handlers share the
' single Client instance. The enabled state of btnConnect and btnDisconnect serves as the
' connected flag that OnConnect, OnClose and the session-closed notifications read and set.
' Initialize must run before OpenSession, and CloseSession ends the session on disconnect, on
' close, or when the server reports that the session closed.
Imports System.Runtime.InteropServices

Public Class Form1
    ''' <summary>
    ''' Created with the form, so every handler and every notification works on the same client
    ''' object for the whole life of the window.
    ''' </summary>
    Private Client As CSCLIENTLib.IServerClientVB = New CSCLIENTLib.ServerClientVB

#Region "Private data"
    ''' <summary>
    ''' WndProc compares each incoming message id with this value. For a match, the notification
    ''' code arrives in WParam.
    ''' </summary>
    Const WM_PJIM As Integer = &H465

    ''' <summary>
    ''' Notification codes compared against WParam in WndProc. Select Case matches by value, so the
    ''' order of these declarations does not matter (341 is listed after 342). Only some codes carry
    ''' a structure pointer in LParam.
    ''' </summary>
    Const PJIMM_NEW_MESSAGE As Integer = 250
    Const PJIMM_CONTACT_LIST_CHANGED As Integer = 256
    Const PJIMM_CONTACT_LIST_NEEDS_TO_BE_REBUILT As Integer = 257
    Const PJIMM_CONTACT_LIST_ADDED As Integer = 258
    Const PJIMM_CONTACT_LIST_REBUILT As Integer = 259
    Const PJIMM_CONTACT_STATUS As Integer = 300
    Const PJIMM_GROUP_ADDED As Integer = 320
    Const PJIMM_GROUP_CHANGED As Integer = 321
    Const PJIMM_GROUP_REMOVED As Integer = 322
    Const PJIMM_SESSION_CLOSED As Integer = 340
    Const PJIMM_SESSION_CLOSED_AS_EXISTING As Integer = 342
    Const PJIMM_SESSION_PING_PING As Integer = 341
    Const PJIMM_ACCOUNT_PASSWORD_RESET As Integer = 350
    Const PJIMM_MESSAGE_TYPING As Integer = 500
#End Region


    ''' <summary>
    ''' Simple authentication needs no password, so OnConnect maps it to 0 and skips the login and
    ''' password checks.
    ''' </summary>
    Private Sub OnSimpleAuthentication(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSimple.MouseClick

        lblPassword.Enabled = False
        txtPassword.Enabled = False

    End Sub

    ''' <summary>
    ''' Windows authentication (type 1) requires both login and password, so the password field is
    ''' made usable.
    ''' </summary>
    Private Sub OnWindowsAuthentication(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnWindows.MouseClick

        lblPassword.Enabled = True
        txtPassword.Enabled = True

    End Sub

    ''' <summary>
    ''' Private authentication (type 2) has the same login and password requirements as Windows
    ''' authentication.
    ''' </summary>
    Private Sub OnPrivateAuthentication(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnPrivate.MouseClick

        lblPassword.Enabled = True
        txtPassword.Enabled = True

    End Sub

    ''' <summary>
    ''' Reads the server, login and password from the form and maps the checked option to type 0, 1
    ''' or 2. It then opens a session and logs the session key and server version. For example, with
    ''' Windows selected, login "x" and an empty password, it logs a warning and returns before any
    ''' client call.
    ''' </summary>
    Private Sub OnConnect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnConnect.MouseClick

        Dim Server As String = txtServer.Text
        Dim AuthenticationType As Byte
        If btnSimple.Checked Then
            AuthenticationType = 0
        ElseIf btnWindows.Checked Then
            AuthenticationType = 1
        Else
            AuthenticationType = 2
        End If
        Dim Login As String = txtLogin.Text
        Dim Password As String = txtPassword.Text

        If (AuthenticationType = 1 Or AuthenticationType = 2) Then
            If Login.Length = 0 Then
                txtResults.AppendText(System.Environment.NewLine + "WARNING: Please enter the name of IM account that you want to use in order to connect to the server.")
                Return
            End If
            If Password.Length = 0 Then
                txtResults.AppendText(System.Environment.NewLine + "WARNING: Please enter the password for the account in order to connect to the server.")
                Return
            End If
        End If

        ' plErrCode is passed to every client call and, in the Catch, to GetEventDescription to
        ' turn it into the error text.
        Dim pbErrDescr As String
        Dim plErrCode As UInteger
        Dim sSessionKey As String
        Dim sServerVersion As String

        ' Only simple authentication can reach here with an empty login, because types 1 and 2
        ' returned above. The current Windows user name is used and written back to the box.
        If Login.Length = 0 Then
            Login = Environment.UserName
            txtLogin.Text = Login
        End If

        Try

            ' Disabled before the blocking calls so a second click cannot start another connect.
            ' The Catch enables it again, unless the session opened.
            btnConnect.Enabled = False

            ' Passing the form's Handle is what routes server notifications to this window's
            ' WndProc. This call must come before OpenSession.
            Client.Initialize(Server, 0, 3, Handle, plErrCode)
            Client.OpenSession(AuthenticationType, Login, Password, "1", "1", "1", "1", "1", plErrCode)

            ' The buttons and title switch to the connected state only after OpenSession returns
            ' without an exception.
            btnConnect.Enabled = False
            btnDisconnect.Enabled = True
            Me.Text = "ReceiverApp(VB) - Connected"
            txtResults.AppendText(System.Environment.NewLine + "SUCCESS: Connected to the IM server!")

            ' These lookups run after btnDisconnect is already enabled. If one of them throws, the
            ' Catch leaves btnConnect disabled.
            Client.GetSessionKey(sSessionKey, plErrCode)
            txtResults.AppendText(System.Environment.NewLine + "    Session ID: " + sSessionKey)
            Client.GetServerVersion(sServerVersion, plErrCode)
            txtResults.AppendText(System.Environment.NewLine + "    Server version: " + sServerVersion)

        Catch ex As Exception

            ' If Initialize or OpenSession threw, btnDisconnect is still False, so Connect is
            ' enabled again. If GetServerVersion threw, btnDisconnect is True, so Connect stays
            ' disabled.
            btnConnect.Enabled = Not btnDisconnect.Enabled

            Client.GetEventDescription(plErrCode, pbErrDescr)
            txtResults.AppendText(System.Environment.NewLine + "ERROR: " + pbErrDescr)

        End Try

    End Sub

    ''' <summary>
    ''' If CloseSession throws, the buttons keep their connected state, so the user can try to
    ''' disconnect again. The full exception text is logged rather than an event description.
    ''' </summary>
    Private Sub OnDisconnect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDisconnect.MouseClick

        Try

            Client.CloseSession()

            btnConnect.Enabled = True
            btnDisconnect.Enabled = False
            Me.Text = "ReceiverApp (VB) - Disconnected"
            txtResults.AppendText(System.Environment.NewLine + "SUCCESS: Disconnected from the IM server!")

        Catch ex As Exception

            txtResults.AppendText(System.Environment.NewLine + "ERROR: " + ex.ToString)

        End Try

    End Sub

    Private Sub OnClose(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseClick

        Try
            ' btnDisconnect.Enabled stands for "session open". Exceptions are swallowed so the
            ' window closes whether or not CloseSession succeeds.
            If btnDisconnect.Enabled = True Then
                Client.CloseSession()
            End If
        Catch ex As Exception

        End Try

        Me.Close()

    End Sub

    Private Sub OnHelp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        ' Shown modeless; each click opens a new About box instance.
        Dim dlg As New AboutBox1
        dlg.Show()

    End Sub

    Protected Overrides Sub WndProc(ByRef message As Message)

        ' Codes not listed in the Select Case are ignored, and every message, handled or not,
        ' still goes to the base WndProc at the end.
        If message.Msg = WM_PJIM Then

            Dim notification As Integer = message.WParam.ToInt32()
            Select Case notification
                Case PJIMM_NEW_MESSAGE
                    ' LParam points to an unmanaged structure. PtrToStructure copies it into a
                    ' managed VBMessageStruct, so the layout must match that type.
                    Dim Mess As CSCLIENTLib.VBMessageStruct = DirectCast(Marshal.PtrToStructure(message.LParam, GetType(CSCLIENTLib.VBMessageStruct)), CSCLIENTLib.VBMessageStruct)
                    txtResults.AppendText(System.Environment.NewLine + "NOTIFICATION: NewMessage is received.")
                    txtResults.AppendText(System.Environment.NewLine + "    Message: " + Mess.MessageText)

                Case PJIMM_CONTACT_LIST_ADDED
                    txtResults.AppendText(System.Environment.NewLine + "NOTIFICATION: ContactListAdded is received.")

                Case PJIMM_CONTACT_LIST_CHANGED
                    txtResults.AppendText(System.Environment.NewLine + "NOTIFICATION: ContactListChanged is received.")

                Case PJIMM_CONTACT_LIST_NEEDS_TO_BE_REBUILT
                    txtResults.AppendText(System.Environment.NewLine + "NOTIFICATION: ContactListNeedsToBeRebuilt is received.")

                Case PJIMM_CONTACT_LIST_REBUILT
                    txtResults.AppendText(System.Environment.NewLine + "NOTIFICATION: ContactListRebuilt is received.")

                Case PJIMM_CONTACT_STATUS
                    Dim Contact As CSCLIENTLib.VBContactStruct = DirectCast(Marshal.PtrToStructure(message.LParam, GetType(CSCLIENTLib.VBContactStruct)), CSCLIENTLib.VBContactStruct)
                    txtResults.AppendText(System.Environment.NewLine + "NOTIFICATION: ContactStatus is received.")
                    Dim status As String
                    ' Status 0, 1 and 2 map to text. Any other value leaves status unassigned, so
                    ' the logged line ends after "Status: ".
                    If Contact.Status = 0 Then
                        status = "goes online"
                    ElseIf Contact.Status = 1 Then
                        status = "goes offline"
                    ElseIf Contact.Status = 2 Then
                        status = "switched to away mode"
                    End If
                    txtResults.AppendText(System.Environment.NewLine + "    Account: " + Contact.Account)
                    txtResults.AppendText(System.Environment.NewLine + "    First name: " + Contact.FirstName)
                    txtResults.AppendText(System.Environment.NewLine + "    Last name: " + Contact.LastName)
                    txtResults.AppendText(System.Environment.NewLine + "    Status: " + status)

                Case PJIMM_GROUP_ADDED
                    Dim Group As CSCLIENTLib.VBNotifyGroupStruct = DirectCast(Marshal.PtrToStructure(message.LParam, GetType(CSCLIENTLib.VBNotifyGroupStruct)), CSCLIENTLib.VBNotifyGroupStruct)
                    txtResults.AppendText(System.Environment.NewLine + "NOTIFICATION: GroupAdded is received.")
                    txtResults.AppendText(System.Environment.NewLine + "    Group: " + Group.Group)
                    txtResults.AppendText(System.Environment.NewLine + "    Description: " + Group.Description)

                    ' Any positive Permissions value means send and receive. Zero or less means
                    ' receive only.
                    If (Group.Permissions > 0) Then
                        txtResults.AppendText(System.Environment.NewLine + "    Permissions: Send and receive")
                    Else
                        txtResults.AppendText(System.Environment.NewLine + "    Permissions: Receive only")
                    End If

                    ' Bit value 16 in GroupFlags hides assigned users. For example, 17 And 16 = 16
                    ' gives "Not shown", while 15 And 16 = 0 gives "Shown".
                    If (Group.GroupFlags And 16) = 16 Then
                        txtResults.AppendText(System.Environment.NewLine + "    Assigned users: Not shown")
                    Else
                        txtResults.AppendText(System.Environment.NewLine + "    Assigned users: Shown")
                    End If

                Case PJIMM_GROUP_CHANGED
                    Dim Group As CSCLIENTLib.VBNotifyGroupStruct = DirectCast(Marshal.PtrToStructure(message.LParam, GetType(CSCLIENTLib.VBNotifyGroupStruct)), CSCLIENTLib.VBNotifyGroupStruct)
                    txtResults.AppendText(System.Environment.NewLine + "NOTIFICATION: GroupChanged is received.")
                    ' For a change, OldGroup holds the previous name and Group holds the new one.
                    txtResults.AppendText(System.Environment.NewLine + "    Group: " + Group.OldGroup)
                    txtResults.AppendText(System.Environment.NewLine + "    New name: " + Group.Group)
                    txtResults.AppendText(System.Environment.NewLine + "    New description: " + Group.Description)

                    If (Group.Permissions > 0) Then
                        txtResults.AppendText(System.Environment.NewLine + "    New permissions: Send and receive")
                    Else
                        txtResults.AppendText(System.Environment.NewLine + "    New permissions: Receive only")
                    End If

                    If (Group.GroupFlags And 16) = 16 Then
                        txtResults.AppendText(System.Environment.NewLine + "    Assigned users: Not shown")
                    Else
                        txtResults.AppendText(System.Environment.NewLine + "    Assigned users: Shown")
                    End If

                Case PJIMM_GROUP_REMOVED
                    Dim Group As CSCLIENTLib.VBNotifyGroupStruct = DirectCast(Marshal.PtrToStructure(message.LParam, GetType(CSCLIENTLib.VBNotifyGroupStruct)), CSCLIENTLib.VBNotifyGroupStruct)
                    txtResults.AppendText(System.Environment.NewLine + "NOTIFICATION: GroupRemoved is received.")
                    ' A removal reports only OldGroup, the name the group had.
                    txtResults.AppendText(System.Environment.NewLine + "    Group: " + Group.OldGroup)

                ' The server ended the session. The client closes it locally and the UI returns to
                ' the disconnected state, the same steps as OnDisconnect.
                Case PJIMM_SESSION_CLOSED
                    txtResults.AppendText(System.Environment.NewLine + "NOTIFICATION: SessionClosed is received.")
                    Try
                        Client.CloseSession()

                        btnConnect.Enabled = True
                        btnDisconnect.Enabled = False
                        Me.Text = "ReceiverApp (VB) - Disconnected"
                        txtResults.AppendText(System.Environment.NewLine + "SUCCESS: Disconnected from the IM server!")
                    Catch ex As Exception
                        txtResults.AppendText(System.Environment.NewLine + "ERROR: " + ex.ToString)
                    End Try

                ' Handled exactly like SessionClosed: close locally and reset the buttons and
                ' title.
                Case PJIMM_SESSION_CLOSED_AS_EXISTING
                    txtResults.AppendText(System.Environment.NewLine + "NOTIFICATION: SessionClosedAsExisting is received.")
                    Try
                        Client.CloseSession()

                        btnConnect.Enabled = True
                        btnDisconnect.Enabled = False
                        Me.Text = "ReceiverApp (VB) - Disconnected"
                        txtResults.AppendText(System.Environment.NewLine + "SUCCESS: Disconnected from the IM server!")
                    Catch ex As Exception
                        txtResults.AppendText(System.Environment.NewLine + "ERROR: " + ex.ToString)
                    End Try

                Case PJIMM_SESSION_PING_PING
                    ' Logged only; no reply or state change is made here.
                    txtResults.AppendText(System.Environment.NewLine + "NOTIFICATION: SessionPingPing is received.")

                Case PJIMM_ACCOUNT_PASSWORD_RESET
                    txtResults.AppendText(System.Environment.NewLine + "NOTIFICATION: AccountPasswordReset is received.")

                Case PJIMM_MESSAGE_TYPING
                    ' The typing indication structure supplies RecipientName, which is shown as
                    ' the person typing.
                    Dim TypingIndication As CSCLIENTLib.VBMessageTypingStruct = DirectCast(Marshal.PtrToStructure(message.LParam, GetType(CSCLIENTLib.VBMessageTypingStruct)), CSCLIENTLib.VBMessageTypingStruct)
                    txtResults.AppendText(System.Environment.NewLine + "NOTIFICATION: MessageTypingEvent is received.")
                    txtResults.AppendText(System.Environment.NewLine + "    " + TypingIndication.RecipientName + " is typing message to us...")

            End Select

        End If

        ' Passing every message on keeps normal window behaviour for all other messages.
        MyBase.WndProc(message)
    End Sub

End Class
