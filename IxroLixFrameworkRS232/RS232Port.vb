' Wraps a SerialPort that Connect configures from an RS232PortParameters object and then opens;
' each opened instance goes into a shared list that Disconnect leaves and ForcePortClosed searches
' by name. Output goes through the SendData overloads. Input arrives on the port's own thread, is
' read in full, decoded as ASCII and re-raised as DataReceived. Dispose disconnects before
' releasing the SerialPort.
Imports System.IO.Ports

Public Class RS232Port
    Implements IDisposable

    Private WithEvents m_Port As New SerialPort
    Public Event DataReceived As EventHandler(Of RS232DataReceivedEventArgs)
    Public Event PortClosed As EventHandler(Of EventArgs)
    ''' <summary>
    ''' The ports that this program holds open, so that ForcePortClosed can reach them.
    ''' </summary>
    Private Shared ReadOnly m_OpenPorts As New List(Of RS232Port)

    Public Shared Function GetPortNames() As String()
        Return SerialPort.GetPortNames
    End Function
    ''' <summary>
    ''' After closing a throwaway SerialPort of that name, this disconnects each registered instance
    ''' whose name matches ignoring case, so "com3" matches "COM3". The loop runs over a ToArray
    ''' copy because Disconnect removes entries from the list. Disconnect's SyncLock re-enters here
    ''' because it is on the same thread.
    ''' </summary>
    Public Shared Sub ForcePortClosed(ByVal PortName As String)
        Using TempPort As New SerialPort(PortName)
            TempPort.Close()
        End Using
        ' A port held open by another RS232Port of this program is closed through that object.
        SyncLock m_OpenPorts
            For Each OpenPort As RS232Port In m_OpenPorts.ToArray
                If String.Equals(OpenPort.m_Port.PortName, PortName, StringComparison.OrdinalIgnoreCase) Then OpenPort.Disconnect()
            Next
        End SyncLock
    End Sub

    Public Property ReceivedBytesThreshold() As Integer
        Get
            Return m_Port.ReceivedBytesThreshold
        End Get
        Set(ByVal value As Integer)
            m_Port.ReceivedBytesThreshold = value
        End Set
    End Property

    Public ReadOnly Property IsOpen() As Boolean
        Get
            Return m_Port.IsOpen
        End Get
    End Property
    Public Property RtsEnable() As Boolean
        Get
            Return m_Port.RtsEnable
        End Get
        Set(ByVal value As Boolean)
            m_Port.RtsEnable = value
        End Set
    End Property
    Public Property DtrEnable() As Boolean
        Get
            Return m_Port.DtrEnable
        End Get
        Set(ByVal value As Boolean)
            m_Port.DtrEnable = value
        End Set
    End Property

    Public Sub Connect(ByVal Parameters As RS232PortParameters)
        If Parameters Is Nothing Then Throw New ArgumentNullException("Parameters")
        With m_Port
            .BaudRate = Parameters.BaudRate
            .PortName = Parameters.PortName
            .DtrEnable = Parameters.DtrEnable
            .RtsEnable = Parameters.RtsEnable
            .StopBits = Parameters.StopBits
            .DataBits = Parameters.DataBits
            .Handshake = Parameters.Handshake
            .Parity = Parameters.Parity
            ' A write that blocks longer than 2000 ms throws TimeoutException, which only the
            ' String overload of SendData turns into an RS232Exception.
            .WriteTimeout = 2000

            'Try to open the com port
            Try
                .Open()
                SyncLock m_OpenPorts
                    m_OpenPorts.Add(Me)
                End SyncLock
            Catch ex As Exception
                ' A failure to open is not rethrown: the port is closed and PortClosed is raised,
                ' so a caller learns of it from that event or from IsOpen being False.
                m_Port.Close()
                RaiseEvent PortClosed(Me, New EventArgs)
            End Try

        End With
    End Sub
    ''' <summary>
    ''' Unsent and unread bytes are discarded before closing. On a port that is not open, this only
    ''' removes the instance from the shared list, which does nothing if it is absent.
    ''' </summary>
    Public Sub Disconnect()
        If m_Port.IsOpen Then
            m_Port.DiscardInBuffer()
            m_Port.DiscardOutBuffer()
            m_Port.Close()
        End If
        SyncLock m_OpenPorts
            m_OpenPorts.Remove(Me)
        End SyncLock
    End Sub
    Public Sub SendData(ByVal Data() As Char)
        If Data Is Nothing Then Throw New ArgumentNullException("Data")
        If m_Port.IsOpen Then
            m_Port.Write(Data, 0, Data.Length)
        End If
    End Sub
    Public Sub SendData(ByVal Data() As Byte)
        If Data Is Nothing Then Throw New ArgumentNullException("Data")
        If m_Port.IsOpen Then
            m_Port.Write(Data, 0, Data.Length)
        End If
    End Sub
    ''' <summary>
    ''' When the port is closed, all three overloads write nothing and raise no error. Unlike the
    ''' others, this one has no up-front Nothing check, and any write error comes back wrapped in
    ''' RS232Exception with the port name.
    ''' </summary>
    Public Sub SendData(ByVal Data As String)
        If m_Port.IsOpen Then
            Try
                m_Port.Write(Data)
            Catch ex As TimeoutException
                Throw New RS232Exception("Timeout writing to Com port " & m_Port.PortName, ex)
            Catch ex As Exception
                Throw New RS232Exception("Error writing to Com port " & m_Port.PortName & ":" & ex.Message, ex)
            End Try
        End If
    End Sub
    Public Sub FlushBuffer()
        m_Port.DiscardInBuffer()
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' disposedValue is set even when disposing is False, so a later call does nothing.
        If Not Me.disposedValue Then
            If disposing Then
                Disconnect()
                m_Port.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Private Sub m_Port_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles m_Port.DataReceived

        ' The buffer is sized to the bytes waiting. With 3 waiting the upper bound is 2, giving 3
        ' elements; with none waiting the array is empty and an empty event is still raised.
        Dim ReceivedBytes(m_Port.BytesToRead - 1) As Byte
        m_Port.Read(ReceivedBytes, 0, ReceivedBytes.Length)
        ' ASCII decoding turns each byte above 127 into a question mark, so only ByteData holds
        ' the exact input.
        Dim ReceivedString As String = System.Text.Encoding.ASCII.GetString(ReceivedBytes)
        RaiseEvent DataReceived(Me, New RS232DataReceivedEventArgs(ReceivedString, ReceivedBytes))
    End Sub

    Private Sub m_Port_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles m_Port.ErrorReceived
        ' A framing, parity or overrun error spoils the bytes waiting, so they are dropped. An
        ' exception thrown here, on the port's own thread, could not be caught and would end the
        ' process.
        If m_Port.IsOpen Then m_Port.DiscardInBuffer()
    End Sub
End Class
