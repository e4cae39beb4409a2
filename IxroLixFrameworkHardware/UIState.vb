Imports System
Imports System.Runtime.Serialization

''' <summary>
''' Controls the enablemant of UI components based on a particular state machine transition start or end.
''' </summary>
<DataContract()> Public Class UIState

#Region "Private Member Variables"
  ''' <summary>
  ''' The defaults enable only Connect, matching a disconnected amplifier; every other action starts
  ''' disabled.
  ''' </summary>
  Private m_Connect_Enabled As Boolean = True
  ''' <summary>
  ''' DataContractSerializer runs neither these initialisers nor any constructor, so a member
  ''' missing from incoming data stays False, ConnectEnabled included.
  ''' </summary>
  Private m_Disconnect_Enabled As Boolean = False
  ''' <summary>
  ''' The object is a snapshot returned by GetUIState and does not update itself, so clients fetch a
  ''' new one after each state change.
  ''' </summary>
  Private m_OperateStandby_Enabled As Boolean = False
  Private m_OnOff_Enabled As Boolean = False
  ''' <summary>
  ''' Ten antenna flags, 0 to 9, one for each SelectAntenna operation of IStateManager.
  ''' </summary>
  Private m_Antenna0_Enabled As Boolean = False
  Private m_Antenna1_Enabled As Boolean = False
  Private m_Antenna2_Enabled As Boolean = False
  Private m_Antenna3_Enabled As Boolean = False
  Private m_Antenna4_Enabled As Boolean = False
  Private m_Antenna5_Enabled As Boolean = False
  Private m_Antenna6_Enabled As Boolean = False
  Private m_Antenna7_Enabled As Boolean = False
  Private m_Antenna8_Enabled As Boolean = False
  Private m_Antenna9_Enabled As Boolean = False
  ''' <summary>
  ''' Start and stop measuring are separate flags. Nothing here keeps them opposite, so whoever
  ''' builds the state must set both.
  ''' </summary>
  Private m_StartMeasuring_Enabled As Boolean = False
  Private m_StopMeasuring_Enabled As Boolean = False
  ''' <summary>
  ''' A and B follow the two metrics of StartMeasuring and of SetMetricA and SetMetricB.
  ''' </summary>
  Private m_MetricASelection_Enabled As Boolean = False
  Private m_MetricBSelection_Enabled As Boolean = False
#End Region

#Region "Public Access to UIState"

  ''' <summary>
  ''' Denotes is the connect function is available.
  ''' </summary>
  <DataMember()> Public Property ConnectEnabled() As Boolean
    Get
      ' Each DataMember takes its property name as the wire name, so renaming a property breaks
      ' remote clients that use the old name.
      Return m_Connect_Enabled
    End Get
    Set(ByVal value As Boolean)
      ' Setters accept any combination; nothing here checks that Connect and Disconnect differ.
      m_Connect_Enabled = value
    End Set
  End Property

  ''' <summary>
  ''' Denotes is the disconnect function is available.
  ''' </summary>
  <DataMember()> Public Property DisconnectEnabled() As Boolean
    Get
      Return m_Disconnect_Enabled
    End Get
    Set(ByVal value As Boolean)
      m_Disconnect_Enabled = value
    End Set
  End Property

  ''' <summary>
  ''' Denotes is the operate standby function is available.
  ''' </summary>
  <DataMember()> Public Property OperateStandbyEnabled() As Boolean
    Get
      Return m_OperateStandby_Enabled
    End Get
    Set(ByVal value As Boolean)
      m_OperateStandby_Enabled = value
    End Set
  End Property

  ''' <summary>
  ''' Denotes is the on/off functioin is available.
  ''' </summary>
  <DataMember()> Public Property OnOffEnabled() As Boolean
    Get
      Return m_OnOff_Enabled
    End Get
    Set(ByVal value As Boolean)
      m_OnOff_Enabled = value
    End Set
  End Property

  ''' <summary>
  ''' Denotes is the select antenna 0 function is available.
  ''' </summary>
  <DataMember()> Public Property Antenna0Enabled() As Boolean
    Get
      ' Antenna flags are independent, so any number may be enabled at once.
      Return m_Antenna0_Enabled
    End Get
    Set(ByVal value As Boolean)
      m_Antenna0_Enabled = value
    End Set
  End Property

  ''' <summary>
  ''' Denotes is the select antenna 1 function is available.
  ''' </summary>
  <DataMember()> Public Property Antenna1Enabled() As Boolean
    Get
      Return m_Antenna1_Enabled
    End Get
    Set(ByVal value As Boolean)
      m_Antenna1_Enabled = value
    End Set
  End Property

  ''' <summary>
  ''' Denotes is the select antenna 2 function is available.
  ''' </summary>
  <DataMember()> Public Property Antenna2Enabled() As Boolean
    Get
      Return m_Antenna2_Enabled
    End Get
    Set(ByVal value As Boolean)
      m_Antenna2_Enabled = value
    End Set
  End Property

  ''' <summary>
  ''' Denotes is the select antenna 3 function is available.
  ''' </summary>
  <DataMember()> Public Property Antenna3Enabled() As Boolean
    Get
      Return m_Antenna3_Enabled
    End Get
    Set(ByVal value As Boolean)
      m_Antenna3_Enabled = value
    End Set
  End Property

  ''' <summary>
  ''' Denotes is the select antenna 4 function is available.
  ''' </summary>
  <DataMember()> Public Property Antenna4Enabled() As Boolean
    Get
      Return m_Antenna4_Enabled
    End Get
    Set(ByVal value As Boolean)
      m_Antenna4_Enabled = value
    End Set
  End Property

  ''' <summary>
  ''' Denotes is the select antenna 5 function is available.
  ''' </summary>
  <DataMember()> Public Property Antenna5Enabled() As Boolean
    Get
      Return m_Antenna5_Enabled
    End Get
    Set(ByVal value As Boolean)
      m_Antenna5_Enabled = value
    End Set
  End Property

  ''' <summary>
  ''' Denotes is the select antenna 6 function is available.
  ''' </summary>
  <DataMember()> Public Property Antenna6Enabled() As Boolean
    Get
      Return m_Antenna6_Enabled
    End Get
    Set(ByVal value As Boolean)
      m_Antenna6_Enabled = value
    End Set
  End Property

  ''' <summary>
  ''' Denotes is the select antenna 7 function is available.
  ''' </summary>
  <DataMember()> Public Property Antenna7Enabled() As Boolean
    Get
      Return m_Antenna7_Enabled
    End Get
    Set(ByVal value As Boolean)
      m_Antenna7_Enabled = value
    End Set
  End Property

  ''' <summary>
  ''' Denotes is the select antenna 8 function is available.
  ''' </summary>
  <DataMember()> Public Property Antenna8Enabled() As Boolean
    Get
      Return m_Antenna8_Enabled
    End Get
    Set(ByVal value As Boolean)
      m_Antenna8_Enabled = value
    End Set
  End Property

  ''' <summary>
  ''' Denotes is the select antenna 9 function is available.
  ''' </summary>
  <DataMember()> Public Property Antenna9Enabled() As Boolean
    Get
      Return m_Antenna9_Enabled
    End Get
    Set(ByVal value As Boolean)
      m_Antenna9_Enabled = value
    End Set
  End Property

  ''' <summary>
  ''' Denotes is the start measuring function is available.
  ''' </summary>
  <DataMember()> Public Property StartMeasuringEnabled() As Boolean
    Get
      Return m_StartMeasuring_Enabled
    End Get
    Set(ByVal value As Boolean)
      m_StartMeasuring_Enabled = value
    End Set
  End Property

  ''' <summary>
  ''' Denotes is the stop measuring function is available.
  ''' </summary>
  <DataMember()> Public Property StopMeasuringEnabled() As Boolean
    Get
      Return m_StopMeasuring_Enabled
    End Get
    Set(ByVal value As Boolean)
      m_StopMeasuring_Enabled = value
    End Set
  End Property

  ''' <summary>
  ''' Denotes is the metric select function is available.
  ''' </summary>
  <DataMember()> Public Property MetricASelectionEnabled() As Boolean
    Get
      ' The metric A and B flags are set separately, so one metric can be selectable while the
      ' other is not.
      Return m_MetricASelection_Enabled
    End Get
    Set(ByVal value As Boolean)
      m_MetricASelection_Enabled = value
    End Set
  End Property

  ''' <summary>
  ''' Denotes is the metric B select function is available.
  ''' </summary>
  <DataMember()> Public Property MetricBSelectionEnabled() As Boolean
    Get
      Return m_MetricBSelection_Enabled
    End Get
    Set(ByVal value As Boolean)
      m_MetricBSelection_Enabled = value
    End Set
  End Property
#End Region

End Class
