Imports System.Diagnostics
Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' The IM server stand-in, started for a test class on the port that the programs use, with its
''' console at hand. ReceiverApp's and SenderApp's tests share this file.
''' </summary>
Public Class ImServerFixture
    Implements IDisposable

    Private ReadOnly Server As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ImServer.exe") & """") With {
        .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})

    Public Sub New()
        Dim first As String = Server.StandardOutput.ReadLine()
        If first Is Nothing OrElse Not first.Contains("listening") Then Throw New InvalidOperationException("The IM server stand-in did not start: " & first)
    End Sub

    ''' <summary>Types a command at the server's console and returns its answer.</summary>
    Public Function Command(ByVal line As String) As String
        Server.StandardInput.WriteLine(line)
        Return Server.StandardOutput.ReadLine()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Kill()
    End Sub
End Class

''' <summary>A user's actions on a form: clicks, waiting while the form handles its messages, and message boxes.</summary>
Public Module Ui

    ''' <summary>Clicks the control with the mouse, through its own MouseClick and Click events.</summary>
    Public Sub Click(ByVal target As Control)
        For Each raise As String In {"OnMouseClick", "OnClick"}
            GetType(Control).GetMethod(raise, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, {New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
        Next
    End Sub

    ''' <summary>Shows a new form of either program, its server address set to localhost, login and password filled.</summary>
    Public Function Opened(Of T As {Form, New})(ByVal login As String, Optional ByVal password As String = Nothing) As T
        Dim form As New T
        form.Show()
        form.Controls.Find("txtServer", True)(0).Text = "localhost"
        form.Controls.Find("txtLogin", True)(0).Text = login
        form.Controls.Find("txtPassword", True)(0).Text = If(password, login)
        Return form
    End Function

    ''' <summary>Checks either program's authentication buttons: only Windows and private sign-in enable the password.</summary>
    Public Sub AssertPasswordFollowsAuthentication(ByVal form As Form)
        Dim find = Function(name As String) form.Controls.Find(name, True)(0)
        Click(find("btnWindows"))
        Assert.True(find("txtPassword").Enabled)
        Click(find("btnSimple"))
        Assert.False(find("txtPassword").Enabled Or find("lblPassword").Enabled)
        Click(find("btnPrivate"))
        Assert.True(find("txtPassword").Enabled And find("lblPassword").Enabled)
    End Sub

    ''' <summary>Lets the forms handle their messages until the condition holds, for ten seconds at most.</summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim deadline As Date = Date.Now.AddSeconds(10)
        Do Until condition() OrElse Date.Now > deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return condition()
    End Function

    ''' <summary>Does the action, answering OK to each message box it shows; returns their texts.</summary>
    Public Function MessageBoxes(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Using answer As New Timer With {.Interval = 50}
            AddHandler answer.Tick,
                Sub()
                    For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                        texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box)))
                        box.DialogResult = DialogResult.OK
                    Next
                End Sub
            answer.Start()
            action()
        End Using
        Return texts
    End Function

End Module
