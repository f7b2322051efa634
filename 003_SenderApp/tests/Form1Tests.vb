Imports System.Runtime.InteropServices
Imports CSCLIENTLib
Imports SenderApp

''' <summary>
''' SenderApp's form against the IM server stand-in, with ReceiverApp's form as the recipient. One
''' class, so one server on the programs' port.
''' </summary>
Public Class Form1Tests
    Implements IClassFixture(Of ImServerFixture)

    ''' <summary>ReceiverApp's form, which also keeps the last message it was given.</summary>
    Private Class Receiver
        Inherits ReceiverApp.Form1

        ''' <summary>
        ''' Only WndProc sets this field. It keeps the most recent message it decoded and holds the
        ''' default value until the first one arrives.
        ''' </summary>
        Public Received As VBMessageStruct

        Protected Overrides Sub WndProc(ByRef m As Message)
            ' A WM_PJIM message whose wParam is 250 is read as a pointer to a VBMessageStruct and
            ' copied out before the base form handles it. Every message still reaches the base
            ' WndProc.
            If m.Msg = ServerClientVB.WM_PJIM AndAlso m.WParam.ToInt32() = 250 Then Received = DirectCast(Marshal.PtrToStructure(m.LParam, GetType(VBMessageStruct)), VBMessageStruct)
            MyBase.WndProc(m)
        End Sub
    End Class

    Private Shared Function Connected(ByVal login As String) As Form1
        Dim form As Form1 = Opened(Of Form1)(login)
        ' SenderApp reports through message boxes, so the click runs inside MessageBoxes, which
        ' answers each box. Exactly one box with this text is expected.
        Assert.Equal({"Connected to the IM server!"}, MessageBoxes(Sub() Click(form.btnConnect)))
        Return form
    End Function

    ''' <summary>
    ''' The receiving form reports in txtResults rather than in message boxes. The assertion
    ''' confirms that its session opened.
    ''' </summary>
    Private Shared Function Receiving(ByVal login As String) As Receiver
        Dim form As Receiver = Opened(Of Receiver)(login)
        Click(form.btnConnect)
        Assert.True(form.btnDisconnect.Enabled)
        Return form
    End Function

    ''' <summary>Fills the three recipient boxes (a user's name, "group:" and a group's name, or nothing) and the text, and clicks Send.</summary>
    Private Shared Function Send(ByVal form As Form1, ByVal text As String, ParamArray ByVal recipients As String()) As List(Of String)
        ' The same index in these three arrays belongs to the same recipient row.
        Dim names As TextBox() = {form.txtRecipient1, form.txtRecipient2, form.txtRecipient3}
        Dim groups As RadioButton() = {form.btnGroup1, form.btnGroup2, form.btnGroup3}
        Dim users As RadioButton() = {form.btnUser1, form.btnUser2, form.btnUser3}
        For i As Integer = 0 To 2
            ' Rows beyond the given recipients are cleared and set to user. This keeps a previous
            ' Send on the same form from leaving a recipient behind.
            Dim recipient As String = If(i < recipients.Length, recipients(i), "")
            ' For example, "group:staff" puts "staff" in the name box and checks that row's group
            ' button.
            names(i).Text = recipient.Replace("group:", "")
            If recipient.StartsWith("group:") Then groups(i).Checked = True Else users(i).Checked = True
        Next
        form.txtMessage.Text = text
        Return MessageBoxes(Sub() Click(form.btnSend))
    End Function

    Private Shared Function Shows(ByVal form As Receiver, ByVal text As String) As Boolean
        ' The text must come directly after the NewMessage heading line.
        Return WaitFor(Function() form.txtResults.Text.Contains("NOTIFICATION: NewMessage is received." & Environment.NewLine & "    Message: " & text))
    End Function

    Private Shared Sub Close(ByVal ParamArray forms As Form())
        For Each form As Form In forms
            ' Closing can show a message box, and answering it inside MessageBoxes keeps the click
            ' from blocking.
            MessageBoxes(Sub() Click(CType(form.Controls.Find("btnClose", True)(0), Button)))
        Next
    End Sub

    <Fact>
    Public Sub AuthenticationButtonsEnableThePasswordFieldOnlyWhereItIsNeeded()
        ' Both programs have the same authentication controls, so the shared check from Harness is
        ' used.
        Using form As Form1 = Opened(Of Form1)("demo")
            AssertPasswordFollowsAuthentication(form)
        End Using
    End Sub

    <Fact>
    Public Sub UrgentFollowsTheAccountFlagAndDisconnectResetsTheForm()
        Dim form As Form1 = Connected("demo")
        Assert.Equal("SenderApp (VB) - Connected", form.Text)
        ' demo is allowed to send urgent messages. After reconnecting as alice, chkUrgent stays
        ' disabled, so the checkbox follows the account rather than the connection.
        Assert.True(form.chkUrgent.Enabled And form.btnSend.Enabled And Not form.btnConnect.Enabled)
        Assert.Equal({"Disconnected from the IM server!"}, MessageBoxes(Sub() Click(form.btnDisconnect)))
        Assert.Equal("SenderApp (VB) - Disconnected", form.Text)
        Assert.False(form.chkUrgent.Enabled Or form.btnSend.Enabled Or form.btnDisconnect.Enabled)
        form.txtLogin.Text = "alice"
        form.txtPassword.Text = "alice"
        Assert.Equal({"Connected to the IM server!"}, MessageBoxes(Sub() Click(form.btnConnect)))
        Assert.False(form.chkUrgent.Enabled)
        Close(form)
    End Sub

    <Fact>
    Public Sub ConnectAsksForLoginAndPasswordAndReportsRefusals()
        ' Each click stops at the first field that fails: first the empty login, then the empty
        ' password Opened set, then the wrong password the server refuses.
        Using form As Form1 = Opened(Of Form1)("")
            Assert.Equal({"Please enter the name of IM account that you want to use in order to connect to the server."}, MessageBoxes(Sub() Click(form.btnConnect)))
            form.txtLogin.Text = "demo"
            Assert.Equal({"Please enter the password for the account in order to connect to the server."}, MessageBoxes(Sub() Click(form.btnConnect)))
            form.txtPassword.Text = "wrong"
            Assert.Equal({"Error occured: The password is wrong."}, MessageBoxes(Sub() Click(form.btnConnect)))
            Assert.True(form.btnConnect.Enabled And Not form.btnSend.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CloseEndsTheSessionAndHelpOpensTheAboutBox()
        ' demo's receiver is connected first so that it is online to see alice go offline when
        ' SenderApp closes.
        Dim demo As Receiver = Receiving("demo")
        Dim form As Form1 = Connected("alice")
        Click(form.btnHelp)
        Dim about As AboutBox1 = Application.OpenForms.OfType(Of AboutBox1)().Single()
        Assert.True(about.Visible)
        Assert.StartsWith("About ", about.Text)
        Click(about.OKButton)
        Close(form)
        Assert.True(form.IsDisposed)
        ' EndsWith requires the offline notice to be the last thing written to txtResults.
        Assert.True(WaitFor(Function() demo.txtResults.Text.EndsWith("    Account: alice" & Environment.NewLine & "    First name: Alice" & Environment.NewLine & "    Last name: Brown" & Environment.NewLine & "    Status: goes offline")))
        Close(demo)
    End Sub

    <Fact>
    Public Sub SendsToOneUser()
        Dim demo As Receiver = Receiving("demo")
        Dim form As Form1 = Connected("alice")
        Assert.Equal({"The message to single recipient has been successfully sent!"}, Send(form, "Hello, demo", "demo"))
        Assert.True(Shows(demo, "Hello, demo"))
        Assert.True(form.btnSend.Enabled)
        Close(form, demo)
    End Sub

    <Fact>
    Public Sub SendsToEachMemberOfAGroupButTheSender()
        ' A send to a group is reported with the single-recipient text.
        Dim demo As Receiver = Receiving("demo"), bob As Receiver = Receiving("bob")
        Dim form As Form1 = Connected("alice")
        Assert.Equal({"The message to single recipient has been successfully sent!"}, Send(form, "Staff meeting at three", "group:staff"))
        Assert.True(Shows(demo, "Staff meeting at three") And Shows(bob, "Staff meeting at three"))
        ' bob's captured message carries the group name in TypeName.
        Assert.Equal("staff", bob.Received.TypeName)
        Close(form, demo, bob)
    End Sub

    <Fact>
    Public Sub RefusesUnknownRecipientsAndGroupsTheSenderMayNotSendTo()
        Dim form As Form1 = Connected("demo")
        ' Each send gets one error box. A single unknown name among two recipients is enough to
        ' produce the error.
        Assert.Equal({"Error occured: The account may not send messages to this group."}, Send(form, "Hi", "group:news"))
        Assert.Equal({"Error occured: The group is unknown to the IM server."}, Send(form, "Hi", "group:nobody"))
        Assert.Equal({"Error occured: The recipient is unknown to the IM server."}, Send(form, "Hi", "alice", "nobody"))
        Assert.True(form.btnSend.Enabled)
        Close(form)
    End Sub

    <Fact>
    Public Sub SendsToSeveralRecipientsSkippingEmptyBoxes()
        Dim demo As Receiver = Receiving("demo"), bob As Receiver = Receiving("bob")
        Dim form As Form1 = Connected("alice")
        ' The empty middle box is skipped, and the two filled boxes count as multiple recipients.
        Assert.Equal({"The message to multiple recipients has been successfully sent!"}, Send(form, "To you both", "demo", "", "bob"))
        Assert.True(Shows(demo, "To you both") And Shows(bob, "To you both"))
        Close(form, demo, bob)
    End Sub

    <Fact>
    Public Sub StoresAMessageForAnOfflineUserUntilItSignsIn()
        Dim form As Form1 = Connected("alice")
        ' No receiver is connected in this test, so both sends come back with the stored-offline
        ' wording.
        Assert.Equal({"The message to single recipient has been successfully sent and saved as offline on the IM server!"}, Send(form, "Call me back", "bob"))
        Assert.Equal({"The message to multiple recipients has been successfully sent and saved as offline on the IM server!"}, Send(form, "Both of you", "bob", "demo"))
        Dim bob As Receiver = Receiving("bob")
        ' bob gets both stored messages once he signs in.
        Assert.True(Shows(bob, "Call me back") And Shows(bob, "Both of you"))
        Close(form, bob)
    End Sub

    <Fact>
    Public Sub AsksForARecipientAndForText()
        Dim form As Form1 = Connected("demo")
        ' With no recipients, the recipient check is reported before the text check is reached.
        Assert.Equal({"Please specify at least one recipient in order to send the message."}, Send(form, "Hi"))
        Assert.Equal({"Please enter the text of message to send."}, Send(form, "", "alice"))
        Close(form)
    End Sub

    <Fact>
    Public Sub TheRecipientGetsTheUrgentFlagSenderAndStyle()
        Dim alice As Receiver = Receiving("alice")
        Dim form As Form1 = Connected("demo")
        form.chkUrgent.Checked = True
        Send(form, "Urgent: call the customer", "alice")
        Assert.True(Shows(alice, "Urgent: call the customer"))
        Dim received As VBMessageStruct = alice.Received
        ' The checked urgent box arrives as MessageFlags 1 with Type 0. For a message to one user,
        ' TypeName and TextFont are empty, and the size, style and colour come from the sender's
        ' defaults.
        Assert.Equal({1UI, 0UI}, {received.MessageFlags, CUInt(received.Type)})
        Assert.Equal({"demo", "alice", "", ""}, {received.SenderName, received.RecipientName, received.TypeName, received.TextFont})
        Assert.Equal({-13, 2, 0}, {received.TextSize, received.TextStyle, received.TextColor})
        Close(form, alice)
    End Sub

End Class
