Imports System
Imports System.Runtime.Serialization

''' <summary>
''' Describes the main state of the amplifier during the power cycling process.
''' </summary>
''' <remarks></remarks>
<DataContract()> Public Enum PowerState
  ''' <summary>
  ''' The amplifier is pycically powered off and no measurements are being taken.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Disconnected
  ''' <summary>
  ''' A attempt is being made to establish an active connection.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Connecting
  ''' <summary>
  ''' An active connection has been established.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Connected
  ''' <summary>
  ''' The system is being powered on.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> PoweringOn
  ''' <summary>
  ''' The system is being powered off.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> PoweringOff
  ''' <summary>
  ''' The amplifier is in the cool down process before moving to the fully off state.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> PoweringOffCoolingTubes
  ''' <summary>
  ''' The amplifier is powered off and no meauserement are taken.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> PoweredOff
  ''' <summary>
  ''' An error has occured and the amplifier should now be in a error state.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> ErrorState
End Enum
