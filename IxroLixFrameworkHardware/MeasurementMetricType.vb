Imports System
Imports System.Runtime.Serialization

''' <summary>
''' Denotes measurable items that can be reported on by the VELDANIA 2000A Amplifier. Not all
''' amplifiers will support measurement of all metrics. Consult the VELDANIA 2000A Amplifier manual
''' to determine the correct device to use.
''' </summary>
''' <remarks></remarks>
<DataContract()> Public Enum MeasurementMetricType
  ''' <summary>
  ''' The C Bias value.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Bias
  ''' <summary>
  ''' The DC Input value (only supported on systems with theSolid State Drive (SSD) option).
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> DCInput
  ''' <summary>
  ''' The Driver value.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Drive
  ''' <summary>
  ''' The Frequency value.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> Frequency
  ''' <summary>
  ''' The Forward Power level.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> ForwardPower
  ''' <summary>
  ''' The Filament Voltage value.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> FilamentVoltage
  ''' <summary>
  ''' The Power Gain value.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> PowerGain
  ''' <summary>
  ''' The HV value.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> HV
  ''' <summary>
  ''' The IF (Screen Grid) current of the Front Tube.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> IFFrontTube
  ''' <summary>
  ''' The IF (Screen Grid) current of the Rear Tube.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> IFRearTube
  ''' <summary>
  ''' The Grid Current value.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> GridCurrent
  ''' <summary>
  ''' The Plate Current value.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> PlateCurrent
  ''' <summary>
  ''' The Scren Current value.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> ScreenCurrent
  ''' <summary>
  ''' The mains input voltage.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> MainsVoltage
  ''' <summary>
  ''' The Plate RF Voltage value.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> PlateRFVoltage
  ''' <summary>
  ''' The Reflected Power level.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> ReflectedPower
  ''' <summary>
  ''' The Screen Voltage value.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> ScreenVoltage
  ''' <summary>
  ''' The Front Tube temperature.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> FrontTubeTemp
  ''' <summary>
  ''' The Rear Tube temperature.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> RearTubeTemp
  ''' <summary>
  ''' The measured VSWR.
  ''' </summary>
  ''' <remarks></remarks>
  <EnumMember()> VSWR
End Enum
