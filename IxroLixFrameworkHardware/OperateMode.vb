Imports System
Imports System.Runtime.Serialization

''' <summary>
''' Denotes if the amplifier is in operating or standby mode.
''' </summary>
''' <remarks></remarks>
<DataContract()> Public Enum OperateMode
  ''' <summary>
  ''' The amplifier is in Operate mode.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Operate
  ''' <summary>
  ''' The amplifier is in standby mode.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Standby
End Enum
