Imports System
Imports System.Runtime.Serialization

''' <summary>
''' Display the state of a LED.
''' </summary>
''' <remarks></remarks>
<DataContract()> Public Enum LedStatus
  ''' <summary>
  ''' The LED is turned off.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Off
  ''' <summary>
  ''' The LED is blinking.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Blinking
  ''' <summary>
  ''' The LED is turned on.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> [On]
End Enum
