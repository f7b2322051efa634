''' <summary>
''' A plain About box, filled from the program's assembly information. ReceiverApp and SenderApp
''' both compile this one file.
''' </summary>
Public NotInheritable Class AboutBox1
    Inherits Form

    ''' <summary>
    ''' Tests reach this button by name to close the box, and the constructor makes it the
    ''' AcceptButton, so Enter closes the box the same way a click does.
    ''' </summary>
    Friend WithEvents OKButton As New Button With {.Text = "OK", .Dock = DockStyle.Bottom}
    Friend ReadOnly LabelDetails As New Label With {.Dock = DockStyle.Fill, .Padding = New Padding(12)}

    ''' <summary>
    ''' The button is added last, so docking lays it out first and it takes the bottom strip; the
    ''' fill-docked label then gets the rest of the client area.
    ''' </summary>
    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(380, 180)
        Me.AcceptButton = OKButton
        Me.Controls.Add(LabelDetails)
        Me.Controls.Add(OKButton)
    End Sub

    Private Sub AboutBox1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = String.Format("About {0}", My.Application.Info.Title)
        ' The empty string becomes a blank line between the company name and the description.
        LabelDetails.Text = String.Join(System.Environment.NewLine, My.Application.Info.ProductName,
            String.Format("Version {0}", My.Application.Info.Version), My.Application.Info.Copyright,
            My.Application.Info.CompanyName, "", My.Application.Info.Description)
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
