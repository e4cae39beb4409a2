''' <summary>
''' Holds fixed integer limits for message handling: VELDANIAMessage treats a one-byte frame as a
''' forward or reflected power LED reading when its value lies inclusively within that LED's
''' lowest-to-highest pair, addressing it to the broadcast value.
''' </summary>
Friend NotInheritable Class Constants
  Friend Const LOWEST_AMPLIFIER_ADDRESS As Integer = 64
  Friend Const HIGHEST_AMPLIFIER_ADDRESS As Integer = 79
  Friend Const LOWEST_PCCONTROLLER_ADDRESS As Integer = 112
  Friend Const HIGHEST_PCCONTROLLER_ADDRESS As Integer = 127
  Friend Const FORWARD_POWER_LED_MESSAGE_LOWESTVALUE As Integer = 128 '&H80
  Friend Const FORWARD_POWER_LED_MESSAGE_HIGHESTVALUE As Integer = 144 '&H90
  Friend Const REFLECTED_POWER_LED_MESSAGE_LOWESTVALUE As Integer = 160
  Friend Const REFLECTED_POWER_LED_MESSAGE_HIGHESTVALUE As Integer = 168
  Friend Const ACOMNETWORK_BROADCAST_ADDRESS As Integer = 255

  Private Sub New()
  End Sub
End Class
