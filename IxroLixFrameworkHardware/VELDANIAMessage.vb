Imports System
Imports System.Runtime.Serialization

''' <summary>
''' Parses one raw frame from the amplifier link. A single byte is a power LED reading; longer
''' frames are destination, source, type, then parameters.
''' </summary>
Friend Class VELDANIAMessage

#Region "Private Member Variables"
  Private m_MessageData() As Byte
  Private m_SourceAddress As Integer
  Private m_DestinationAddress As Integer
  Private m_Parameters() As Byte
  Private m_MessageType As String = ""
#End Region

#Region "Constructors"
  Public Sub New(ByVal MessageData() As Byte)
    If (MessageData Is Nothing) Then
      Throw New ArgumentNullException("MessageData")
    End If

    ' The caller's array is kept, not copied, so later changes to it show through MessageData and,
    ' for LED frames, through Parameters.
    m_MessageData = MessageData

    'Check for Interface messages
    If (m_MessageData.Length = 1) Then

      If (m_MessageData(0) >= Constants.FORWARD_POWER_LED_MESSAGE_LOWESTVALUE And m_MessageData(0) <= Constants.FORWARD_POWER_LED_MESSAGE_HIGHESTVALUE) Then
            ' Matches values 128 to 144 inclusive. Parameters shares the one-byte array, the
            ' source is 0 and the destination is broadcast 255.
            m_Parameters = m_MessageData
            m_SourceAddress = 0
            m_DestinationAddress = Constants.ACOMNETWORK_BROADCAST_ADDRESS
            m_MessageType = "FORWARDPOWERLED"
          ElseIf (m_MessageData(0) >= Constants.REFLECTED_POWER_LED_MESSAGE_LOWESTVALUE And m_MessageData(0) <= Constants.REFLECTED_POWER_LED_MESSAGE_HIGHESTVALUE) Then
            m_Parameters = m_MessageData
            m_SourceAddress = 0
            m_DestinationAddress = Constants.ACOMNETWORK_BROADCAST_ADDRESS
            m_MessageType = "REFLECTEDPOWERLED"
      End If

      ' Any other single byte leaves MessageType empty, Parameters Nothing and both addresses 0.
      Exit Sub
    End If

    Dim FirstParameter As Integer = 0
    m_SourceAddress = m_MessageData(1)
    m_DestinationAddress = m_MessageData(0)
    ' A two-byte frame carries addresses only, so MessageType stays empty and Parameters stays
    ' Nothing.
    If (m_MessageData.Length < 3) Then
      Exit Sub
    End If

    Dim MsgType As String = Chr(m_MessageData(2))
    FirstParameter = 3
    Select Case MsgType
      ' These letters take the following byte, where there is one, as a second type character. M
      ' does so only when the next character is also M, giving MM.
      Case "G", "W", "X", "Y"
        If (m_MessageData.Length > 3) Then
          MsgType = MsgType & Chr(m_MessageData(3))
          FirstParameter = 4
        End If
      Case "M"
        If (m_MessageData.Length > 3 AndAlso Chr(m_MessageData(3)) = "M") Then
          MsgType = MsgType & Chr(m_MessageData(3))
          FirstParameter = 4
        End If
      Case Else
    End Select

    m_MessageType = MsgType

    If (m_MessageData.Length > 3) Then
      ' Parameters run from index FirstParameter to the end. For example, a 7-byte frame with a
      ' two-letter type (FirstParameter = 4) gives 3 parameter bytes, and a 4-byte frame gives an
      ' empty array.
      ReDim m_Parameters((m_MessageData.Length - FirstParameter) - 1)
      Array.Copy(m_MessageData, FirstParameter, m_Parameters, 0, m_Parameters.Length)
    End If
  End Sub
#End Region

#Region "Public Access to the Message"
  Public ReadOnly Property MessageType() As String
    Get
      Return m_MessageType
    End Get
  End Property

  Public ReadOnly Property Parameters() As Byte()
    Get
      Return m_Parameters
    End Get
  End Property

  Public ReadOnly Property SourceAddress() As Integer
    Get
      Return m_SourceAddress
    End Get
  End Property

  Public ReadOnly Property DestinationAddress() As Integer
    Get
      Return m_DestinationAddress
    End Get
  End Property

  Public ReadOnly Property MessageData() As Byte()
    Get
      Return m_MessageData
    End Get
  End Property
#End Region

End Class

#Region "Message Exception"
''' <summary>
''' Thrown when there is a problem with an VELDANIA 2000A Message.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class VeldaniaMessageException : Inherits Exception

#Region "Constructors"
  ''' <summary>
  ''' Initializes a new instance of the IxroLix.Framework.Hardware.VeldaniaMessageException class.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' Initializes a new instance of the IxroLix.Framework.Hardware.VeldaniaMessageException class.
  ''' </summary>
  ''' <param name="message">A textual description of the exception that gives most importantly 
  ''' what caused it and where it occured.</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal message As String)
    MyBase.New(message)
  End Sub

  ''' <summary>
  ''' Initializes a new instance of the IxroLix.Framework.Hardware.VeldaniaMessageException class with
  ''' a reference to the inner exception that is wrapped.
  ''' </summary>
  ''' <param name="message">A textual description of the exception that gives most importantly what
  ''' why caused it and where it occured.</param>
  ''' <param name="innerException">The inner exception reference.</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal message As String, ByVal innerException As Exception)
    MyBase.New(message, innerException)
  End Sub

  ''' <summary>
  ''' Initializes a new instance of the IxroLix.Framework.Hardware.VeldaniaMessageException class.
  ''' </summary>
  ''' <param name="info">The SerializationInfo that holds the formatted data from the exception, together
  ''' with the destination for the serialization.</param>
  ''' <param name="context">The StreamingContext that holds the formatted data from the exception, together
  ''' with the context of the serialization.</param>
  ''' <remarks></remarks>
  Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As StreamingContext)
    MyBase.New(info, context)
  End Sub
#End Region

End Class
#End Region
