Imports System
Imports System.Runtime.Serialization

''' <summary>
''' The amateur frequency bands supported by the amplifier.
''' </summary>
''' <remarks></remarks>
<DataContract(), _
System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1008:EnumsShouldHaveZeroValue")> Public Enum FrequencyBand
  ''' <summary>
  ''' The 160 metre band.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Band160m = 1
  ''' <summary>
  ''' The 80 metre band.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Band80m = 2
  ''' <summary>
  ''' The 40 metre band.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Band40m = 3
  ''' <summary>
  ''' The 30 metre band.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Band30m = 4
  ''' <summary>
  ''' The 20 metre band.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Band20m = 5
  ''' <summary>
  ''' The 17 metre band.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Band17m = 6
  ''' <summary>
  ''' The 15 metre band.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Band15m = 7
  ''' <summary>
  ''' The 12 metre band.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Band12m = 8
  ''' <summary>
  ''' The 10 metre band.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Band10m = 9
End Enum
