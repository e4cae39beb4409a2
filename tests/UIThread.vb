Imports System.Collections.Concurrent
Imports System.Runtime.ExceptionServices
Imports System.Threading

''' <summary>
''' The one thread on which the tests do all their WinForms work. Under Mono the X11 driver posts a
''' thread's quit message to the first thread that used WinForms, so the Session's Exit only ends
''' its message loop on that thread.
''' </summary>
Friend NotInheritable Class UIThread
    Private Shared ReadOnly s_Work As New BlockingCollection(Of Action)
    Private Shared ReadOnly s_Thread As Thread = StartThread()

    Private Sub New()
    End Sub

    Private Shared Function StartThread() As Thread
        Dim Worker As New Thread(Sub()
                                     For Each Work As Action In s_Work.GetConsumingEnumerable
                                         Work()
                                     Next
                                 End Sub) With {.IsBackground = True}
        Worker.SetApartmentState(ApartmentState.STA)
        Worker.Start()
        Return Worker
    End Function

    ''' <summary>
    ''' Starts Work on the thread and returns at once; Done is set when it has finished.
    ''' </summary>
    Friend Shared Sub Post(ByVal Work As Action, ByVal Done As ManualResetEventSlim)
        s_Work.Add(Sub()
                       Try
                           Work()
                       Finally
                           Done.Set()
                       End Try
                   End Sub)
    End Sub

    ''' <summary>
    ''' Runs Work on the thread, waits for it and passes on what it throws.
    ''' </summary>
    Friend Shared Sub Run(ByVal Work As Action)
        Dim Failure As ExceptionDispatchInfo = Nothing
        Using Done As New ManualResetEventSlim
            Post(Sub()
                     Try
                         Work()
                     Catch ex As Exception
                         Failure = ExceptionDispatchInfo.Capture(ex)
                     End Try
                 End Sub, Done)
            Done.Wait()
        End Using
        If Failure IsNot Nothing Then Failure.Throw()
    End Sub
End Class
