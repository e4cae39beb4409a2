''' <summary>
''' The Mini front panel enlarged: its controls, their fonts, the LED display and the meters' LEDs
''' scaled by one factor.
''' </summary>
Public Class ControlPanelLarge
    Inherits ControlPanelMini

    Private Const SCALE_FACTOR As Single = 1.5!

    Public Sub New()
        Scale(New SizeF(SCALE_FACTOR, SCALE_FACTOR))
        For Each Item As Control In Controls
            Item.Font = New Font(Item.Font.FontFamily, Item.Font.Size * SCALE_FACTOR, Item.Font.Style)
        Next
        ' A meter sizes itself from its LEDs.
        For Each Meter As LEDMeter In New LEDMeter() {meterForwardPower, meterReflectedPower}
            Meter.LedSize = New Size(CInt(Meter.LedSize.Width * SCALE_FACTOR), CInt(Meter.LedSize.Height * SCALE_FACTOR))
            Meter.LedSpace = CInt(Meter.LedSpace * SCALE_FACTOR)
        Next
    End Sub
End Class
