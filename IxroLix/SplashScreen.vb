''' <summary>
''' Shows the program's name and version while the session builds the tray.
''' </summary>
Public Class SplashScreen
    Inherits Form

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedSingle
        ControlBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(320, 100)
        Controls.Add(New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Font = New Font(Font.FontFamily, 12),
                                     .Text = My.Application.Info.Title & vbCrLf & "Version " & My.Application.Info.Version.ToString})
    End Sub
End Class
