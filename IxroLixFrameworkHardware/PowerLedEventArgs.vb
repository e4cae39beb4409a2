Imports System
Imports System.Runtime.Serialization

''' <summary>
''' Used to signal changes in the regular reading of the power LEDs, forward or reflected power.
''' </summary>
''' <remarks></remarks>
<DataContract()> Public Class PowerLedEventArgs
  Inherits EventArgs

#Region "Private Member Variables"
  ''' <summary>
  ''' The field is not a DataMember; only the Level property is, so the property name is what
  ''' crosses the WCF callbacks.
  ''' </summary>
  Private m_Level As Integer
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Initializes a new instance of the IxroLix.Framework.Hardware.PowerLedEventArgs class.
  ''' </summary>
  ''' <param name="Level">The value of the led power reading.</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal Level As Integer)
    ' Level is stored as given, with no range check.
    m_Level = Level
  End Sub
#End Region

#Region "Events Data"
  ''' <summary>
  ''' The value of the led power reading.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <DataMember()> Public Property Level() As Integer
    Get
      Return m_Level
    End Get
    Set(ByVal value As Integer)
      m_Level = value
    End Set
  End Property
#End Region

End Class
