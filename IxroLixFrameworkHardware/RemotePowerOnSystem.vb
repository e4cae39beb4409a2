Imports System
Imports System.Runtime.Serialization

''' <summary>
''' Denotes the mechanism the amplifier will use for waking the VELDANIA 2000A from power off.
''' </summary>
''' <remarks></remarks>
<DataContract()> Public Enum RemotePowerOnSystem
  ''' <summary>
  ''' The RTS (pin 7 on the serial port) will be used to turn the VELDANIA 2000A on and off.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> RTS
  ''' <summary>
  ''' The DTR (pin 4 on the serial port) will be used to turn the VELDANIA 2000A on and off.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> DTR
  ''' <summary>
  ''' Both the RTS and DTR (pins 7 and 4 respectively on the serial port) will be used to turn the VELDANIA 2000A on and off.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> RTSandDTR
End Enum
