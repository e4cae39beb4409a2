Imports System

''' <summary>
''' Used when a hardware error has occured.
''' </summary>
''' <remarks></remarks>
Public Class ErrorEventArgs
  Inherits EventArgs

#Region "Private Member Variables"
  Private m_Message As String
  ''' <summary>
  ''' ParameterType says how to read ParameterValue: DegC means degrees Celsius, Watts means
  ''' power, and None means the value carries no measurement.
  ''' </summary>
  Private m_ParameterType As ErrorParameterType
  ''' <summary>
  ''' Kept as text, not a number, so any parsing and range handling is left to the handler.
  ''' </summary>
  Private m_ParameterValue As String
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Initializes a new instance of the IxroLix.Framework.Hardware.ErrorEventArgs class.
  ''' </summary>
  ''' <param name="Message">The error message.</param>
  ''' <param name="ParameterType">The type of parameter that is being reported on.</param>
  ''' <param name="ParameterValue">The value of the parameter that is being reported on.</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal Message As String, ByVal ParameterType As ErrorParameterType, ByVal ParameterValue As String)
    ' Each argument is stored as given, including Nothing for either string.
    m_Message = Message
    m_ParameterType = ParameterType
    m_ParameterValue = ParameterValue
  End Sub
#End Region

#Region "Events Data"
  ''' <summary>
  ''' The error message.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Message() As String
    Get
      Return m_Message
    End Get
    Set(ByVal value As String)
      m_Message = value
    End Set
  End Property

  ''' <summary>
  ''' The type of parameter that is being reported on.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property ParameterType() As ErrorParameterType
    Get
      Return m_ParameterType
    End Get
    Set(ByVal value As ErrorParameterType)
      m_ParameterType = value
    End Set
  End Property

  ''' <summary>
  ''' The value of the parameter that is being reported on.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property ParameterValue() As String
    Get
      Return m_ParameterValue
    End Get
    Set(ByVal value As String)
      m_ParameterValue = value
    End Set
  End Property
#End Region

End Class
