''' <summary>
''' Shows the program's name and version; OK closes it.
''' </summary>
Public Class AboutDialog
    Inherits Form

    Public Sub New()
        Text = "About " & My.Application.Info.Title
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(300, 110)
        ' Setting DialogResult to OK lets a click close the dialog without a Click handler when it
        ' is shown with ShowDialog, which then returns OK.
        Dim OKButton As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(210, 75)}
        ' The label is 276 wide starting at x 12, leaving a 12-pixel margin on each side of the
        ' 300-wide client area.
        Controls.Add(New Label With {.Location = New Point(12, 12), .Size = New Size(276, 50),
                                     .Text = My.Application.Info.Title & vbCrLf & "Version " & My.Application.Info.Version.ToString})
        Controls.Add(OKButton)
        ' Pressing Enter also clicks OK.
        AcceptButton = OKButton
    End Sub
End Class
