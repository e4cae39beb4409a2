Imports IxroLix.Framework.RS232


''' <summary>
''' Manages a Physical Connection to the Veldania Amplifier
''' </summary>
''' <remarks></remarks>
Public Class VELDANIA2000Connection
    Implements IDisposable

#Region " Events Defintions "

    ''' <summary>
    ''' Fires when the Forward Power LED is updated
    ''' </summary>
    ''' <remarks>The DecodeMessages Subroutine is required to be called first</remarks>
    Public Event ForwardPowerLedUpdated As EventHandler(Of PowerLedEventArgs)

    ''' <summary>
    ''' Fires when the Refleced Power LED is Updated
    ''' </summary>
    ''' <remarks>The DecodeMessages Subroutine is required to be called first</remarks>
    Public Event ReflectedPowerLedUpdated As EventHandler(Of PowerLedEventArgs)

    ''' <summary>
    ''' Fires when the Band Motor position Updates
    ''' </summary>
    ''' <remarks>The DecodeMessages Subroutine is required to be called first</remarks>
    Public Event BandMotorPositionUpdated As EventHandler(Of MotorPositionEventArgs)

    ''' <summary>
    ''' Fires when the load Motor position Updates
    ''' </summary>
    ''' <remarks>The DecodeMessages Subroutine is required to be called first</remarks>
    Public Event LoadMotorPositionUpdated As EventHandler(Of MotorPositionEventArgs)

    ''' <summary>
    ''' Fires when the Tune Motor position Updates
    ''' </summary>
    ''' <remarks>The DecodeMessages Subroutine is required to be called first</remarks>
    Public Event TuneMotorPositionUpdated As EventHandler(Of MotorPositionEventArgs)

    ''' <summary>
    ''' Fires when the Amplifier's Power off has been executed
    ''' </summary>        
    ''' <remarks>The DecodeMessages Subroutine is required to be called first</remarks>
    Public Event PowerOffExecuted As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Fires when the Amplifiers's power-on has been executed
    ''' </summary>        
    ''' <remarks>The DecodeMessages Subroutine is required to be called first</remarks>
    Public Event PowerOnExecuted As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Fires when the Amplifier's HV On has been executed
    ''' </summary>        
    ''' <remarks>The DecodeMessages Subroutine is required to be called first</remarks>
    Public Event HVOnExecuted As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Fires when the Amplifier's POWER OFF COOLING TUBES message is received
    ''' </summary>        
    ''' <remarks>The DecodeMessages Subroutine is required to be called first</remarks>
    Public Event PowerOffCoolingTubes As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Fires when the Amplifier's take POWER OFF COMPLETE message is received
    ''' </summary>        
    ''' <remarks>The DecodeMessages Subroutine is required to be called first</remarks>
    Public Event PowerOffComplete As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Fires when the Amplifier's Operate Mode is Enabled
    ''' </summary>        
    ''' <remarks>The DecodeMessages Subroutine is required to be called first</remarks>
    Public Event OperateModeOn As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Fires when the Amplifier's Standby Mode is Enabled
    ''' </summary>        
    ''' <remarks>The DecodeMessages Subroutine is required to be called first</remarks>
    Public Event StandbyModeOn As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Fires when the Amplifier's LED Panel Changes Status
    ''' </summary>        
    ''' <remarks>The DecodeMessages Subroutine is required to be called first</remarks>
    Public Event LEDStatusUpdate As EventHandler(Of LEDStatusEventArgs)

    ''' <summary>
    ''' Fires when the Remote Power on Sequence has been started
    ''' </summary>
    ''' <remarks>This will only fire if the Remote Power on Sequence was initiated by this object.</remarks>
    Public Event RemotePowerOnStarted As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Fires when the Remote Power on Sequence has Completed
    ''' </summary>
    ''' <remarks></remarks>
    Public Event RemotePowerOnFinished As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Fires when the Connection has Timed Out
    ''' </summary>
    ''' <remarks>This event will only fire for the VELDANIA Auto Detection</remarks>
    Public Event ConnectionTimeout As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Fires when an unknown message has been received
    ''' </summary>
    ''' <remarks></remarks>
    Public Event UnknownMessage As EventHandler(Of UnknownMessageEventArgs)

    ''' <summary>
    ''' Fires when the Connection is Opened
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ConnectionOpened As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Fires when the Connection is Closed
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ConnectionClosed As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Fires when the VELDANIA2000A has been detected on the Serial Port
    ''' </summary>
    ''' <remarks></remarks>
    Public Event VELDANIA2000ADetected As EventHandler(Of VELDANIA2000ADetectedEventArgs)

    ''' <summary>
    ''' Fires when the air temperature has been changed
    ''' </summary>
    ''' <remarks>The DecodeMessages Subroutine is required to be called first</remarks>
    Public Event AirTemperatureChanged As EventHandler(Of AirTemperatureEventArgs)

    ''' <summary>
    ''' Fires when the Band Frequency has Changed
    ''' </summary>
    ''' <remarks>The DecodeMessages Subroutine is required to be called first</remarks>
    Public Event BandFrequencyChanged As EventHandler(Of BandFrequencyEventArgs)

    ''' <summary>
    ''' Fires when the Amplifier Information has been received
    ''' </summary>
    ''' <remarks>The DecodeMessages Subroutine is required to be called first</remarks>
    Public Event AmplifierInfoReceived As EventHandler(Of AmplifierInfoEventArgs)

    ''' <summary>
    ''' Fires when the Amplifier Error Message Has been Received
    ''' </summary>
    ''' <remarks>The DecodeMessages Subroutine is required to be called first</remarks>
    Public Event AmplifierError As EventHandler(Of ErrorEventArgs)

    ''' <summary>
    ''' Fires when the RCU Enters into Measurement Mode
    ''' </summary>
    ''' <remarks>The DecodeMessages Subroutine is required to be called first</remarks>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId:="RCUIs")> _
    Public Event RCUIsMeasuring As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Fires when a Measurement Metric (or Measurement) is Updated
    ''' </summary>
    ''' <remarks></remarks>
    Public Event MeasurementMetricUpdated As EventHandler(Of MeasurementMetricUpdatedEventArgs)


#End Region

#Region " Private Declarations "

    ''' <summary>
    ''' WithEvents wires m_RS232_DataReceived and m_RS232_PortClosed. This one instance is
    ''' reused across Connect calls until Dispose.
    ''' </summary>
    Private WithEvents m_RS232 As New RS232Port
    Private m_COMPort As String
    Private m_UseAutoDetection As Boolean = True
    Private m_VELDANIA2000Detected As Boolean
    ''' <summary>
    ''' Read only by m_TimeoutTimer_Elapsed.
    ''' </summary>
    Private m_DisconnectOnTimeout As Boolean = True

    ''' <summary>
    ''' This holds bytes received after the last message boundary, so a message split across
    ''' DataReceived calls is completed on the next call. It starts empty (upper bound -1) and
    ''' is emptied again on each Connect.
    ''' </summary>
    Private m_Buffer As Byte() = New Byte(-1) {}

    ''' <summary>
    ''' This is the destination byte of every frame from GenerateMessageFrame. The default 0x41
    ''' is used only without auto-detection. Connect with auto-detection sets it to 0, and the L
    ''' reply handler replaces it with the amplifier's source address.
    ''' </summary>
    Private m_VELDANIANetworkVELDANIA2000AAddress As Integer = &H41
    ''' <summary>
    ''' This is the source byte of outgoing frames, and the destination ProcessMessages accepts
    ''' besides broadcast 0xFF. The property setter keeps it in 0x70–0x7F.
    ''' </summary>
    Private m_VELDANIANetworkConnectionAddress As Integer = &H71

    Private m_Timeout As Integer = 5
    ''' <summary>
    ''' The interval is read from m_Timeout when this field is initialised, so m_Timeout must
    ''' stay declared above it. Field initialisers run in declaration order, and a zero interval
    ''' makes the Timer constructor throw ArgumentException. With the default of 5 the interval
    ''' is 5 * 1000 = 5000 ms.
    ''' </summary>
    Private WithEvents m_TimeoutTimer As New Timers.Timer(m_Timeout * 1000)

    Private m_WasConnectedBeforePowerON As Boolean
    ''' <summary>
    ''' The length in milliseconds of the RTS/DTR power-on pulse. PerformRemotePowerOn starts
    ''' the timer and its Elapsed handler stops it.
    ''' </summary>
    Private WithEvents m_PowerOnTimer As New Timers.Timer(3000)
    ''' <summary>
    ''' Holds a port only while a power-on pulse is in progress, and Nothing otherwise.
    ''' </summary>
    Private m_RemotePowerOnRS232Connection As RS232Port

#End Region

#Region " Properties (General) "

    ''' <summary>
    ''' Connects to the Veldania over the supplied COM Port
    ''' </summary>
    ''' <param name="Port">The Port to Connect to</param>
    ''' <remarks></remarks>
    Public Sub Connect(ByVal Port As String)

        ' Reconnecting on an open port raises ConnectionClosed before the ConnectionOpened at
        ' the end of this method.
        If IsConnected Then Disconnect() ' Disconnect if already connected

        ' Set the COM Port
        m_COMPort = Port

        ' Set whether it has been detected (if detection enabled)
        If m_UseAutoDetection Then
            ' Reset the detection statuses
            m_VELDANIA2000Detected = False
            ' Any address set through VELDANIANetworkVELDANIA2000AAddress before Connect is discarded
            ' here. 0 is outside the setter's 0x40–0x4F range, but no frame goes out with it:
            ' ReadyToSendMessage stays False until the L reply sets both the address and
            ' m_VELDANIA2000Detected.
            m_VELDANIANetworkVELDANIA2000AAddress = &H0

        Else
            ' Detection is not enabled - fake detection
            m_VELDANIA2000Detected = True
        End If

        ' Clear the intermediary buffer
        m_Buffer = New Byte(-1) {}

        ' Force the connection to close in case it is open somewhere else
        RS232Port.ForcePortClosed(m_COMPort)

        ' Set the Port parameters
        Dim PortParameters As New RS232PortParameters(1200, m_COMPort, False, False, System.IO.Ports.StopBits.One, 8, System.IO.Ports.Handshake.None, System.IO.Ports.Parity.None)

        ' Open the port
        m_RS232.Connect(PortParameters)

        ' Start the timeout timer if auto-detection is enabled
        If UseAutoDetection Then
            ' Ask the amplifier for its broadcast ID; its "L" reply completes the detection.
            m_RS232.SendData(GenerateBroadcastMessageFrame("L"))
            ' If no L reply from an address in 0x40–0x4F arrives within Timeout seconds,
            ' m_TimeoutTimer_Elapsed raises ConnectionTimeout. When DisconnectOnTimeout is
            ' True it also closes the port.
            m_TimeoutTimer.Start()

        End If

        ' Raise the Connection Opened Event
        RaiseEvent ConnectionOpened(Me, New EventArgs)

    End Sub

    ''' <summary>
    ''' Disconnects from the VELDANIA2000
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Disconnect()

        ' ConnectionClosed is raised only when the port was open, so calling Disconnect on a
        ' closed port raises nothing.
        If m_RS232.IsOpen Then
            ' Disconnect from the Serial port
            m_RS232.Disconnect()

            ' Raise Connection Closed Event
            RaiseEvent ConnectionClosed(Me, New EventArgs)
        End If

    End Sub

    ''' <summary>
    ''' Gets or Sets whether to 'Disconnect on Timeout' 
    ''' </summary>
    ''' <value>True to Disconnect on Timeout; Otherwise False</value>
    ''' <returns>True - Disconnects on Timeout; Otherwise False</returns>
    ''' <remarks></remarks>
    Public Property DisconnectOnTimeout() As Boolean
        Get
            Return m_DisconnectOnTimeout
        End Get
        Set(ByVal value As Boolean)
            m_DisconnectOnTimeout = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or Sets the connection timeout in seconds
    ''' </summary>
    ''' <value>A number representing the number of seconds to wait before timing out.</value>
    ''' <returns>Number of seconds before timeout</returns>
    ''' <remarks></remarks>
    Public Property Timeout() As Integer
        Get
            Return m_Timeout
        End Get
        Set(ByVal value As Integer)
            m_Timeout = value
            ' Timeout is in seconds and Interval in milliseconds, so 10 becomes 10000. A value
            ' of 0 or less makes the Interval setter throw ArgumentException.
            m_TimeoutTimer.Interval = m_Timeout * 1000
        End Set
    End Property

    ''' <summary>
    ''' Gets or Sets the VELDANIA2000A Network Address
    ''' </summary>
    ''' <value>The Network Address of the VELDANIA2000A (Valid Range 0x40 to 0x4F in HEX)</value>
    ''' <returns>The Network Address of the VELDANIA2000A</returns>
    ''' <remarks></remarks>
    Public Property VELDANIANetworkVELDANIA2000AAddress() As Integer
        Get
            ' With auto-detection this is 0 from Connect until the L reply arrives, and then
            ' the amplifier's reported source address.
            Return m_VELDANIANetworkVELDANIA2000AAddress
        End Get
        Set(ByVal value As Integer)
            ' If the Number is less than 0x40 or greater than 0x4F then throw an errror
            If value < Constants.LOWEST_AMPLIFIER_ADDRESS Or value > Constants.HIGHEST_AMPLIFIER_ADDRESS Then
                ' This is the same range HandleMessageBroadcastID accepts as an amplifier
                ' source address.
                Throw New ArgumentOutOfRangeException("value", "The VELDANIA2000A Network Address must be between 0x40 (Hex) and 0x4F (Hex)")
            End If

            m_VELDANIANetworkVELDANIA2000AAddress = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or Sets the Network Address Bytes used for this Application
    ''' </summary>
    ''' <value>The Network Address of this Application</value>
    ''' <returns>The Network Address of this Application</returns>
    ''' <remarks></remarks>
    Public Property VELDANIANetworkConnectionAddress() As Integer
        Get
            Return m_VELDANIANetworkConnectionAddress
        End Get
        Set(ByVal value As Integer)
            ' If the Number is less than 0x70 or greater than 0x7F then throw an errror
            If value < Constants.LOWEST_PCCONTROLLER_ADDRESS Or value > Constants.HIGHEST_PCCONTROLLER_ADDRESS Then
                ' ProcessMessages drops any message whose destination is neither this value
                ' nor 0xFF, so amplifier replies must be addressed here.
                Throw New ArgumentOutOfRangeException("value", "The VELDANIA Connection Network Address must be between 0x70 (Hex) and 0x7F (Hex)")
            End If

            m_VELDANIANetworkConnectionAddress = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or Sets whether Auto-detection is used when connecting to an VELDANIA
    ''' </summary>
    ''' <value>True to use Auto-detection, False otherwise</value>
    ''' <returns>True if we are using Auto-detection, False otherwise</returns>
    ''' <remarks></remarks>
    Public Property UseAutoDetection() As Boolean
        Get
            Return m_UseAutoDetection
        End Get
        Set(ByVal value As Boolean)
            ' Read by Connect and by HandleMessageBroadcastID. A change takes full effect at
            ' the next Connect, because the detected flag and address are only reset there.
            m_UseAutoDetection = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the COM Port that is/was used to connect to
    ''' </summary>
    ''' <value></value>
    ''' <returns>the name of the COM Port</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property COMPort() As String
        Get
            ' Nothing before the first Connect. PerformRemotePowerOn and the power-on timer
            ' open this port name.
            Return m_COMPort
        End Get
    End Property

    ''' <summary>
    ''' Gets whether the VELDANIA is connected
    ''' </summary>
    ''' <value></value>
    ''' <returns>True if connected; Otheriwse False</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsConnected() As Boolean
        Get
            ' True as soon as the port is open, even before the amplifier is detected.
            ' Commands need ReadyToSendMessage, which also requires detection.
            Return m_RS232.IsOpen
        End Get
    End Property

    ''' <summary>
    ''' Gets whether the VELDANIA2000A has been detected (if UseAutoDetection is True)
    ''' </summary>
    ''' <value></value>
    ''' <returns>True if the device is detected; Otherwise False</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property VELDANIA2000Detected() As Boolean
        Get
            Return m_VELDANIA2000Detected
        End Get
    End Property


#End Region

#Region " Event Delegates " ' (Not associated with Amplifier commands) "

    Private Sub m_RS232_DataReceived(ByVal sender As Object, ByVal e As RS232.RS232DataReceivedEventArgs) Handles m_RS232.DataReceived
        ' Every chunk of received bytes goes through the same buffering, so partial frames
        ' carry over between calls.
        DecodeMessages(e.ByteData)

    End Sub

    ''' <summary>
    ''' Stopping the timer here keeps a closed port from later raising ConnectionTimeout.
    ''' </summary>
    Private Sub m_RS232_PortClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_RS232.PortClosed
        ' Stop the Timeout timer
        m_TimeoutTimer.Stop()

        ' Stop the Timout timer if auto-detection
        If UseAutoDetection Then m_TimeoutTimer.Stop()

        ' Raise the disconnect event
        RaiseEvent ConnectionClosed(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Decode the supplied data into messages.
    ''' </summary>
    ''' <param name="Data">Then Data to decode</param>
    ''' <remarks>This routine fires remote events in response to processing the messages.</remarks>
    Public Sub DecodeMessages(ByVal Data() As Byte)
        ' Throws before touching m_Buffer, so a Nothing argument leaves buffered bytes intact.
        If Data Is Nothing Then
            Throw New ArgumentNullException("Data")

        End If

        ' The message List
        Dim Messages As New List(Of VELDANIAMessage)

        ' Get the size of the buffer
        Dim BufSize As Integer = m_Buffer.Length

        ' Resize the buffer, and Transfer the data over
        Array.Resize(m_Buffer, m_Buffer.Length + Data.Length)
        ' New bytes are appended after any remainder kept from the previous call, and the
        ' whole buffer is then rescanned from index 0.
        Array.Copy(Data, 0, m_Buffer, BufSize, Data.Length)

        ' Reset the last found coordinate
        Dim LastFound As Integer = 0

        ' Cycle though the selected data
        For i = 0 To m_Buffer.GetUpperBound(0)
            ' Look for single-frame messages first
            If m_Buffer(i) >= Constants.FORWARD_POWER_LED_MESSAGE_LOWESTVALUE And m_Buffer(i) <= Constants.FORWARD_POWER_LED_MESSAGE_HIGHESTVALUE Or m_Buffer(i) >= Constants.REFLECTED_POWER_LED_MESSAGE_LOWESTVALUE And m_Buffer(i) <= Constants.REFLECTED_POWER_LED_MESSAGE_HIGHESTVALUE Then
                ' A Single-frame message was found.
                Dim coreData(0) As Byte
                ' Bytes 0x80–0x90 and 0xA0–0xA8 are whole messages on their own. And binds
                ' tighter than Or, so the test covers two separate ranges. Such a byte also
                ' closes the current span, because LastFound moves past it.
                coreData(0) = m_Buffer(i)
                Messages.Add(New VELDANIAMessage(coreData))

                ' Increment LastFound by 1
                LastFound = i + 1

                ' Now see if the data is a messate terminator - Null [0x00] or CR [0x0D] 
            ElseIf m_Buffer(i) = &H0 Or m_Buffer(i) = &HD Then
                ' A Message terminator was found
                Dim coreData((i - LastFound) - 1) As Byte

                ' Copy the Data over, but excluding the Terminator
                Array.Copy(m_Buffer, LastFound, coreData, 0, coreData.Length)

                ' Add the message, as long as the length is > 0
                If coreData.Length > 0 Then
                    ' A terminator right after another boundary, as in 0x0D 0x00, gives i =
                    ' LastFound and an empty array with upper bound -1, which is skipped.
                    ' Otherwise the array holds i - LastFound bytes: with LastFound 0 and a
                    ' terminator at index 5 it holds indexes 0–4.
                    Messages.Add(New VELDANIAMessage(coreData))
                End If

                ' Set LastFound to i + 1
                LastFound = i + 1
            End If
        Next

        ' There are three outcomes. Either every byte was consumed, or nothing was consumed
        ' and the whole buffer waits for more data, or a tail after the last boundary is kept
        ' for the next call.
        If LastFound = m_Buffer.Length Then
            ' The Entire Buffer was decoded as messages. Reset the buffer
            m_Buffer = New Byte(-1) {}

        ElseIf LastFound = 0 Then
            ' No messages were found in the Buffer, therefore do nothing
        Else
            ' Only some of the buffer was decoded. Store the remainder of the data.
            Dim TempBuffer() As Byte = m_Buffer.Clone
            ' The kept tail is the bytes from LastFound on. A 10-byte buffer whose last
            ' terminator is at index 6 has LastFound 7 and keeps 3 bytes.
            Array.Resize(m_Buffer, m_Buffer.Length - LastFound)

            ' Copy the Data over
            Array.Copy(TempBuffer, LastFound, m_Buffer, 0, m_Buffer.Length)
        End If

        ' Process the messages
        ProcessMessages(Messages)

    End Sub


#End Region

#Region " Message Processor "

    ''' <summary>
    ''' Messages are handled in arrival order. An exception from a handler
    ''' (VeldaniaMessageException, an index error on short parameters, or a failed CInt) leaves this
    ''' loop and DecodeMessages. The buffer has already been trimmed, so the remaining messages
    ''' of that batch are not seen again.
    ''' </summary>
    Private Sub ProcessMessages(ByVal MessageList As List(Of VELDANIAMessage))
        ' Process each of the Messages
        Dim Message As VELDANIAMessage

        For Each Message In MessageList
            ' Only Process the Message if it is sent to this application
            If Message.DestinationAddress <> m_VELDANIANetworkConnectionAddress And Message.DestinationAddress <> &HFF Then
                ' Messages for another address on the shared line are skipped. 0xFF is the
                ' broadcast destination, the same value GenerateBroadcastMessageFrame writes.
                Continue For
            End If

            ' Process the Message
            Select Case Message.MessageType
                ' The Case keys must match the strings VELDANIAMessage.MessageType returns.
                ' Matching is case-sensitive under the default Option Compare Binary, and the
                ' lowercase measurement keys below depend on it, since b, e, h, i, l, o, p, q,
                ' r and s also occur in uppercase.
                Case "FORWARDPOWERLED"
                    ' FORWARD POWER LED On Message
                    ' The forward Power LED status was Changed
                    HandleMessageForwardPowerLED(Message)

                Case "REFLECTEDPOWERLED"
                    ' REFLECTED POWER LED On Message
                    ' The reflected power LED status changed
                    HandleMessageReflectedPowerLED(Message)


                Case "A"
                    ' Band Motor Position Message
                    ' Position of the band switch and band motor
                    HandleMessageBANDMotorPosition(Message)

                Case "B"
                    ' Load Motor Position Message
                    ' Position of the Load motor
                    HandleMessageLOADMotorPosition(Message)

                Case "C"
                    ' Tune Motor Position Message
                    ' Position of the Tune Motor
                    HandleMessageTUNEMotorPosition(Message)

                Case "E"
                    ' Amplifier Error Message
                    ' The Amplifier produced an Error
                    HandleMessageAmplifierError(Message)

                ' Continue For makes these known types produce neither an event nor
                ' UnknownMessage.
                Case "G1"
                    ' Not Dealing with this.  Suggested by the emails on the Reflector
                    ' The Amplifier sent GET Informastion or something.  We are interested in the last message
                    ' Response 'G3' EEPROM Contents
                    Continue For

                Case "H"
                    ' Not Dealing with this.  Suggested by the emails on the Reflector
                    ' The amplifier sent some junk.  Ignore it
                    Continue For


                Case "I"
                    ' Response 'I' Air Temperature
                    ' The air temperature was reported
                    HandleMessageAirTemperature(Message)

                Case "L"
                    ' A BROADCAST ID was received in response to a BROADCAST ID Message
                    ' ID message was received in response to Broadcast ID
                    HandleMessageBroadcastID(Message)

                Case "R"
                    ' Amplifier Information Message
                    ' System information was reported
                    Continue For

                Case "P"
                    ' Not Dealing with this.  Suggested by the emails on the Reflector
                    ' The amplifier sent a quick status message or something
                    ' Response 'P' Quick Status Message
                    Continue For

                Case "Q"
                    ' Not Dealing with this.  Suggested by the emails on the Reflector
                    ' Response 'Q' Change Mode
                    Continue For

                Case "Q3"
                    ' Not Dealing with this.  Suggested by the emails on the Reflector
                    ' Response 'Q0,1,2 Change Mode
                    Continue For

                Case "V"
                    ' Not Dealing with this.  Suggested by the emails on the Reflector
                    ' Response 'V' Change to 'OSY' command
                    Continue For

                Case "G3"
                    ' Get EEPROM Contents Messaged
                    ' a EEPROM Page was received
                    HandleMessageEEPROMContents(Message)

                Case "O"
                    ' Amplifier Operate Mode ON message
                    ' The Amplifier was turned into Operate Mode
                    HandleMessageOperateModeOn()

                Case "S"
                    ' Amplifier Standby Mode ON message
                    ' The Amplifier was turned into Standby Mode
                    HandleMessageStandbyModeOn()

                Case "U"
                    ' Get LED Status Message
                    ' The status of the Amplifier's LEDs was reported
                    HandleMessageLEDStatus(Message)

                Case "W1"
                    ' Current Segment Info Message
                    ' Returns the current segment information
                    HandleMessageCurrentSegmentInfo(Message)

                ' "MM" is also the command StopMeasuring sends.
                Case "MM"
                    ' Measurement Mode Entered
                    ' The amplifier has switched to Measurement Mode
                    HandleMessageRCUEnteredMeasureMode()

                Case "0"
                    ' POWER OFF executed Message
                    ' The Amplifier has begun the Power Down Sequence
                    HandleMessagePowerOffExecuted()

                Case "1"
                    ' POWER ON executed Message
                    ' The Amplifier has begun the Power Up Sequence
                    HandleMessagePowerOnExecuted()

                Case "2"
                    ' HV ON Executed Message
                    ' The Amplifier has turned ON the High Voltage and is about
                    ' to move into Standby Mode
                    HandleMessageHVOn()

                Case "3"
                    ' Power Off cooling Tubes Message
                    ' The Amplifier is about to begin the power-off cooling tubes message
                    HandleMessagePowerOffCoolingTubes()

                Case "4"
                    ' Power Off Complete Message
                    ' The Amplifier power-off sequence is Complete
                    HandleMessagePowerOffComplete()

                    '****** Measurement Mode Messages
                Case "b"
                    ' BIAS Measurement Message
                    ' The Bias measurement data was reported
                    HandleMessageMeasurementBias(Message)

                Case "e"
                    ' DC Input Power Measurement Message
                    ' the dc input power measurement data was reported
                    HandleMessageMeasurementDCInput(Message)

                Case "f"
                    ' Drive Power Measurement Message
                    ' The Drive power measurement data was reported
                    HandleMessageMeasurementDrive(Message)

                Case "h"
                    ' Frequency Measurement Message
                    ' The Frequency measurement data was reported
                    HandleMessageMeasurementFrequency(Message)

                Case "i"
                    ' Forward Power Measurement Message
                    ' The Forward power measurement data was reported
                    HandleMessageMeasurementForwardPower(Message)

                Case "j"
                    ' Filament Voltage Measurement Message
                    ' The filament voltage measurement data was reported
                    HandleMessageMeasurementFilamentVoltage(Message)

                Case "k"
                    ' Power Gain Measurement Message
                    ' The power gain measurement data was reported
                    HandleMessageMeasurementPowerGain(Message)

                Case "l"
                    ' HV Measurement Message
                    ' The HV measurement data was reported
                    HandleMessageMeasurementHV(Message)

                Case "m"
                    ' IF Front Tube Current Measurement Message
                    ' The IF Front Tube Current measurement data was reported
                    HandleMessageMeasurementIFFrontTube(Message)

                Case "n"
                    ' IF Rear Tube Current Measurement Message
                    ' The IF Rear Tube Current measurement data was reported
                    HandleMessageMeasurementIFRearTube(Message)

                Case "o"
                    ' Grid Current Measurement Message
                    ' The Grid Current measurement data was reported
                    HandleMessageMeasurementGridCurrent(Message)

                Case "p"
                    ' Plate Current Measurement Message
                    ' The Plate Current measurement data was reported
                    HandleMessageMeasurementPlateCurrent(Message)

                Case "q"
                    ' Screen Current Measurement Message
                    ' The Screen Current measurement data was reported
                    HandleMessageMeasurementScreenCurrent(Message)

                Case "r"
                    'Mains Voltage Measurement Message
                    ' The Mains Voltage measurement data was reported
                    HandleMessageMeasurementMainsVoltage(Message)

                Case "s"
                    ' Plate RF Voltage Measurement Message
                    ' The Plate RF Voltage measurement data was reported
                    HandleMessageMeasurementPlateRFVoltage(Message)

                Case "t"
                    ' Reflected Power Measurement Message
                    ' The reflected power measurement data was reported
                    HandleMessageMeasurementReflectedPower(Message)

                Case "w"
                    ' Screen Voltage Measurement Message
                    ' The Screen Voltage measurement data was reported
                    HandleMessageMeasurementScreenVoltage(Message)

                Case "x"
                    ' Front Tube Temperature Measurement Message
                    ' The Front Tube Temperature measurement data was reported
                    HandleMessageMeasurementFrontTubeTemp(Message)

                Case "y"
                    ' Rear Tube Temperature Measurement Message
                    ' The Rear Tube Temperature measurement data was reported
                    HandleMessageMeasurementRearTubeTemp(Message)

                Case "z"
                    ' VSWR Measurement Message
                    ' The VSWR measurement data was reported
                    HandleMessageMeasurementVSWR(Message)


                ' Builds a readable dump such as "From: 41 To: 71 Command: X Data: 31:3A". Hex
                ' gives uppercase digits without leading zeros, so byte 0x05 appears as 5.
                Case Else
                    ' Unknown  Message Type
                    ' Report what was received
                    Dim Text As String = ""
                    Text &= "From: " & Hex(Message.SourceAddress)
                    Text &= " To: " & Hex(Message.DestinationAddress)
                    Text &= " Command: " & Message.MessageType
                    Text &= " Data: "

                    ' When Parameters is Nothing the text ends at "Data: ".
                    If Not Message.Parameters Is Nothing Then
                        For i = 0 To Message.Parameters.GetUpperBound(0)
                            If i <> 0 Then Text &= ":"
                            Text &= Hex(Message.Parameters(i))
                        Next
                    End If

                    ' Raise the Event
                    RaiseEvent UnknownMessage(Me, New UnknownMessageEventArgs(Text))

            End Select

        Next


    End Sub


#Region " Measurement Metric Events "   ' RS232 message processing

    ''' <summary>
    ''' Each parameter character carries one nibble as its code minus 48 ('0'), the inverse of
    ''' EncodeVELDANIAFormatNumber, so nibbles 10–15 arrive as ':' through '?'. For example, '4','5'
    ''' gives 4 * 16 + 5 = 69. The backing field MeasurementMetricUpdatedEvent is Nothing when
    ''' no handler is attached, and then nothing is decoded, so short parameters only throw when
    ''' someone listens.
    ''' </summary>
    Private Sub HandleMessageMeasurementBias(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim value As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        ' Assigning the Double quotient to an Integer rounds half to even: 69 / 2 = 34.5 gives
        ' 34 and "-34V", while 71 / 2 = 35.5 gives 36. The minus sign is always added.
        Dim Volts As Integer = value / 2

        Text = "-" & Volts.ToString() & "V"

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.Bias, Text))

    End Sub

    Private Sub HandleMessageMeasurementDCInput(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim valueMSB As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        Dim valueLSB As Integer = (Message.Parameters(2) - 48) * 16 + ((Message.Parameters(3) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        ' The two values are multiplied, not joined into one 16-bit number. 100 and 50 give
        ' 100 * 50 * 0.16 / 1000 = 0.80, shown as "0.80kW".
        Dim Kilowatts As Double = (((valueMSB * valueLSB) * 0.16 / 1000))

        Text = Kilowatts.ToString("0.00") & "kW"

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.DCInput, Text))

    End Sub

    Private Sub HandleMessageMeasurementDrive(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim value As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        ' Drive power grows with the square of the reading: 64 gives 64 * 64 / 512 = 8, shown
        ' as "8W". The quotient is rounded half to even into the Integer.
        Dim Watts As Integer = ((value * value) / 512)

        Text = Watts.ToString() & "W"

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.Drive, Text))

    End Sub

    Private Sub HandleMessageMeasurementFrequency(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim value As Integer = (Message.Parameters(0) - 48) * 16 * 16 * 16 + ((Message.Parameters(1) - 48) * 16 * 16) + ((Message.Parameters(2) - 48) * 16) + ((Message.Parameters(3) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        ' Four nibbles form a 16-bit value, most significant first. '0','7','0','8' gives
        ' 0x0708 = 1800, doubled to 3600 and shown as "3600kHz". The "0000" format pads
        ' results below 1000 to four digits.
        Dim Kilohertz As Integer = (value * 2)

        Text = Kilohertz.ToString("0000") & "kHz"

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.Frequency, Text))

    End Sub

    Private Sub HandleMessageMeasurementForwardPower(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim value As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        ' The squared reading over 16 is in watts, then divided by 1000 for kW. 160 gives
        ' 25600 / 16 = 1600 W, shown as "1.60kW".
        Dim Kilowatts As Double = ((value * value) / 16 / 1000)

        Text = Kilowatts.ToString("0.00") & "kW"

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.ForwardPower, Text))

    End Sub

    Private Sub HandleMessageMeasurementFilamentVoltage(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim value As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        ' The unit is sixteenths of a volt: 200 gives 12.5, shown as "12.5V".
        Dim Volts As Double = value / 16

        Text = Volts.ToString("0.0") & "V"

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.FilamentVoltage, Text))

    End Sub

    Private Sub HandleMessageMeasurementPowerGain(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim valueA As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        Dim valueB As Integer = (Message.Parameters(2) - 48) * 16 + ((Message.Parameters(3) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        Text = ""

        ' A zero valueB is shown as "----" instead of being divided by.
        If valueB = &H0 Then
            Text = "----"
        Else
            ' This is the gain in dB of the squared ratio times 32. valueA 32 and valueB 16
            ' give 1024 / 16 / 16 * 32 = 128, and 10 * log10(128) = 21.07, shown as "21.1dB".
            Dim Decibels As Double = (10 * Math.Log10((valueA * valueA) / valueB / valueB * 32))
            Text = Decibels.ToString("0.0") & "dB"
        End If

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.PowerGain, Text))

    End Sub

    Private Sub HandleMessageMeasurementHV(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim value As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        ' The unit is steps of 16 V: 180 gives 2880 V, shown as "2.88kV".
        Dim Kilovolts As Double = (value * 16) / 1000

        Text = Kilovolts.ToString("0.00") & "kV"

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.HV, Text))

    End Sub

    Private Sub HandleMessageMeasurementIFFrontTube(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim value As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        ' The unit is sixteenths of an ampere: 40 gives 2.5, shown as "2.5A".
        Dim Amperes As Double = value / 16

        Text = Amperes.ToString("0.0") & "A"

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.IFFrontTube, Text))

    End Sub

    Private Sub HandleMessageMeasurementIFRearTube(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim value As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        ' Same scaling as the front tube, in sixteenths of an ampere.
        Dim Amperes As Double = value / 16

        Text = Amperes.ToString("0.0") & "A"

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.IFRearTube, Text))

    End Sub

    Private Sub HandleMessageMeasurementGridCurrent(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim value As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        ' The unit is tenths of a milliampere: 25 gives "2.5mA".
        Dim Milliamperes As Double = value / 10

        Text = Milliamperes.ToString("0.0") & "mA"

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.GridCurrent, Text))

    End Sub

    Private Sub HandleMessageMeasurementPlateCurrent(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim value As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        ' The unit is steps of 10 mA: 50 gives 500, shown with two decimals as "500.00mA".
        Dim Milliamperes As Double = (value * 10)

        Text = Milliamperes.ToString("0.00") & "mA"

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.PlateCurrent, Text))

    End Sub

    Private Sub HandleMessageMeasurementScreenCurrent(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim value As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        ' The reading is used unscaled, so 30 is shown as "30mA".
        Text = value.ToString() & "mA"

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.ScreenCurrent, Text))

    End Sub

    Private Sub HandleMessageMeasurementMainsVoltage(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim value As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        ' This is reading * 10 / 8 volts, rounded half to even into the Integer. 184 gives 230
        ' and "230V", and 185 gives 231.25 and 231.
        Dim Volts As Integer = ((value * 10) / 8)

        Text = Volts.ToString() & "V"

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.MainsVoltage, Text))

    End Sub

    Private Sub HandleMessageMeasurementPlateRFVoltage(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim value As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        ' The unit is steps of 12 V: 200 gives 2400 V, shown as "2.40kV".
        Dim Kilovolts As Double = (value * 12) / 1000

        Text = Kilovolts.ToString("0.00") & "kV"

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.PlateRFVoltage, Text))

    End Sub

    Private Sub HandleMessageMeasurementReflectedPower(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim value As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        ' This is the squared reading over 100, rounded half to even. 58 gives 3364 / 100 =
        ' 33.64 and "34W". Error 0x30 applies Math.Floor to the same formula and reports 33
        ' for the same reading.
        Dim Watts As Integer = ((value * value) / 100)

        Text = Watts.ToString() & "W"

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.ReflectedPower, Text))

    End Sub

    Private Sub HandleMessageMeasurementScreenVoltage(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim value As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        ' The unit is steps of 2 V: 150 gives "300V".
        Dim Volts As Integer = (value * 2)

        Text = Volts.ToString() & "V"

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.ScreenVoltage, Text))

    End Sub

    Private Sub HandleMessageMeasurementFrontTubeTemp(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim value As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        ' The offset is 136 (0x88, the same offset error codes 0x15 and 0x16 use) with steps
        ' of 2, so 160 gives (160 - 136) * 2 = 48. Readings below 136 give negative values.
        Dim Degrees As Integer = ((value - 136) * 2)

        Text = Degrees.ToString() & "£C"

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.FrontTubeTemp, Text))

    End Sub

    Private Sub HandleMessageMeasurementRearTubeTemp(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim value As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        ' Same conversion as the front tube: 144 gives 16.
        Dim Degrees As Integer = ((value - 136) * 2)

        Text = Degrees.ToString() & "£C"

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.RearTubeTemp, Text))


    End Sub

    Private Sub HandleMessageMeasurementVSWR(ByVal Message As VELDANIAMessage)
        ' The Measurement Metric Updated Event is not being used. Don't process the message
        If MeasurementMetricUpdatedEvent Is Nothing Then
            Return
        End If

        ' --- Message Parameters begin ---
        Dim valueA As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))
        Dim valueB As Integer = (Message.Parameters(2) - 48) * 16 + ((Message.Parameters(3) - 48))
        ' --- Message Parameters  end  ---

        ' Message processing
        Dim Text As String
        Text = ""

        ' Both readings zero are shown as "----" rather than a ratio.
        If valueA = &H0 And valueB = &H0 Then
            Text = "----"

        Else
            ' Example: valueA 40 and valueB 20 give (100 + 20) / (100 - 20) = 1.5, shown as
            ' "1.50". When 2.5 * valueA equals a non-zero valueB, the Double division gives
            ' positive infinity, which falls into "Too High".
            Dim Ratio As Double = (((2.5 * valueA) + valueB) / ((2.5 * valueA) - valueB))
            ' Ratios above 9.8 are replaced by text rather than a number.
            If Ratio > 9.8 Then
                Text = "Too High"

            Else
                Text = Ratio.ToString("0.00")
            End If

        End If

        RaiseEvent MeasurementMetricUpdated(Me, New MeasurementMetricUpdatedEventArgs(MeasurementMetricType.VSWR, Text))
    End Sub

#End Region

    ''' <summary>
    ''' The backing field RCUIsMeasuringEvent is Nothing when no handler is attached. RaiseEvent
    ''' also does nothing in that case, and the same pattern is used by the handlers below.
    ''' </summary>
    Private Sub HandleMessageRCUEnteredMeasureMode()
        ' Test to see if anyone is subscribed to the RCUIsMeasuringEvent
        If Not RCUIsMeasuringEvent Is Nothing Then
            ' We are OK to call the event
            RaiseEvent RCUIsMeasuring(Me, New EventArgs)
        End If

    End Sub
    
    Private Sub HandleMessageStandbyModeOn()
        ' Test to see if anyone is subscribed to the StandbyModeOn Event
        If Not StandbyModeOnEvent Is Nothing Then
            ' Raise the event
            RaiseEvent StandbyModeOn(Me, New EventArgs)
        End If

    End Sub

    Private Sub HandleMessageOperateModeOn()
        ' Test to see if anyone in subscribed to the OperateModeOn event
        If Not OperateModeOnEvent Is Nothing Then
            ' Raise the event
            RaiseEvent OperateModeOn(Me, New EventArgs)
        End If

    End Sub

    Private Sub HandleMessagePowerOffComplete()
        ' Test to see if anyone is subscribed to the PowerOffComplete event
        If Not PowerOffCompleteEvent Is Nothing Then
            ' Raise the event
            RaiseEvent PowerOffComplete(Me, New EventArgs)
        End If

    End Sub

    Private Sub HandleMessagePowerOffCoolingTubes()
        ' Test to see if anyone is subscribed to the PowerOffCoolingTubes Event
        If Not PowerOffCoolingTubesEvent Is Nothing Then
            ' Raise the event
            RaiseEvent PowerOffCoolingTubes(Me, New EventArgs)
        End If
    End Sub

    Private Sub HandleMessageHVOn()
        ' Test to see if anyone is subscribed to the HVOnExecuted Event
        If Not HVOnExecutedEvent Is Nothing Then
            ' Raise the event
            RaiseEvent HVOnExecuted(Me, New EventArgs)
        End If

    End Sub

    ''' <summary>
    ''' Only the first L reply after Connect is used. Once m_VELDANIA2000Detected is True, later
    ''' replies are ignored until the next Connect resets it. Without auto-detection every L
    ''' reply is ignored.
    ''' </summary>
    Private Sub HandleMessageBroadcastID(ByVal Message As VELDANIAMessage)
        ' Only Process the message if Detection is turned on and the VELDANIA is NOT detected
        If m_UseAutoDetection And Not m_VELDANIA2000Detected Then
            ' The timer is stopped before the state changes and the event, so
            ' ConnectionTimeout does not follow a successful detection. The amplifier's source
            ' address becomes the destination of all later frames.
            If Message.SourceAddress >= Constants.LOWEST_AMPLIFIER_ADDRESS And Message.SourceAddress <= Constants.HIGHEST_AMPLIFIER_ADDRESS Then
                ' An VELDANIA2000 has been detected.
                m_TimeoutTimer.Stop()

                ' Set the VELDANIA Network Address
                m_VELDANIANetworkVELDANIA2000AAddress = Message.SourceAddress

                ' Set the Detected Status
                m_VELDANIA2000Detected = True

                ' Test to see if anyone is subscribed to the VELDANIA2000Detected event
                If Not VELDANIA2000ADetectedEvent Is Nothing Then
                    ' Raise the event
                    RaiseEvent VELDANIA2000ADetected(Me, New VELDANIA2000ADetectedEventArgs(Message.SourceAddress))
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' The level is Parameters(0) minus 0xA0. For bytes in the single-frame range 0xA0–0xA8
    ''' that gives 0–8.
    ''' </summary>
    Private Sub HandleMessageReflectedPowerLED(ByVal Message As VELDANIAMessage)
        ' Test to see if anyone is subscribed to the ReflectedPowerLEDUpdated event
        If Not ReflectedPowerLedUpdatedEvent Is Nothing Then
            ' Decode the message
            Dim Args As New PowerLedEventArgs(Message.Parameters(0) - Constants.REFLECTED_POWER_LED_MESSAGE_LOWESTVALUE)
            RaiseEvent ReflectedPowerLedUpdated(Me, Args)
        End If


    End Sub

    ''' <summary>
    ''' The level is Parameters(0) minus 0x80. For bytes in the single-frame range 0x80–0x90
    ''' that gives 0–16, so 0x85 gives 5.
    ''' </summary>
    Private Sub HandleMessageForwardPowerLED(ByVal Message As VELDANIAMessage)
        ' Test to see if anyone is subscribed to the ForwardPowerLEDUpdated event
        If Not ForwardPowerLedUpdatedEvent Is Nothing Then
            ' Decode the message
            Dim Args As New PowerLedEventArgs(Message.Parameters(0) - Constants.FORWARD_POWER_LED_MESSAGE_LOWESTVALUE)
            RaiseEvent ForwardPowerLedUpdated(Me, Args)
        End If

    End Sub

    ''' <summary>
    ''' Bytes 4 and 5 carry the segment ID as two nibble characters, the same encoding
    ''' SetFrequencyBand sends after W2, so '2',':' gives 42. Byte 6 is the antenna digit, byte
    ''' 7 is '1' when transmission is enabled, and byte 8 is a digit cast to FrequencyBand.
    ''' Nothing is decoded without a BandFrequencyChanged handler.
    ''' </summary>
    Private Sub HandleMessageCurrentSegmentInfo(ByVal Message As VELDANIAMessage)
        If Not BandFrequencyChangedEvent Is Nothing Then
            ' Get the Band Segment
            Dim SegmentID As Integer = (Message.MessageData(4) - 48) * 16 + (Message.MessageData(5) - 48)
            Dim Segment As BandSegment = BandSegment.GetSegment(SegmentID)

            ' Get the Antenna Number
            Dim AntennaNumber As Integer = (Message.MessageData(6) - 48)

            ' Get whether transmission is enabled
            Dim TransmissionEnabled As Boolean = (Message.MessageData(7) - 48 = 1)

            ' Get the Frequency Band Switch
            Dim Band As FrequencyBand = Message.MessageData(8) - 48

            ' Raise the Band Frequency changed event
            RaiseEvent BandFrequencyChanged(Me, New BandFrequencyEventArgs(Segment, AntennaNumber, TransmissionEnabled, Band))


        End If

    End Sub

    Private Sub HandleMessageAirTemperature(ByVal Message As VELDANIAMessage)
        ' The bar count is one digit character minus '0'. 13, the highest accepted, arrives as
        ' '=' (61). It is decoded and checked even with no AirTemperatureChanged handler, so a
        ' larger value always throws VeldaniaMessageException.
        Dim Bars As Integer = Message.Parameters(0) - 48

        ' Validate the Parameters
        If Bars <= 13 Then
            ' Test to see if anyone is subscribed to the AirTemperatureChanged event
            If Not AirTemperatureChangedEvent Is Nothing Then
                RaiseEvent AirTemperatureChanged(Me, New AirTemperatureEventArgs(Bars))
            End If
        Else
            ' Invalid Bars Setting
            Throw New VeldaniaMessageException("Air Temperature message received with a number of bars value exceeding 13")

        End If

    End Sub

    ''' <summary>
    ''' The length check runs before the subscriber test, so a message of any length other than
    ''' 7 throws even when nobody listens.
    ''' </summary>
    Private Sub HandleMessageBANDMotorPosition(ByVal Message As VELDANIAMessage)
        ' Validate the message length
        If Message.MessageData.Length <> 7 Then
            Throw New VeldaniaMessageException("Invalid Message length for command:" & Message.MessageType)
        End If

        ' Test to see if anyone is subscribed to event
        If Not BandMotorPositionUpdatedEvent Is Nothing Then
            ' Call the event
            Dim Position As Integer
            Dim PositionText As String
            Dim Sensor As MotorSensorState

            ' Parameters(3) is the sensor flag: 'L' means Light, 'D' means Dark, and anything
            ' else throws.
            Dim SensorFlag As String = Chr(Message.Parameters(3))
            If SensorFlag = "L" Then
                Sensor = MotorSensorState.Light
            ElseIf SensorFlag = "D" Then
                Sensor = MotorSensorState.Dark
            Else
                Throw New VeldaniaMessageException("Unknown sensor setting received from response message A, sensor flag should be either L or D but the value " & SensorFlag & " was received")

            End If

            PositionText = Chr(Message.Parameters(0)) & Chr(Message.Parameters(1)) & Chr(Message.Parameters(2))
            ' The three position characters are parsed as a decimal number, so "045" gives 45.
            ' CInt throws InvalidCastException on text that is not numeric.
            Position = CInt(PositionText)

            RaiseEvent BandMotorPositionUpdated(Me, New MotorPositionEventArgs(Position, Sensor))

        End If
    End Sub

    Private Sub HandleMessageLOADMotorPosition(ByVal Message As VELDANIAMessage)
        ' Validate the message length
        If Message.MessageData.Length <> 7 Then
            Throw New VeldaniaMessageException("Invalid Message length for command:" & Message.MessageType)
        End If

        ' Test to see if anyone is subscribed to event
        If Not LoadMotorPositionUpdatedEvent Is Nothing Then
            ' Call the event
            Dim Position As Integer
            Dim PositionText As String
            Dim Sensor As MotorSensorState
            ' Byte 6 is the sensor flag: 'L' means Light, 'D' means Dark, and anything else
            ' throws.
            Dim SensorFlag As String = Chr(Message.MessageData(6))

            If SensorFlag = "L" Then
                Sensor = MotorSensorState.Light
            ElseIf SensorFlag = "D" Then
                Sensor = MotorSensorState.Dark
            Else
                Throw New VeldaniaMessageException("Unknown sensor setting received from response message B, sensor flag should be either L or D but the value " & SensorFlag & " was received")

            End If

            PositionText = Chr(Message.MessageData(3)) & Chr(Message.MessageData(4)) & Chr(Message.MessageData(5))
            ' Same decimal parsing of bytes 3–5 as the band motor.
            Position = CInt(PositionText)

            RaiseEvent LoadMotorPositionUpdated(Me, New MotorPositionEventArgs(Position, Sensor))

        End If
    End Sub

    Private Sub HandleMessageTUNEMotorPosition(ByVal Message As VELDANIAMessage)
        ' Validate the message length
        If Message.MessageData.Length <> 7 Then
            Throw New VeldaniaMessageException("Invalid Message length for command:" & Message.MessageType)
        End If

        ' Test to see if anyone is subscribed to event
        If Not TuneMotorPositionUpdatedEvent Is Nothing Then
            ' Call the event
            Dim Position As Integer
            Dim PositionText As String
            Dim Sensor As MotorSensorState

            ' Byte 6 is the sensor flag, decoded as for the load motor.
            Dim SensorFlag As String = Chr(Message.MessageData(6))
            If SensorFlag = "L" Then
                Sensor = MotorSensorState.Light
            ElseIf SensorFlag = "D" Then
                Sensor = MotorSensorState.Dark
            Else
                Throw New VeldaniaMessageException("Unknown sensor setting received from response message C, sensor flag should be either L or D but the value " & SensorFlag & " was received")

            End If

            PositionText = Chr(Message.MessageData(3)) & Chr(Message.MessageData(4)) & Chr(Message.MessageData(5))
            ' Same decimal parsing of bytes 3–5 as the band motor.
            Position = CInt(PositionText)

            RaiseEvent TuneMotorPositionUpdated(Me, New MotorPositionEventArgs(Position, Sensor))


        End If
    End Sub

    Private Sub HandleMessageLEDStatus(ByVal Message As VELDANIAMessage)
        ' Test to see if anyone is subscribed to the LED Status Event
        If Not LEDStatusUpdateEvent Is Nothing Then
            ' Call the event

            Dim OperateLedStatus As LedStatus = LedStatus.Off
            Dim StandbyLedStatus As LedStatus = LedStatus.Off
            Dim PlateHV1LedStatus As LedStatus = LedStatus.Off
            Dim PlateHV2LedStatus As LedStatus = LedStatus.Off
            Dim IGLedStatus As LedStatus = LedStatus.Off
            Dim AlarmLedStatus As LedStatus = LedStatus.Off

            ' Work out the Operate LED status
            If (Message.MessageData(3) And 4) <> 0 Then
                ' Bit 2 (value 4) of byte 3 means Operate blinking. Because that bit is tested
                ' first, the And 12 test only succeeds on bit 3 (value 8), meaning Operate on.
                ' Example: 0x09 gives Operate on and Standby blinking.
                OperateLedStatus = LedStatus.Blinking
            ElseIf (Message.MessageData(3) And 12) <> 0 Then
                OperateLedStatus = LedStatus.On
            Else
                OperateLedStatus = LedStatus.Off
            End If

            ' Work out the Standby LED Status
            If (Message.MessageData(3) And 1) <> 0 Then
                ' Standby follows the same pattern. Bit 0 means blinking, and because bit 0 is
                ' already handled, And 3 only succeeds on bit 1 (value 2), meaning Standby on.
                StandbyLedStatus = LedStatus.Blinking
            ElseIf (Message.MessageData(3) And 3) <> 0 Then
                StandbyLedStatus = LedStatus.On
            Else
                StandbyLedStatus = LedStatus.Off
            End If

            ' Work out the Plate HV 1 LED Status
            If (Message.MessageData(4) And 1) = 0 Then
                ' Bit 0 of byte 4 selects between the two Plate HV LEDs. Clear turns HV1 on
                ' and set turns HV2 on, so exactly one of them is on.
                PlateHV1LedStatus = LedStatus.On
            Else
                PlateHV1LedStatus = LedStatus.Off

            End If

            ' Work out the Plate HV2 LED Status
            If (Message.MessageData(4) And 1) <> 0 Then
                PlateHV2LedStatus = LedStatus.On
            Else
                PlateHV2LedStatus = LedStatus.Off

            End If

            ' Work out the IG LED Status
            If (Message.MessageData(4) And 2) <> 0 Then
                ' Bit 1 of byte 4 is IG and bit 2 is Alarm. The remaining bits are not read.
                IGLedStatus = LedStatus.On
            Else
                IGLedStatus = LedStatus.Off

            End If

            ' Work out the Alarm LED sTatus
            If (Message.MessageData(4) And 4) <> 0 Then
                AlarmLedStatus = LedStatus.On
            Else
                AlarmLedStatus = LedStatus.Off

            End If

            RaiseEvent LEDStatusUpdate(Me, New LEDStatusEventArgs(AlarmLedStatus, PlateHV1LedStatus, StandbyLedStatus, OperateLedStatus, IGLedStatus, PlateHV2LedStatus))
        End If

    End Sub

    Private Sub HandleMessagePowerOnExecuted()
        ' Test to see if anyone is subscribed to the PowerOnExecuted Event
        If Not PowerOnExecutedEvent Is Nothing Then
            ' Raise the event
            RaiseEvent PowerOnExecuted(Me, New EventArgs)
        End If

    End Sub

    Private Sub HandleMessagePowerOffExecuted()
        ' Test to see if anyone is subscribed to te PowerOffExecutedEvent
        If Not PowerOffExecutedEvent Is Nothing Then
            ' Raise the event
            RaiseEvent PowerOffExecuted(Me, New EventArgs)
        End If

    End Sub

    Private Sub HandleMessageEEPROMContents(ByVal Message As VELDANIAMessage)
        ' Get the segment number
        Dim SegmentNum As Integer = Message.MessageData(4) - 48

        ' Validate the segment number
        If SegmentNum < 0 Or SegmentNum > 7 Then
            ' The page digit in byte 4 must be 0–7, the same range GetEEPROMPage accepts for
            ' requests. Any other value throws VeldaniaMessageException.
            Throw New VeldaniaMessageException("Unexpected Segment Number from response message G3, reported segment " & SegmentNum.ToString & " when the value should be between 0 and 7")

        Else
            ' Decode the Remaining Information
            Select Case SegmentNum

                Case 0
                    ' Segment 0
                    ' Red Tube?, High Band, Hi/Lo Band, Not Used, Not Used, Not Used, Not Used, Not Used


                Case 1
                    ' Segment 1
                    ' 144MHz band, 100Hz increment, Not Used, Not Used, Not Used, Not Used, Not Used, Not Used

                Case 2, 3, 4, 5, 6
                    ' Segment 2
                    ' Low Band, High Band, High/Low Band, Not Used, Antenna 1, Antenna 2, Antenna 3, Antenna 4


                Case 7
                    ' Segment 7
                    ' Bands 0,1,2 and 3 Power Offset
            End Select
        End If


    End Sub

    Private Sub HandleMessageAmplifierError(ByVal Message As VELDANIAMessage)
        ' Nothing is decoded without an AmplifierError handler. The error code and first
        ' parameter are two nibble characters each, as in the measurement messages. If either
        ' parameter byte is 0x00, ParameterCode1 stays 0.
        If Not AmplifierErrorEvent Is Nothing Then
            ' Get the Error Code
            Dim ErrorCode As Integer = (Message.Parameters(0) - 48) * 16 + ((Message.Parameters(1) - 48))

            ' Get Parameter 1
            Dim ParameterCode1 As Integer = 0
            If Message.Parameters(2) = &H0 Or Message.Parameters(3) = &H0 Then
                ' Do Nothing
            Else
                ParameterCode1 = (Message.Parameters(2) - 48) * 16 + ((Message.Parameters(3) - 48))
            End If

            ' Only the messages containing $var$ are passed a formatted value. All others get
            ' ErrorParameterType.None and an empty string.
            Select Case ErrorCode
                Case &H1
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("COVER INTERLOCK OPEN", ErrorParameterType.None, ""))

                Case &H2
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("+5V TOO HIGH", ErrorParameterType.None, ""))

                Case &H3
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("+12V TOO HIGH", ErrorParameterType.None, ""))

                Case &H4
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("-12V TOO HIGH", ErrorParameterType.None, ""))

                Case &H5
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("LINE VOLTAGE|TOO HIGH", ErrorParameterType.None, ""))

                Case &H7
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("SCREEN VOLTAGE ON|BEFORE TIMEOUT OVER", ErrorParameterType.None, ""))

                Case &H8
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("IG2 PRESENT|IT SHOULD BE ZERO", ErrorParameterType.None, ""))

                Case &H9
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("IG1 PRESENT|IT SHOULD BE ZERO", ErrorParameterType.None, ""))

                Case &HA
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("Ip PRESENT|IT SHOULD BE ZERO", ErrorParameterType.None, ""))


                Case &HD
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("+48V TOO HIGH", ErrorParameterType.None, ""))

                Case &HE
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("ANTENNA RELAY CLOSED|IT SHOULD BE OPEN", ErrorParameterType.None, ""))

                Case &HF
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("INPUT RELAY CLOSED|IT SHOULD BE OPEN", ErrorParameterType.None, ""))

                Case &H10
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("QSK BREAK in FAULT|PROCESSOR CONFLICT", ErrorParameterType.None, ""))

                Case &H11
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("RF PLATE PRESENT|IT SHOULD BE ZERO", ErrorParameterType.None, ""))

                Case &H12
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("RF GRID POWER PRESENT|IT SHOULD BE ZERO", ErrorParameterType.None, ""))

                Case &H13
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("HEATERS ON BEFORE|TIMEOUT STARTED", ErrorParameterType.None, ""))

                Case &H15
                    ' REAR TUBE EXHAUST TEMP TOO HIGH $var$
                    Dim RealParam As Integer = 0
                    ' This is the same temperature conversion as measurements x and y:
                    ' parameter 0xA0 (160) gives (160 - 136) * 2 = 48. A ParameterCode1 left
                    ' at 0 gives -272.
                    RealParam = (ParameterCode1 - &H88) * 2
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("REAR TUBE EXHAUST|TEMP TOO HIGH $var$", ErrorParameterType.DegC, RealParam.ToString & "£C"))

                Case &H16
                    ' FRONT TUBE EXHAUST TEMP TOO HIGH $var$
                    Dim RealParam As Integer = 0

                    ' Same conversion as code 0x15.
                    RealParam = (ParameterCode1 - &H88) * 2
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("FRONT TUBE EXHAUST|TEMP TOO HIGH $var$", ErrorParameterType.DegC, RealParam.ToString & "£C"))

                Case &H17
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("HV TOO LOW|AT POWER ON", ErrorParameterType.None, ""))

                Case &H18
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("BIAS TOO LOW|AT POWER ON", ErrorParameterType.None, ""))

                Case &H1A
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("G2|CURRENT TOO HIGH", ErrorParameterType.None, ""))

                Case &H1B
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("G1|EXCESSIVE GRID CURRENT", ErrorParameterType.None, ""))

                Case &H1E
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("Ip PRESENT|SHOULD BE ZERO", ErrorParameterType.None, ""))

                Case &H1F
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("HEATER VOLTAGE|TOO HIGH", ErrorParameterType.None, ""))

                Case &H21
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("HEATER CURRENT|TOO HIGH", ErrorParameterType.None, ""))

                Case &H23
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("BIAS VOLTAGE TOO LOW", ErrorParameterType.None, ""))

                Case &H24
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("G2 CONTROL|CIRCUIT MALFUNCTION", ErrorParameterType.None, ""))

                Case &H25
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("AUTOMATIC PROTECTION|DRIVE POWER REMOVED", ErrorParameterType.None, ""))

                Case &H26
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("REMOVE AND REDUCE|DRIVE POWER", ErrorParameterType.None, ""))

                Case &H27
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("HIGH VOLTAGE TOO LOW", ErrorParameterType.None, ""))

                Case &H28
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("G2 VOLTAGE TOO LOW", ErrorParameterType.None, ""))

                Case &H29
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("HIGH VOLTAGE|TOO HIGH", ErrorParameterType.None, ""))

                Case &H2A
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("HEATER VOLTAGE|TOO LOW", ErrorParameterType.None, ""))

                Case &H2B
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("HEATER CURRENT|TOO LOW", ErrorParameterType.None, ""))

                Case &H2D

                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("LOW AIRFLOW", ErrorParameterType.None, ""))

                Case &H2E
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("ANTENNA RELAY OPEN|IT SHOULD BE CLOSED", ErrorParameterType.None, ""))

                Case &H2F
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("DRIVE POWER TOO HIGH", ErrorParameterType.None, ""))

                Case &H30
                    ' REFLECTED POWER TOO HIGH = $var$
                    Dim RealParam As Integer = 0

                    ' Math.Floor rounds down before the Integer assignment. Parameter 58 gives
                    ' 3364 / 100 = 33.64 and "33W", where measurement t shows 34 for the same
                    ' reading.
                    RealParam = Math.Floor((ParameterCode1 * ParameterCode1) / 100)
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("REFLECTED POWER TOO|HIGH = $var$", ErrorParameterType.Watts, RealParam.ToString & "W"))

                Case &H31
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("EXCESSIVE|PLATE CURRENT", ErrorParameterType.None, ""))

                Case &H32
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("EXCESSIVE|G2 CURRENT", ErrorParameterType.None, ""))

                Case &H36
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("ARC FAULT", ErrorParameterType.None, ""))

                Case &H37
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("DRIVE FREQUENCY|OUT OF RANGE", ErrorParameterType.None, ""))

                Case &H3A

                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("BIAS CONTROL|CIRQUIT MALFUNCTION", ErrorParameterType.None, ""))

                Case &H3B
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("BAND SWITCH|SYSTEM MALFUNCTION", ErrorParameterType.None, ""))

                Case &H3C
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("DETECTED RF POWER|AT WRONG TIME", ErrorParameterType.None, ""))

                Case &H3D
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("ADC - OVERFLOW", ErrorParameterType.None, ""))

                Case &H3E
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("MICROPROCESSOR|CONFLICT", ErrorParameterType.None, ""))

                Case &H3F
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("FREQUENCY VIOLATION", ErrorParameterType.None, ""))

                Case &H41
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("LOW GAIN", ErrorParameterType.None, ""))

                Case &H42
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("+5V TOO LOW", ErrorParameterType.None, ""))

                Case &H43
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("+12V TOO LOW", ErrorParameterType.None, ""))

                Case &H44
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("-12V TOO LOW", ErrorParameterType.None, ""))

                Case &H45
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("LINE AC VOLTAGE|TOO LOW", ErrorParameterType.None, ""))

                Case &H46
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("+48V TOO LOW", ErrorParameterType.None, ""))

                Case &H47
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("G2 VOLTAGE TOO HIGH", ErrorParameterType.None, ""))

                Case &H48
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("AUTO PROTECTION|ARC FAULT 5 TIMES", ErrorParameterType.None, ""))

                Case &H49
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("TUNE CAPACITOR|SYSTEM MALFUNCTION", ErrorParameterType.None, ""))

                Case &H4A
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("LOAD CAPACITOR|SYSTEM MALFUNCTION", ErrorParameterType.None, ""))

                Case &H4B
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("MOTOR VOLTAGE|TOO LOW", ErrorParameterType.None, ""))

                Case &H4C
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("MOTOR VOLTAGE|TOO HIGH", ErrorParameterType.None, ""))

                Case &H4D
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("+24V TOO LOW", ErrorParameterType.None, ""))

                Case &H4E
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("+24V TOO HIGH", ErrorParameterType.None, ""))

                Case &H50
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("ANTENNA CONTROL|UNIT MALFUNCTION", ErrorParameterType.None, ""))

                Case Else
                    ' The unknown code is written in decimal, so 0x06 appears as "CODE 6" and
                    ' 0x51 as "CODE 81".
                    RaiseEvent AmplifierError(Me, New ErrorEventArgs("UNKNOWN ERROR|CODE " & ErrorCode.ToString, ErrorParameterType.None, ""))
            End Select


        End If


    End Sub

#End Region

#Region " Properties - Private " ' (Associated with Amplifier commands) "

    ''' <summary>
    ''' Gets whether the VELDANIA can be sent a message
    ''' </summary>
    ''' <value></value>
    ''' <returns>True - the VELDANIA can be sent a message; Otherwise False</returns>
    ''' <remarks></remarks>
    Private ReadOnly Property ReadyToSendMessage() As Boolean
        Get
            ' Return if the connection is open and the VELDANIA is detected.
            If m_RS232.IsOpen And m_VELDANIA2000Detected Then
                ' Without auto-detection Connect sets m_VELDANIA2000Detected to True, so only the
                ' open port counts. With it, every command is dropped without error until the
                ' L reply arrives.
                Return True

            Else
                Return False
            End If

        End Get
    End Property


#End Region

#Region " Properties - Public" '  (Associated with Amplifier commands) "

    ''' <summary>
    ''' Perform a Remote Power on of the Amplifier.
    ''' </summary>
    ''' <param name="Method">The RS232 method to use to perform the power on</param>
    ''' <remarks></remarks>
    Public Sub PerformRemotePowerOn(ByVal Method As RemotePowerOnSystem)
        If m_RemotePowerOnRS232Connection Is Nothing Then
            ' Keep Track of whether or not we need to re-connect afterwards
            m_WasConnectedBeforePowerON = m_RS232.IsOpen
        Else
            ' A pulse is still running: its port is closed here and this pulse starts afresh. The
            ' main port was closed by that pulse, which already noted whether to reopen it.
            m_PowerOnTimer.Stop()
            m_RemotePowerOnRS232Connection.Dispose()
        End If

        ' Disconnect if already connected
        If m_WasConnectedBeforePowerON Then
            ' The main port is closed because the power-on pulse opens its own RS232Port on
            ' the same COM port. m_WasConnectedBeforePowerON makes the timer reopen the main
            ' port afterwards through m_RS232.Connect. That skips Connect's buffer clear,
            ' detection reset, timeout timer and ConnectionOpened event.
            m_RS232.Disconnect()
        End If

        ' Turn Power ON
        ' Connect to Serial port
        Dim PortParameters As New RS232PortParameters(1200, m_COMPort, False, False, System.IO.Ports.StopBits.One, 8, System.IO.Ports.Handshake.None, System.IO.Ports.Parity.None)

        ' Open the port
        m_RemotePowerOnRS232Connection = New RS232Port
        ' Opens the port named by m_COMPort from the last Connect call, with the same 1200
        ' baud, 8 data bits, no parity, one stop bit and no handshake as the main connection.
        m_RemotePowerOnRS232Connection.Connect(PortParameters)

        ' Set RTS/DTR Bits ON
        Select Case Method
            ' Raising the selected line or lines is the power-on signal.
            ' m_PowerOnTimer_Elapsed clears them after 3000 ms.
            Case RemotePowerOnSystem.DTR
                m_RemotePowerOnRS232Connection.DtrEnable = True

            Case RemotePowerOnSystem.RTS
                m_RemotePowerOnRS232Connection.RtsEnable = True

            Case RemotePowerOnSystem.RTSandDTR
                m_RemotePowerOnRS232Connection.RtsEnable = True
                m_RemotePowerOnRS232Connection.DtrEnable = True


        End Select

        ' Start the Timer
        m_PowerOnTimer.Start()

    End Sub

    ''' <summary>
    ''' Sends M followed by the two metric characters, so Bias and VSWR give "Mbz". A metric
    ''' without a character adds nothing to the command.
    ''' </summary>
    Public Sub StartMeasurement(ByVal MetricA As MeasurementMetricType, ByVal MetricB As MeasurementMetricType)
        ' Send the Message
        If ReadyToSendMessage Then SendMessage("M" & GetMeasurementMetricCharacter(MetricA) & GetMeasurementMetricCharacter(MetricB))

    End Sub

    Public Sub GetBandMotorPosition()
        If ReadyToSendMessage Then SendMessage("A0")

    End Sub

    Public Sub StepBandMotorUp()
        If ReadyToSendMessage Then SendMessage("A+")

    End Sub

    Public Sub StepBandMotorDown()
        If ReadyToSendMessage Then SendMessage("A-")

    End Sub

    Public Sub GetLoadMotorPosition()
        If ReadyToSendMessage Then SendMessage("B0")

    End Sub

    Public Sub StepLoadMotorUp()
        If ReadyToSendMessage Then SendMessage("B+")

    End Sub

    Public Sub StopMeasuring()
        ' The same two characters "MM" are the reply type that raises RCUIsMeasuring.
        If ReadyToSendMessage Then SendMessage("MM")

    End Sub

    Public Sub StepLoadMotorDown()
        If ReadyToSendMessage Then SendMessage("B-")

    End Sub

    Public Sub GetTuneMotorPosition()
        If ReadyToSendMessage Then SendMessage("C0")

    End Sub

    Public Sub StepTuneMotorUp()
        If ReadyToSendMessage Then SendMessage("C+")

    End Sub

    Public Sub StepTuneMotorDown()
        If ReadyToSendMessage Then SendMessage("C-")
    End Sub

    Public Sub TurnAmplifierOff()
        ' Replies "0", "3" and "4" report the stages of power-off.
        If ReadyToSendMessage Then SendMessage("0")

    End Sub

    ''' <summary>
    ''' Presses the Escape Button on the Amplifier
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PressEscape()
        If ReadyToSendMessage Then SendMessage("K")

    End Sub

    Public Sub GetEEPROMPage(ByVal PageNumber As Integer)
        ' Validate the parameters
        If PageNumber < 0 Or PageNumber > 7 Then
            ' The range is checked before readiness, so an invalid page throws even when
            ' nothing would be sent. Page 5 is sent as "G35".
            Throw New ArgumentOutOfRangeException("PageNumber", "PageNumber must be between 0 and 7")
        Else
            ' Send the Message
            If ReadyToSendMessage Then SendMessage("G3" & PageNumber.ToString)
        End If

    End Sub

    Public Sub EnterStandbyMode()
        If ReadyToSendMessage Then SendMessage("S")

    End Sub

    Public Sub GetCurrentFrequencySegmentInfo()
        If ReadyToSendMessage Then SendMessage("W7")

    End Sub

    Public Sub EnterOperateMode()
        If ReadyToSendMessage Then SendMessage("O")

    End Sub

    Public Sub SelectAntenna(ByVal AntennaNumber As Integer)
        ' Validate Parameters
        If AntennaNumber < 0 Or AntennaNumber > 9 Then
            ' The number is sent as a single digit after "W3", so only 0–9 fit.
            Throw New ArgumentException("AntennaNumber must be between 0 and 9")
        End If

        If ReadyToSendMessage Then SendMessage("W3" & AntennaNumber.ToString)

    End Sub

    Public Sub SetFrequencyBand(ByVal FrequencyHertz As Integer)
        ' Find the Band setting
        Dim FrequencyKHz As Integer = FrequencyHertz \ 1000
        ' Integer division drops the sub-kHz part, so 14,250,999 Hz becomes 14250 kHz.
        Dim Segment As BandSegment = BandSegment.GetSegmentFromFrequency(FrequencyKHz)

        ' Send Message
        If Not Segment Is Nothing Then
            ' The byte-array SendMessage still applies ReadyToSendMessage. A frequency with no
            ' segment sends nothing, and SegmentID 0x2A is sent as "W22:".
            SendMessage("W2" & EncodeVELDANIAFormatNumber(Segment.SegmentID))

        End If

    End Sub

    ''' <summary>
    ''' Requests Amplifier Information
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetAmplifierInformation()
        If ReadyToSendMessage Then SendMessage("R")

    End Sub


#End Region

#Region " Private (General) "

    ''' <summary>
    ''' Only the low 8 bits of Number are encoded, high nibble first, each as nibble + 48. 0x2A
    ''' gives '2' and ':', because 10 + 48 is ':' and not 'A'. Bits above 0xFF are dropped, so
    ''' 0x12A also gives "2:".
    ''' </summary>
    Private Function EncodeVELDANIAFormatNumber(ByVal Number As Integer) As String
        ' Split the number into its two nibbles
        Dim HighNibble As Integer = Number And &HF0
        Dim LowNibble As Integer = Number And &HF

        ' Shift the high nibble right by 4 bits
        HighNibble = HighNibble \ 16

        ' Convert to ASC
        Return Chr(HighNibble + 48) & Chr(LowNibble + 48)

    End Function

    ''' <summary>
    ''' Sends the VELDANIA a message
    ''' </summary>
    ''' <param name="Message">The message to send</param>
    ''' <remarks></remarks>
    Public Sub SendMessage(ByVal Message As String)
        ' A frame is the amplifier address, this connection's address, the command as ASCII,
        ' then a 0x00 terminator. "S" with addresses 0x41 and 0x71 becomes 41 71 53 00. The
        ' byte-array overload applies ReadyToSendMessage.
        SendMessage(GenerateMessageFrame(Message))

    End Sub

    Private Shared Function GetMeasurementMetricCharacter(ByVal Metric As MeasurementMetricType) As String
        ' These characters must stay in step with the Case keys in ProcessMessages, which map
        ' the same characters back to the same metrics.
        Select Case Metric
            Case MeasurementMetricType.Bias
                Return "b"

            Case MeasurementMetricType.DCInput
                Return "e"

            Case MeasurementMetricType.Drive
                Return "f"

            Case MeasurementMetricType.Frequency
                Return "h"

            Case MeasurementMetricType.ForwardPower
                Return "i"

            Case MeasurementMetricType.FilamentVoltage
                Return "j"

            Case MeasurementMetricType.PowerGain
                Return "k"

            Case MeasurementMetricType.HV
                Return "l"

            Case MeasurementMetricType.IFFrontTube
                Return "m"

            Case MeasurementMetricType.IFRearTube
                Return "n"

            Case MeasurementMetricType.GridCurrent
                Return "o"

            Case MeasurementMetricType.PlateCurrent
                Return "p"

            Case MeasurementMetricType.ScreenCurrent
                Return "q"

            Case MeasurementMetricType.MainsVoltage
                Return "r"

            Case MeasurementMetricType.PlateRFVoltage
                Return "s"

            Case MeasurementMetricType.ReflectedPower
                Return "t"

            Case MeasurementMetricType.ScreenVoltage
                Return "w"

            Case MeasurementMetricType.FrontTubeTemp
                Return "x"

            Case MeasurementMetricType.RearTubeTemp
                Return "y"

            Case MeasurementMetricType.VSWR
                Return "z"

        End Select

        ' Reached for a value with no Case, in which case StartMeasurement sends a shorter
        ' command.
        Return ""
    End Function

    ''' <summary>
    ''' Sends the amplifier a message
    ''' </summary>
    ''' <param name="Message">the message to send</param>
    ''' <remarks></remarks>
    Private Sub SendMessage(ByVal Message() As Byte)
        ' Send the Message Out the serial port
        If ReadyToSendMessage Then m_RS232.SendData(Message)

    End Sub

    ''' <summary>
    ''' Generates a message Frame
    ''' </summary>
    ''' <param name="Command">The message data to put into the frame</param>
    ''' <returns>a completed frame</returns>
    ''' <remarks></remarks>
    Private Function GenerateMessageFrame(ByVal Command As String) As Byte()
        ' Create a new resizable byte array
        Dim Frame As New List(Of Byte)

        ' Add Veldania amplifier's VELDANIA2000A Network Address to the message
        Frame.Add(m_VELDANIANetworkVELDANIA2000AAddress)

        ' Add this message's address to the message
        Frame.Add(m_VELDANIANetworkConnectionAddress)

        ' Add the Command
        For Each Character In Command.ToCharArray
            ' Each character becomes its Asc code, one byte per character.
            Frame.Add(Asc(Character))
        Next

        ' Add null ending
        Frame.Add(&H0)

        ' Return the object
        Return Frame.ToArray

    End Function

    ''' <summary>
    ''' Generates a Broadcast message Frame
    ''' </summary>
    ''' <param name="Command">The message data to broadcast</param>
    ''' <returns>A completed broadcast frame</returns>
    ''' <remarks></remarks>
    Private Function GenerateBroadcastMessageFrame(ByVal Command As String) As Byte()
        ' Create a new resizable byte array
        Dim Frame As New List(Of Byte)

        ' Add the broadcast Address to the message
        Frame.Add(&HFF)

        ' Add this message's address to the message
        Frame.Add(m_VELDANIANetworkConnectionAddress)

        ' Add the Command
        For Each Character In Command.ToCharArray
            ' Same frame layout as GenerateMessageFrame, with 0xFF in place of the amplifier
            ' address.
            Frame.Add(Asc(Character))
        Next

        ' Add null ending
        Frame.Add(&H0)

        ' Return the object
        Return Frame.ToArray

    End Function

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' After Dispose, m_RS232 is Nothing, so IsConnected, Connect and the commands throw
        ' NullReferenceException. disposedValue makes a second Dispose do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                ' Disconnect if currentlt connected
                If IsConnected Then
                    ' Called first so ConnectionClosed is raised while m_RS232 still exists.
                    Disconnect()
                End If

                If Not m_RS232 Is Nothing Then
                    m_RS232.Disconnect()
                    m_RS232.Dispose()
                    ' Assigning Nothing to a WithEvents field removes the DataReceived and
                    ' PortClosed handlers from the old port.
                    m_RS232 = Nothing
                End If

                If Not m_RemotePowerOnRS232Connection Is Nothing Then
                    m_RemotePowerOnRS232Connection.Disconnect()
                    m_RemotePowerOnRS232Connection.Dispose()
                    ' Not Nothing only when Dispose runs within 3000 ms of
                    ' PerformRemotePowerOn, while the pulse port is still open.
                    m_RemotePowerOnRS232Connection = Nothing
                End If

                ' Stopped, so that neither timer's Elapsed runs on the ports released above.
                m_TimeoutTimer.Dispose()
                m_PowerOnTimer.Dispose()

            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Gets the title for the Measurement Metric
    ''' </summary>
    ''' <param name="Metric">The Metric to get the title of</param>
    ''' <returns>the Metric's title</returns>
    ''' <remarks></remarks>
    Public Shared Function GetMeasurementTitle(ByVal Metric As MeasurementMetricType) As String
        ' All titles except "UNKNOWN" are padded to eight characters; "UNKNOWN" has seven.
        Select Case Metric
            Case MeasurementMetricType.Bias
                Return "BIAS    "

            Case MeasurementMetricType.DCInput
                Return "DC-INPUT"

            Case MeasurementMetricType.Drive
                Return "DRIVE   "

            Case MeasurementMetricType.Frequency
                Return "FREQ.   "

            Case MeasurementMetricType.ForwardPower
                Return "FWD-P   "

            Case MeasurementMetricType.FilamentVoltage
                Return "FIL-V   "

            Case MeasurementMetricType.PowerGain
                Return "GAIN    "

            Case MeasurementMetricType.HV
                Return "HV      "

            Case MeasurementMetricType.IFFrontTube
                Return "IF-FRONT"

            Case MeasurementMetricType.IFRearTube
                Return "IF-REAR "

            Case MeasurementMetricType.GridCurrent
                Return "I-GRID  "

            Case MeasurementMetricType.PlateCurrent
                Return "I-PLATE "

            Case MeasurementMetricType.ScreenCurrent
                Return "I-SCREEN"

            Case MeasurementMetricType.MainsVoltage
                Return "MAINS   "

            Case MeasurementMetricType.PlateRFVoltage
                Return "PLATE-RF"

            Case MeasurementMetricType.ReflectedPower
                Return "RFL-P   "

            Case MeasurementMetricType.ScreenVoltage
                Return "SCREEN-V"

            Case MeasurementMetricType.FrontTubeTemp
                Return "TEMP-F  "

            Case MeasurementMetricType.RearTubeTemp
                Return "TEMP-R  "

            Case MeasurementMetricType.VSWR
                Return "VSWR    "


            Case Else
                Return "UNKNOWN"

        End Select
    End Function


#Region " Timers " ' Timeouts and Power On "

    ''' <summary>
    ''' Elapsed runs on a thread-pool thread because no SynchronizingObject is set, so
    ''' ConnectionTimeout and any ConnectionClosed from Disconnect reach subscribers off the UI
    ''' thread. The timer is stopped first because AutoReset defaults to True. Disconnect runs
    ''' before the event, so ConnectionClosed arrives ahead of ConnectionTimeout.
    ''' </summary>
    Private Sub m_TimeoutTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_TimeoutTimer.Elapsed
        ' Stop the Timer
        m_TimeoutTimer.Stop()

        ' Disconnect on Timeout if required to
        If m_DisconnectOnTimeout Then Disconnect()

        ' Raise the Timeout event
        RaiseEvent ConnectionTimeout(Me, New EventArgs)

    End Sub


    ''' <summary>
    ''' This runs on a thread-pool thread 3000 ms after PerformRemotePowerOn started the timer,
    ''' which is how long RTS and/or DTR stay raised. The timer is stopped first because
    ''' AutoReset defaults to True and would repeat this handler.
    ''' </summary>
    Private Sub m_PowerOnTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_PowerOnTimer.Elapsed
        ' Timer Up!

        ' Stop the Timer
        m_PowerOnTimer.Stop()

        ' Remove the RTS and DTR Bits
        m_RemotePowerOnRS232Connection.RtsEnable = False
        ' Both lines are cleared whatever Method was used, so one release path covers DTR, RTS
        ' and RTSandDTR.
        m_RemotePowerOnRS232Connection.DtrEnable = False

        ' Disconnect
        m_RemotePowerOnRS232Connection.Disconnect()
        m_RemotePowerOnRS232Connection.Dispose()
        ' Setting the field to Nothing lets Dispose skip this port once the pulse has
        ' finished.
        m_RemotePowerOnRS232Connection = Nothing


        ' If we were connected, then reconnect
        If m_WasConnectedBeforePowerON Then
            ' Connect to Serial port
            Dim PortParameters As New RS232PortParameters(1200, m_COMPort, False, False, System.IO.Ports.StopBits.One, 8, System.IO.Ports.Handshake.None, System.IO.Ports.Parity.None)

            ' Open the port
            m_RS232.Connect(PortParameters)
        End If

    End Sub


#End Region

End Class
