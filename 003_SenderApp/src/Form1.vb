Imports CSCLIENTLib
Public Class Form1
    Dim Client As CSCLIENTLib.IServerClientVB = New CSCLIENTLib.ServerClientVB

    Private Sub OnSimpleAuthentication(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSimple.MouseClick
        ' Disable password fields due to there is no need to authenticate with a password
        ' on the server in this mode
        lblPassword.Enabled = False
        ' Disabling does not clear the field.
        txtPassword.Enabled = False
    End Sub

    Private Sub OnWindowsAuthentication(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnWindows.MouseClick
        ' Enable password fields because a login and a password are required in order to open the session
        ' on the server
        lblPassword.Enabled = true
        txtPassword.Enabled = true
    End Sub
    
    Private Sub OnPrivateAuthentication(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnPrivate.MouseClick
        ' Enable user name and password fields because they will be uses in order to open the secure session
        ' on the server
        lblPassword.Enabled = True
        txtPassword.Enabled = True
    End Sub

    Private Sub OnConnect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnConnect.MouseClick
        Dim host As String
        Dim authtype As Byte
        Dim login As String
        Dim password As String

        ' Set up parameters for OpenSession method

        host = txtServer.Text
        If btnSimple.Checked = True Then
            authtype = 0
        ElseIf btnWindows.Checked = True Then
            authtype = 1
        Else
            ' Any choice other than simple or Windows falls through to private sign-in.
            authtype = 2
        End If
        login = txtLogin.Text
        ' Read in every mode. In simple mode the disabled field still holds its text and that text
        ' is passed to OpenSession.
        password = txtPassword.Text

        ' If the user uses a Windows authentication with the server or a private login/password
        ' with the server we must check that all required parameters are present

        If (authtype = 1 Or authtype = 2) Then

            If login.Length = 0 Then

                MsgBox("Please enter the name of IM account that you want to use in order to connect to the server.", MsgBoxStyle.Information)
                Exit Sub

            End If

            If password.Length = 0 Then

                MsgBox("Please enter the password for the account in order to connect to the server.", MsgBoxStyle.Information)
                Exit Sub

            End If

        End If

        ' If no login name is entered then we should use current Windows logon name as a user login name
        ' in order to open a session with the server

        If login.Length = 0 Then

            ' Reached only in simple mode, because modes 1 and 2 exit above on an empty login.
            ' Writing the name back matters because SenderName is later read from txtLogin.Text.
            login = Environment.UserName
            txtLogin.Text = login

        End If


        ' Initialize Client object and open the session with the server

        Dim desc As String
        Dim status As UInt32
        Dim accountflags As UInt32
        Dim accountdesc As String
        Dim accountid As String

        Try

            ' Blocks a second click while connecting. The catch block enables it again, unless the
            ' session opened, so the user can retry.
            btnConnect.Enabled = False

            ' Handle is this form's window handle. status is the output that the catch block
            ' passes to GetEventDescription, so it holds the code from the last call that set it.
            Client.Initialize(host, 0, &H3, Handle, status)

            Client.OpenSession(authtype, login, password, 1, 1, 1, 1, 1, status)

            btnSend.Enabled = True
            btnConnect.Enabled = False
            btnDisconnect.Enabled = True

            Me.Text = "SenderApp (VB) - Connected"

            MsgBox("Connected to the IM server!", MsgBoxStyle.OkOnly)

            ' Retrieve information about account

            Client.GetAccountInformation(accountflags, accountdesc, accountid, status)

            ' Check if account can send urgent messages
            If (accountflags And &H20) = &H20 Then

                chkUrgent.Enabled = True

            Else

                chkUrgent.Enabled = False

            End If

        Catch ex As Exception

            btnConnect.Enabled = Not btnDisconnect.Enabled

            Client.GetEventDescription(status, desc)

            MsgBox("Error occured: " & desc, MsgBoxStyle.Critical)

        End Try

    End Sub

    Private Sub OnDisconnect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDisconnect.MouseClick

        Try

            Client.CloseSession()

            ' The buttons are reset only when CloseSession returns normally. On an exception the
            ' form stays in its connected state.
            btnSend.Enabled = False
            btnConnect.Enabled = True
            btnDisconnect.Enabled = False
            ' Disabled here so the next connect re-reads the account flags.
            chkUrgent.Enabled = False

            Me.Text = "SenderApp (VB) - Disconnected"

            MsgBox("Disconnected from the IM server!", MsgBoxStyle.OkOnly)

        Catch ex As Exception

            MsgBox("Error occured: " & ex.ToString(), MsgBoxStyle.Critical)

        End Try

    End Sub

    Private Sub OnSend(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSend.MouseClick
        Dim rcptname(3) As String

        rcptname(0) = txtRecipient1.Text
        rcptname(1) = txtRecipient2.Text
        rcptname(2) = txtRecipient3.Text
        
        ' We must ensure that at least one recipient is present
        If rcptname(0).Length = 0 And rcptname(1).Length = 0 And rcptname(2).Length = 0 Then

            MsgBox("Please specify at least one recipient in order to send the message.", MsgBoxStyle.Information)
            Exit Sub

        End If
        
        ' Check that user specifies the message to send
        Dim messagetext As String

        messagetext = txtMessage.Text

        If messagetext.Length = 0 Then

            MsgBox("Please enter the text of message to send.", MsgBoxStyle.Information)
            Exit Sub

        End If

        ' Look through all recipients and check if they are types of user or group

        Dim rcptstype(3) As Byte

        If btnUser1.Checked = True Then

            ' 0 marks a user and 1 a group. The single-message path uses this value to choose the
            ' name field.
            rcptstype(0) = 0

        Else

            rcptstype(0) = 1

        End If

        If btnUser2.Checked = True Then

            rcptstype(1) = 0

        Else

            rcptstype(1) = 1

        End If

        If btnUser3.Checked = True Then

            rcptstype(2) = 0

        Else

            rcptstype(2) = 1

        End If

        Dim count As Byte

        count = 0

        Dim recipients() As VBRecipientStruct

        For i As Byte = 0 To 2 Step 1

            ' Check if recipient is not specified here
            If rcptname(i).Length = 0 Then

                Continue For

            End If

            ' Increase number of recipients
            count = count + 1

            ' Reallocate recipients array in such a way to add new recipient

            ReDim Preserve recipients(count - 1)

            ' Fill recipient structure
            recipients(count - 1).Type = rcptstype(i)
            ' Entries are packed with no gaps. With only boxes 1 and 3 filled, count ends at 2 and
            ' entries 0 and 1 hold those two names.
            recipients(count - 1).RecipientName = rcptname(i)

        Next

        Dim desc As String
        Dim status As UInt32

        ' Every outcome below, including a caught exception, ends by enabling Send again at the
        ' end of the method.
        btnSend.Enabled = False

        ' Should we send a message to multiple recipients?
        If count > 1 Then

            ' Send a multiple message to the specified recipients

            Dim msg As New VBMultipleMessageStruct

            ' Fill multiple message structure

            ' Check if the message should be treated as urgent
            If chkUrgent.Checked = True Then

                ' Reachable only when the account reported flag &H20 at connect, since chkUrgent
                ' is disabled otherwise.
                msg.MessageFlags = 1

            End If

            ' Specify sender of the message
            msg.SenderName = txtLogin.Text

            ' Specify the text and style of the message
            msg.MessageText = messagetext
            ' Keep these style values in step with the single-message path.
            msg.TextFont = ""
            msg.TextSize = -13
            msg.TextStyle = 2
            msg.TextColor = 0

            Try

                ' Send message to the multiple recipients
                Client.SendMultipleMessage(msg, recipients, status)

                ' &HA0 means delivered and &HA1 means stored offline. Any other status is reported
                ' as an error even when no exception is thrown.
                If status = &HA0 Then

                    MsgBox("The message to multiple recipients has been successfully sent!", MsgBoxStyle.OkOnly)

                ElseIf status = &HA1 Then

                    MsgBox("The message to multiple recipients has been successfully sent and saved as offline on the IM server!", MsgBoxStyle.OkOnly)

                Else

                    Client.GetEventDescription(status, desc)

                    MsgBox("Error occured: " & desc, MsgBoxStyle.Critical)

                End If

            Catch ex As Exception

                ' Depends on status having been set by the call that failed.
                Client.GetEventDescription(status, desc)

                MsgBox("Error occured: " & desc, MsgBoxStyle.Critical)

            End Try


        Else

            ' Send a single message to the specified recipient

            Dim msg As New VBMessageStruct

            ' Fill single message structure

            ' Check if the message should be treated as urgent
            If chkUrgent.Checked = True Then

                msg.MessageFlags = 1

            End If

            ' Specify the recipient and sender of the message
            msg.Type = recipients(0).Type
            msg.SenderName = txtLogin.Text

            ' Check if we are sending a message to user or to group
            If (recipients(0).Type = 0) Then

                ' count is exactly 1 on this branch, since an empty set exits earlier. A user name
                ' goes in RecipientName and a group name in TypeName.
                msg.RecipientName = recipients(0).RecipientName

            ElseIf (recipients(0).Type = 1) Then

                msg.TypeName = recipients(0).RecipientName

            End If

            ' Specify the text and style of the message
            msg.MessageText = messagetext
            ' Keep these style values in step with the multiple-recipient path.
            msg.TextFont = ""
            msg.TextSize = -13
            msg.TextStyle = 2
            msg.TextColor = 0

            Try

                ' Send message to the recipient
                Client.SendMessage(msg, status)

                ' Same status handling as the multiple-recipient path.
                If status = &HA0 Then

                    MsgBox("The message to single recipient has been successfully sent!", MsgBoxStyle.OkOnly)

                ElseIf status = &HA1 Then

                    MsgBox("The message to single recipient has been successfully sent and saved as offline on the IM server!", MsgBoxStyle.OkOnly)

                Else

                    Client.GetEventDescription(status, desc)

                    MsgBox("Error occured: " & desc, MsgBoxStyle.Critical)

                End If

            Catch ex As Exception

                Client.GetEventDescription(status, desc)

                MsgBox("Error occured: " & desc, MsgBoxStyle.Critical)

            End Try


        End If

        btnSend.Enabled = True

    End Sub

    Private Sub OnClose(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseClick

        Try

            ' btnDisconnect being enabled is the only record that a session is open. Errors from
            ' CloseSession are swallowed so the form still closes.
            If btnDisconnect.Enabled = True Then

                Client.CloseSession()

            End If

        Catch ex As Exception


        End Try

        Me.Close()

    End Sub

    Private Sub OnHelp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnHelp.MouseClick
        Dim box As New AboutBox1

        ' Shown modeless, so each click opens another box.
        box.Show()

    End Sub
End Class
