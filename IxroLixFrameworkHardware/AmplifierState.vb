''' <summary>
''' Holds a snapshot of an amplifier's front panel and operating status: LED states, operate mode,
''' power state, band and antenna, error text, a four-line character display and two measurement
''' readouts. Each property is a plain get/set over its private field, with no validation, no change
''' notification and no locking, so callers that share one instance across threads must coordinate
''' access themselves. The class is marked for both binary and data-contract serialization, and the
''' data contract carries the properties, each tagged DataMember. Deserialization does not run the
''' field initializers, so a received instance holds only what the payload sent, not the defaults
''' below.
''' </summary>
<Serializable()>
<System.Runtime.Serialization.DataContract>
Public Class AmplifierState

    ''' <summary>
    ''' Every LED starts Off, so a new instance shows a dark panel until a status update sets these
    ''' fields.
    ''' </summary>
    Private m_ProtectionLED As LedStatus = LedStatus.Off

    Private m_HeaterLED As LedStatus = LedStatus.Off

    Private m_StandbyLED As LedStatus = LedStatus.Off

    Private m_OperateLED As LedStatus = LedStatus.Off

    Private m_DriveLED As LedStatus = LedStatus.Off

    Private m_PlateLED As LedStatus = LedStatus.Off

    Private m_PowerLED As LedStatus = LedStatus.Off

    ''' <summary>
    ''' A new instance reports Standby rather than the enum's zero-valued member.
    ''' </summary>
    Private m_OperateMode As OperateMode = OperateMode.Standby

    ''' <summary>
    ''' Starts at 0 because it has no initializer, and a 0 here cannot be told apart from a real
    ''' reading of 0.
    ''' </summary>
    Private m_CurrentAirTemp As Integer

    ''' <summary>
    ''' With no initializer, this starts as PowerState's zero-valued member.
    ''' </summary>
    Private m_PowerState As PowerState

    ''' <summary>
    ''' Kept separately from PowerState, and nothing in this class copies one into the other. Code
    ''' that moves PowerState into an error state must store the earlier value here itself if that
    ''' state is to be restored later.
    ''' </summary>
    Private m_PowerStatePriorToError As PowerState

    ''' <summary>
    ''' Assigning Nothing gives the type's default: null if BandSegment is a class, or its zero
    ''' value if it is a structure or enum.
    ''' </summary>
    Private m_Segment As BandSegment = Nothing

    ''' <summary>
    ''' Assigning Nothing to an Integer yields 0, so an antenna that was never set reads as 0.
    ''' </summary>
    Private m_AntennaNumber As Integer = Nothing

    Private m_USRMode As Boolean

    ''' <summary>
    ''' A new instance reports the 160 m band until a caller sets another.
    ''' </summary>
    Private m_Band As FrequencyBand = FrequencyBand.Band160m

    ''' <summary>
    ''' Both error lines have no initializer and start as Nothing, unlike the metric value strings,
    ''' which start empty. Readers should check for null before using them.
    ''' </summary>
    Private m_CurrentErrorMessageLine1 As String

    Private m_CurrentErrorMessageLine2 As String

    Private m_CanConnect As Boolean = False

    Private m_DisplayLine1 As String = "    DISCONNECTED    "

    Private m_DisplayLine2 As String = "                    "

    Private m_DisplayLine3 As String = "                    "

    Private m_DisplayLine4 As String = "                    "

    Private m_IsMeasuring As Boolean = False

    ''' <summary>
    ''' Each metric type is paired by name with a text value below. The types start as the enum's
    ''' zero member and the values as empty strings.
    ''' </summary>
    Private m_MetricA As MeasurementMetricType

    Private m_MetricB As MeasurementMetricType

    Private m_MetricAValue As String = ""

    Private m_MetricBValue As String = ""

    <System.Runtime.Serialization.DataMember()>
    Public Property CanConnect As Boolean
        Get
            Return m_CanConnect
        End Get
        Set(ByVal value As Boolean)

            ' Stored as given; no other member of this class reads or changes this flag.
            m_CanConnect = value

        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property ProtectionLED() As LedStatus
        Get
            Return m_ProtectionLED
        End Get
        Set(ByVal value As LedStatus)
            m_ProtectionLED = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property HeaterLED() As LedStatus
        Get
            Return m_HeaterLED
        End Get
        Set(ByVal value As LedStatus)
            m_HeaterLED = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property StandbyLED() As LedStatus
        Get
            Return m_StandbyLED
        End Get
        Set(ByVal value As LedStatus)
            m_StandbyLED = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property OperateLED() As LedStatus
        Get
            Return m_OperateLED
        End Get
        Set(ByVal value As LedStatus)
            m_OperateLED = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property DriveLED() As LedStatus
        Get
            Return m_DriveLED
        End Get
        Set(ByVal value As LedStatus)
            m_DriveLED = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property PlateLED() As LedStatus
        Get
            Return m_PlateLED
        End Get
        Set(ByVal value As LedStatus)
            m_PlateLED = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property PowerLED() As LedStatus
        Get
            Return m_PowerLED
        End Get
        Set(ByVal value As LedStatus)
            m_PowerLED = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property OperateMode() As OperateMode
        Get
            Return m_OperateMode
        End Get
        Set(ByVal value As OperateMode)
            m_OperateMode = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property CurrentAirTemp() As Integer
        Get
            Return m_CurrentAirTemp
        End Get
        Set(ByVal value As Integer)
            m_CurrentAirTemp = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property PowerState() As PowerState
        Get
            Return m_PowerState
        End Get
        Set(ByVal value As PowerState)
            ' Setting this leaves PowerStatePriorToError and the LED fields untouched, so a caller
            ' must update them itself to keep them consistent.
            m_PowerState = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property PowerStatePriorToError() As PowerState
        Get
            Return m_PowerStatePriorToError
        End Get
        Set(ByVal value As PowerState)
            m_PowerStatePriorToError = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property Segment() As BandSegment
        Get
            Return m_Segment
        End Get
        Set(ByVal value As BandSegment)
            m_Segment = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property AntennaNumber() As Integer
        Get
            Return m_AntennaNumber
        End Get
        Set(ByVal value As Integer)
            ' No range check, so any Integer, including 0 and negatives, is accepted.
            m_AntennaNumber = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property USRMode() As Boolean
        Get
            Return m_USRMode
        End Get
        Set(ByVal value As Boolean)
            m_USRMode = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property Band() As FrequencyBand
        Get
            Return m_Band
        End Get
        Set(ByVal value As FrequencyBand)
            m_Band = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property CurrentErrorMessageLine1() As String
        Get
            Return m_CurrentErrorMessageLine1
        End Get
        Set(ByVal value As String)
            m_CurrentErrorMessageLine1 = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property CurrentErrorMessageLine2() As String
        Get
            Return m_CurrentErrorMessageLine2
        End Get
        Set(ByVal value As String)
            m_CurrentErrorMessageLine2 = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property DisplayLine1() As String
        Get
            Return m_DisplayLine1
        End Get
        Set(ByVal value As String)
            ' Stored as given. Nothing pads or trims the text to the 20-character width the
            ' defaults use, so a caller that needs full-width lines must pad them itself.
            m_DisplayLine1 = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property DisplayLine2() As String
        Get
            Return m_DisplayLine2
        End Get
        Set(ByVal value As String)
            m_DisplayLine2 = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property DisplayLine3() As String
        Get
            Return m_DisplayLine3
        End Get
        Set(ByVal value As String)
            m_DisplayLine3 = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property DisplayLine4() As String
        Get
            Return m_DisplayLine4
        End Get
        Set(ByVal value As String)
            m_DisplayLine4 = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property IsMeasuring() As Boolean
        Get
            Return m_IsMeasuring
        End Get
        Set(ByVal value As Boolean)
            m_IsMeasuring = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property MetricA() As MeasurementMetricType
        Get
            Return m_MetricA
        End Get
        Set(ByVal value As MeasurementMetricType)
            ' Changing the metric type does not clear MetricAValue, so a caller should update both
            ' together to avoid showing a stale reading under a new label.
            m_MetricA = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property MetricB() As MeasurementMetricType
        Get
            Return m_MetricB
        End Get
        Set(ByVal value As MeasurementMetricType)
            m_MetricB = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property MetricAValue() As String
        Get
            Return m_MetricAValue
        End Get
        Set(ByVal value As String)
            ' Held as preformatted text rather than a number; no parsing or unit handling happens
            ' here.
            m_MetricAValue = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property MetricBValue() As String
        Get
            Return m_MetricBValue
        End Get
        Set(ByVal value As String)
            m_MetricBValue = value
        End Set
    End Property


End Class
