' Holds the eight serial settings that RS232Port.Connect copies onto its SerialPort. Values are
' stored without checks, so an out-of-range value surfaces only when Connect assigns it, outside
' that method's Try.
Imports System.IO.Ports

Public Class RS232PortParameters
    ''' <summary>
    ''' Must be positive; SerialPort throws ArgumentOutOfRangeException for zero or less when
    ''' Connect sets it.
    ''' </summary>
    Private m_BaudRate As Integer
    Private m_PortName As String
    Private m_DtrEnable As Boolean
    Private m_RtsEnable As Boolean
    Private m_StopBits As StopBits
    ''' <summary>
    ''' SerialPort accepts 5 to 8 data bits; other values throw when Connect applies them.
    ''' </summary>
    Private m_DataBits As Integer
    Private m_Handshake As Handshake
    Private m_Parity As Parity

    Public Property BaudRate() As Integer
        Get
            Return m_BaudRate
        End Get
        Set(ByVal value As Integer)
            m_BaudRate = value
        End Set
    End Property
    ''' <summary>
    ''' RS232Port.ForcePortClosed compares this name with others while ignoring case.
    ''' </summary>
    Public Property PortName() As String
        Get
            Return m_PortName
        End Get
        Set(ByVal value As String)
            m_PortName = value
        End Set
    End Property
    Public Property DtrEnable() As Boolean
        Get
            Return m_DtrEnable
        End Get
        Set(ByVal value As Boolean)
            m_DtrEnable = value
        End Set
    End Property
    Public Property RtsEnable() As Boolean
        Get
            Return m_RtsEnable
        End Get
        Set(ByVal value As Boolean)
            m_RtsEnable = value
        End Set
    End Property
    Public Property StopBits() As StopBits
        Get
            Return m_StopBits
        End Get
        Set(ByVal value As StopBits)
            m_StopBits = value
        End Set
    End Property
    Public Property DataBits() As Integer
        Get
            Return m_DataBits
        End Get
        Set(ByVal value As Integer)
            m_DataBits = value
        End Set
    End Property
    Public Property Handshake() As Handshake
        Get
            Return m_Handshake
        End Get
        Set(ByVal value As Handshake)
            m_Handshake = value
        End Set
    End Property
    Public Property Parity() As Parity
        Get
            Return m_Parity
        End Get
        Set(ByVal value As Parity)
            m_Parity = value
        End Set
    End Property
    ''' <summary>
    ''' Arguments come in the order BaudRate, PortName, DtrEnable, RtsEnable, StopBits, DataBits,
    ''' Handshake, Parity. For example, 9600, "COM1", False, False, StopBits.One, 8, Handshake.None,
    ''' Parity.None gives a common 8-N-1 setup.
    ''' </summary>
    Public Sub New(ByVal BaudRate As Integer, ByVal PortName As String, ByVal DtrEnable As Boolean, ByVal RtsEnable As Boolean, ByVal StopBits As StopBits, ByVal DataBits As Integer, ByVal Handshake As Handshake, ByVal Parity As Parity)
        m_BaudRate = BaudRate
        m_PortName = PortName
        m_DtrEnable = DtrEnable
        m_RtsEnable = RtsEnable
        m_StopBits = StopBits
        m_DataBits = DataBits
        m_Handshake = Handshake
        m_Parity = Parity
    End Sub
End Class
