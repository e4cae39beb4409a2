Imports System.Windows.Forms

''' <summary>
''' Reports an unhandled exception, on the UI thread or any other, to the user with the report
''' that ExceptionFormatter builds.
''' </summary>
Public NotInheritable Class GlobalHandlers
    ''' <summary>
    ''' HookErrorHandling sets these and GetReport reads them; all three are Nothing until the first
    ''' hook.
    ''' </summary>
    Private Shared m_SupportAddress As String
    Private Shared m_VersionNumber As String
    Private Shared m_SystemName As String

    ''' <summary>
    ''' The constructor is private, so the class is used only through its Shared members.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Each call adds both handlers again, so hooking twice shows two reports for one exception,
    ''' and each UnhookErrorHandling call removes one pair.
    ''' </summary>
    Public Shared Sub HookErrorHandling(ByVal SupportAddress As String, ByVal VersionNumber As String, ByVal SystemName As String)
        m_SupportAddress = SupportAddress
        m_VersionNumber = VersionNumber
        m_SystemName = SystemName
        ' Application.ThreadException catches exceptions raised on Windows Forms UI threads; the
        ' AppDomain event catches those from other threads, where the process still ends once the
        ' handler returns.
        AddHandler Application.ThreadException, AddressOf ThreadExceptionHandler
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionHandler
    End Sub

    Public Shared Sub UnhookErrorHandling()
        RemoveHandler Application.ThreadException, AddressOf ThreadExceptionHandler
        RemoveHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionHandler
    End Sub

    Private Shared Sub ThreadExceptionHandler(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        ShowReport(e.Exception)
    End Sub

    Private Shared Sub UnhandledExceptionHandler(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        ' ExceptionObject need not be an Exception, and in that case TryCast passes Nothing on to
        ' the report.
        ShowReport(TryCast(e.ExceptionObject, Exception))
    End Sub

    Private Shared Sub ShowReport(ByVal Ex As Exception)
        ' A window of a fixed size, so that a long report scrolls instead of running off the screen
        Using ReportForm As New Form With {.Text = m_SystemName, .Size = New Drawing.Size(640, 480), .StartPosition = FormStartPosition.CenterScreen}
            ' DialogResult.OK makes a click close the modal window. The button is also the accept
            ' button and has focus, so Enter dismisses the report.
            Dim OKButton As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
            ' The text box is added before the button, so the button, being later in Controls, is
            ' docked first and takes the bottom strip, and the Fill box gets the rest.
            ReportForm.Controls.Add(New TextBox With {.Text = GetReport(Ex), .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill})
            ReportForm.Controls.Add(OKButton)
            ReportForm.AcceptButton = OKButton
            ReportForm.ActiveControl = OKButton
            ' ShowDialog blocks the thread that raised the event until the window closes; after
            ' that the Using disposes the form and its controls.
            ReportForm.ShowDialog()
        End Using
    End Sub

    Private Shared Function GetReport(ByVal Ex As Exception) As String
        ' The support address and a blank line come before the formatted report.
        Return "Please send this report to " & m_SupportAddress & vbCrLf & vbCrLf & New ExceptionFormatter().GetPlainTextError(Ex, m_SystemName, m_VersionNumber)
    End Function
End Class
