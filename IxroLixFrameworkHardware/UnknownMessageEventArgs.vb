Imports System

''' <summary>
''' Used to report that an unknown message has been recieved from the VELDANIA 2000A Amplifier.
''' </summary>
''' <remarks></remarks>
Public Class UnknownMessageEventArgs
  Inherits EventArgs

#Region "Private Member Variables"
  ''' <summary>
  ''' Holds the unrecognised message as text, stored as given; nothing here checks for Nothing or
  ''' an empty string.
  ''' </summary>
  Private m_Message As String
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Initializes a new instance of the IxroLix.Framework.Hardware.UnknownMessageEventArgs class.
  ''' </summary>
  ''' <param name="Message">The unknown message.</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal Message As String)
    m_Message = Message
  End Sub
#End Region

#Region "Events Data"
  ''' <summary>
  ''' The unknown message.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Message() As String
    Get
      Return m_Message
    End Get
    Set(ByVal value As String)
      ' The setter is public, so a handler may replace the text seen by later handlers.
      m_Message = value
    End Set
  End Property
#End Region

End Class
