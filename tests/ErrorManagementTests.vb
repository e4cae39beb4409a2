Imports System.Windows.Forms
Imports IxroLix.Framework.ErrorManagement
Imports Xunit

Public Class ErrorManagementTests

    ''' <summary>
    ''' Raises Ex on the UI thread and gives the captions and the text boxes' texts of the windows
    ''' that it opened, each closed by its button where it has one.
    ''' </summary>
    Private Shared Function RaiseOnUIThread(ByVal Ex As Exception) As List(Of String)
        ' Captions and text-box texts are collected in the order the timer finds the windows.
        Dim Shown As New List(Of String)
        ' A Windows Forms timer ticks only while a message loop runs on its thread. The modal
        ' report's ShowDialog supplies that loop, so the tick can read and close the window from
        ' inside it.
        Using Closer As New Timer With {.Interval = 300}
            AddHandler Closer.Tick, Sub(s, e)
                                        ' OpenForms is copied with ToList first, because closing a
                                        ' form changes the collection during the loop.
                                        For Each OpenForm As Form In Application.OpenForms.Cast(Of Form).ToList
                                            Shown.Add(OpenForm.Text)
                                            Shown.AddRange(OpenForm.Controls.OfType(Of TextBox).Select(Function(Box) Box.Text))
                                            Dim OKButton As Button = OpenForm.Controls.OfType(Of Button).FirstOrDefault
                                            ' PerformClick on a button with a DialogResult ends
                                            ' ShowDialog. Windows with no button are closed
                                            ' directly.
                                            If OKButton Is Nothing Then OpenForm.Close() Else OKButton.PerformClick()
                                        Next
                                    End Sub
            Closer.Start()
            Try
                ' An exception that escapes the call is recorded in Shown instead of failing the
                ' helper, so the test's counts show it.
                Application.OnThreadException(Ex)
            Catch Unhandled As Exception
                Shown.Add("unhandled: " & Unhandled.GetType.Name)
            End Try
        End Using
        Return Shown
    End Function

    <Fact>
    Public Sub HookedHandlerReportsTheErrorAndUnhookDetachesIt()
        UIThread.Run(AddressOf HookedHandlerReportsTheErrorAndUnhookDetachesItOnUI)
    End Sub

    Private Sub HookedHandlerReportsTheErrorAndUnhookDetachesItOnUI()
        Dim Ex As New InvalidOperationException("boom at the amplifier")
        Ex.Data.Add("Port", Nothing)
        GlobalHandlers.HookErrorHandling("support@director.example", "1.2.3.4", "VELDANIA Director")
        Dim Shown As List(Of String) = RaiseOnUIThread(Ex)
        GlobalHandlers.UnhookErrorHandling()
        Dim ShownAfter As List(Of String) = RaiseOnUIThread(Ex)
        ' Exactly two strings, the caption and the single text box, show that one window opened
        ' and that the OK button added nothing.
        Assert.Equal(2, Shown.Count)
        Assert.Equal("VELDANIA Director", Shown(0))
        Assert.Empty(ShownAfter)

        Dim Report As String = Shown(1)
        Assert.StartsWith("Please send this report to support@director.example", Report)
        Assert.Contains("boom at the amplifier", Report)
        Assert.Contains("VELDANIA Director", Report)
        ' GetCrashHash is Shared and is computed here from the same exception, so it must match
        ' the hash in the report.
        Assert.Contains(ExceptionFormatter.GetCrashHash(Ex), Report)
        Assert.Contains("Port : ", Report)
    End Sub

End Class
