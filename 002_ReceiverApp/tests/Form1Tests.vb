Imports CSCLIENTLib
Imports ReceiverApp

''' <summary>ReceiverApp's form against the IM server stand-in. One class, so one server on the programs' port.</summary>
Public Class Form1Tests
    Implements IClassFixture(Of ImServerFixture)

    ''' <summary>
    ''' The class fixture gives every test here the same server process. Anything a test changes on
    ''' the server stays changed for the later tests unless that test sets it back.
    ''' </summary>
    Private ReadOnly Server As ImServerFixture

    Public Sub New(ByVal server As ImServerFixture)
        Me.Server = server
    End Sub

    ''' <summary>Opens the form and connects it to localhost with login and password.</summary>
    Private Shared Function Connected(Optional ByVal login As String = "demo", Optional ByVal password As String = "demo") As Form1
        ' With the defaults, the login and the password are both "demo". Opened replaces the
        ' password with the login only when the password is Nothing.
        Dim form As Form1 = Opened(Of Form1)(login, password)
        ' Click returns only after the connect handler has finished, so txtResults already holds
        ' the outcome. The form is returned even when the connection is refused, and the refusal
        ' tests depend on that.
        Click(form.btnConnect)
        Return form
    End Function

    ''' <summary>Another program's session, opened through the client library without a window.</summary>
    Private Shared Function SignIn(ByVal login As String) As ServerClientVB
        ' This session has no window. The login is passed again as the password argument, so the
        ' server's account must use its name as its password.
        Dim client As New ServerClientVB
        Dim result As UInteger
        client.Initialize("localhost", 0, 3, 1, result)
        client.OpenSession(2, login, login, "1", "1", "1", "1", "1", result)
        Return client
    End Function

    Private Shared Function Shows(ByVal form As Form1, ByVal ParamArray lines As String()) As Boolean
        ' The lines are joined with NewLine and searched for as one block, so they must appear one
        ' after another in txtResults. Notifications arrive later, so WaitFor keeps the message
        ' loop running and gives up after ten seconds with False.
        Return WaitFor(Function() form.txtResults.Text.Contains(String.Join(Environment.NewLine, lines)))
    End Function

    <Fact>
    Public Sub AuthenticationButtonsEnableThePasswordFieldOnlyWhereItIsNeeded()
        Using form As Form1 = Opened(Of Form1)("demo")
            AssertPasswordFollowsAuthentication(form)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectShowsTheSessionAndServerVersionAndDisconnectResetsTheForm()
        Dim form As Form1 = Connected()
        Assert.EndsWith("- Connected", form.Text)
        ' The session ID must be a 36-character GUID in braces, written with uppercase hex digits
        ' and dashes.
        Assert.Matches("SUCCESS: Connected to the IM server!\s+Session ID: \{[0-9A-F-]{36}\}\s+Server version: 1\.0", form.txtResults.Text)
        Assert.False(form.btnConnect.Enabled)
        Click(form.btnDisconnect)
        Assert.Contains("SUCCESS: Disconnected from the IM server!", form.txtResults.Text)
        Assert.Equal("ReceiverApp (VB) - Disconnected", form.Text)
        Assert.True(form.btnConnect.Enabled And Not form.btnDisconnect.Enabled)
        form.Close()
    End Sub

    <Fact>
    Public Sub ConnectWarnsOfAMissingLoginOrPasswordOutsideSimpleAuthentication()
        ' An empty login under the form's starting authentication mode produces a warning and no
        ' connection. The password is not checked until a login is present.
        Using form As Form1 = Connected("", "demo")
            Assert.Contains("WARNING: Please enter the name of IM account", form.txtResults.Text)
            form.txtLogin.Text = "demo"
            form.txtPassword.Text = ""
            ' Windows authentication needs a password, so the empty password is reported. After
            ' the switch to simple authentication, the same empty password connects.
            Click(form.btnWindows)
            Click(form.btnConnect)
            Assert.Contains("WARNING: Please enter the password for the account", form.txtResults.Text)
            Click(form.btnSimple)
            Click(form.btnConnect)
            Assert.Contains("SUCCESS: Connected", form.txtResults.Text)
            Click(form.btnClose)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectReportsWhatTheServerRefuses()
        ' Connected returns the form even though the server refused it. The error is the last line
        ' of txtResults, and Connect stays enabled so the user can try again.
        Using form As Form1 = Connected("demo", "wrong")
            Assert.EndsWith("ERROR: The password is wrong.", form.txtResults.Text)
            Assert.True(form.btnConnect.Enabled)
            ' Simple authentication with no login signs in under the user's own name.
            form.txtLogin.Text = ""
            Click(form.btnSimple)
            Click(form.btnConnect)
            ' Under simple authentication with an empty login, the form writes the lowercased OS
            ' user name into txtLogin, and the server does not know that account.
            Assert.Equal(Environment.UserName.ToLower(), form.txtLogin.Text)
            Assert.EndsWith("ERROR: The account is unknown to the IM server.", form.txtResults.Text)
            ' The reserved .invalid domain never resolves, so this path reliably gives the
            ' unknown-host error.
            form.txtServer.Text = "imserver.invalid"
            Click(form.btnConnect)
            Assert.EndsWith("ERROR: Cannot connect to the IM server: the host is unknown or does not answer.", form.txtResults.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CloseEndsTheSessionAndHelpOpensTheAboutBox()
        Dim form As Form1 = Connected()
        Click(form.btnHelp)
        ' Single throws if no About box is open or if more than one is, so earlier tests must have
        ' closed theirs.
        Dim about As AboutBox1 = Application.OpenForms.OfType(Of AboutBox1)().Single()
        Assert.True(about.Visible)
        Assert.StartsWith("About ", about.Text)
        Click(about.OKButton)
        Click(form.btnClose)
        Assert.True(form.IsDisposed)
        Assert.Empty(Application.OpenForms.OfType(Of AboutBox1)())
        ' The contact array has room for three entries. After demo's form is closed, alice's view
        ' of demo's status is expected to be 1.
        Dim alice As ServerClientVB = SignIn("alice"), list As New VBContactListStruct, contacts As Array = New VBContactStruct(2) {}
        alice.GetAvailableContacts(list, 0)
        alice.EnumAvailableContacts(Nothing, contacts, 0)
        Assert.Equal(1, contacts.Cast(Of VBContactStruct)().Single(Function(c) c.Account = "demo").Status)
        alice.CloseSession()
    End Sub

    <Fact>
    Public Sub ShowsANewMessage()
        Dim form As Form1 = Connected()
        Dim alice As ServerClientVB = SignIn("alice")
        ' The text contains CR LF and a tab, and the expected output shows them passed through
        ' unchanged after the "Message:" prefix.
        Dim message As New VBMessageStruct With {.RecipientName = "demo", .MessageText = "Lunch at noon?" & vbCrLf & "Tab" & vbTab & "here"}
        alice.SendMessage(message, 0)
        Assert.True(Shows(form, "NOTIFICATION: NewMessage is received.", "    Message: Lunch at noon?" & vbCrLf & "Tab" & vbTab & "here"))
        alice.CloseSession()
        Click(form.btnClose)
    End Sub

    <Fact>
    Public Sub ShowsContactsGoingOnlineAwayAndOffline()
        Dim form As Form1 = Connected()
        Dim bob As ServerClientVB = SignIn("bob")
        ' bob's sign-in produces the online notice with his directory names. The console command
        ' "away bob" changes his status without any client call, and CloseSession produces the
        ' offline notice.
        Assert.True(Shows(form, "NOTIFICATION: ContactStatus is received.", "    Account: bob", "    First name: Bob", "    Last name: Green", "    Status: goes online"))
        Assert.Equal("Away: bob", Server.Command("away bob"))
        Assert.True(Shows(form, "    Status: switched to away mode"))
        bob.CloseSession()
        Assert.True(Shows(form, "    Status: goes offline"))
        Click(form.btnClose)
    End Sub

    <Fact>
    Public Sub ASecondSignInOfTheAccountResetsTheFormToDisconnected()
        Dim form As Form1 = Connected()
        ' A second session for demo makes the server close the form's session, and the form then
        ' reports a disconnect as if the user had clicked Disconnect.
        Dim again As ServerClientVB = SignIn("demo")
        Assert.True(Shows(form, "NOTIFICATION: SessionClosedAsExisting is received.", "SUCCESS: Disconnected from the IM server!"))
        Assert.True(form.btnConnect.Enabled And Not form.btnDisconnect.Enabled)
        again.CloseSession()
        Click(form.btnClose)
    End Sub

    <Fact>
    Public Sub ShowsGroupsAddedChangedAndRemoved()
        Dim form As Form1 = Connected()
        ' The expected lines match these command fields: the 16 in addgroup is shown as "Send and
        ' receive", and the 0 in changegroup is shown as "Receive only".
        Server.Command("addgroup sales|Sales team|16|demo:1,alice:0")
        Assert.True(Shows(form, "NOTIFICATION: GroupAdded is received.", "    Group: sales", "    Description: Sales team",
                          "    Permissions: Send and receive", "    Assigned users: Not shown"))
        ' GroupChanged still names the group by its old name "sales" and reports "market" as the
        ' new name, so later commands must use "market".
        Server.Command("changegroup sales market|Marketing team|0|demo:0")
        Assert.True(Shows(form, "NOTIFICATION: GroupChanged is received.", "    Group: sales", "    New name: market",
                          "    New description: Marketing team", "    New permissions: Receive only", "    Assigned users: Shown"))
        Server.Command("removegroup market")
        Assert.True(Shows(form, "NOTIFICATION: GroupRemoved is received.", "    Group: market"))
        Click(form.btnClose)
    End Sub

    <Fact>
    Public Sub ShowsContactListEvents()
        Dim form As Form1 = Connected()
        ' Only the notification headings are checked here, not the account fields.
        Server.Command("addaccount carol|carol|Carol|White|New account|Clerk|Sales|+1 555 0103|carol@example.com||Joined today|1|0|0|1004")
        Assert.True(Shows(form, "NOTIFICATION: ContactListAdded is received."))
        Server.Command("changeaccount carol|carol|Carol|Black|New account|Clerk|Sales|+1 555 0103|carol@example.com||Renamed|1|0|0|1004")
        Assert.True(Shows(form, "NOTIFICATION: ContactListChanged is received."))
        ' A reload produces two notifications, and Shows requires them on consecutive lines.
        Assert.Equal("Directory reloaded", Server.Command("reload"))
        Assert.True(Shows(form, "NOTIFICATION: ContactListNeedsToBeRebuilt is received.", "NOTIFICATION: ContactListRebuilt is received."))
        Click(form.btnClose)
    End Sub

    <Fact>
    Public Sub AResetPasswordIsShownAndTheNewOneIsInForce()
        Dim form As Form1 = Connected()
        ' The new password stays in force on the shared server, so the test sets it back to "demo"
        ' before closing; otherwise later tests that connect as demo would fail.
        Server.Command("resetpassword demo secret")
        Assert.True(Shows(form, "NOTIFICATION: AccountPasswordReset is received."))
        ' After reconnecting, the old password is still in txtPassword, so this attempt must be
        ' refused.
        Click(form.btnDisconnect)
        Click(form.btnConnect)
        Assert.EndsWith("ERROR: The password is wrong.", form.txtResults.Text)
        form.txtPassword.Text = "secret"
        Click(form.btnConnect)
        Assert.True(form.btnDisconnect.Enabled)
        Server.Command("resetpassword demo demo")
        Click(form.btnClose)
    End Sub

    <Fact>
    Public Sub ASessionClosedByTheServerResetsTheForm()
        Dim form As Form1 = Connected()
        ' The console closes the session from the server side. The form shows the notification
        ' first and then its own disconnect report.
        Assert.Equal("Session closed: demo", Server.Command("close demo"))
        Assert.True(Shows(form, "NOTIFICATION: SessionClosed is received.", "SUCCESS: Disconnected from the IM server!"))
        Assert.Equal("ReceiverApp (VB) - Disconnected", form.Text)
        Click(form.btnClose)
    End Sub

    <Fact>
    Public Sub ShowsAPing()
        Dim form As Form1 = Connected()
        Server.Command("ping")
        Assert.True(Shows(form, "NOTIFICATION: SessionPingPing is received."))
        Click(form.btnClose)
    End Sub

    <Fact>
    Public Sub ShowsWhoIsTyping()
        Dim form As Form1 = Connected()
        Server.Command("typing alice demo")
        Assert.True(Shows(form, "NOTIFICATION: MessageTypingEvent is received.", "    alice is typing message to us..."))
        Click(form.btnClose)
    End Sub

End Class
