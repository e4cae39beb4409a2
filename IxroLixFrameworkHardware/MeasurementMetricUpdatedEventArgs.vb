Imports System

''' <summary>
''' Used to signal that a measurement metric has changed.
''' </summary>
''' <remarks></remarks>
Public Class MeasurementMetricUpdatedEventArgs
  Inherits EventArgs

#Region "Private Member Variables"
  Private m_Metric As MeasurementMetricType
  ''' <summary>
  ''' Every metric arrives as text, whatever its kind. Frequency, VSWR and temperatures alike need
  ''' parsing by the handler, and Metric is the only clue to the units.
  ''' </summary>
  Private m_Value As String
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Initializes a new instance of the IxroLix.Framework.Hardware.MeasurementMetricUpdatedEventArgs class.
  ''' </summary>
  ''' <param name="Metric">The measurement metric that has been changed.</param>
  ''' <param name="Value">The new value of the measurement metric.</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal Metric As MeasurementMetricType, ByVal Value As String)
    ' Metric and Value are stored without checking that the text suits the metric.
    m_Metric = Metric
    m_Value = Value
  End Sub
#End Region

#Region "Events Data"
  ''' <summary>
  ''' The measurement metric that has been changed.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Metric() As MeasurementMetricType
    Get
      Return m_Metric
    End Get
    Set(ByVal value As MeasurementMetricType)
      m_Metric = value
    End Set
  End Property

  ''' <summary>
  ''' The new value of the measurement metric.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Value() As String
    Get
      Return m_Value
    End Get
    Set(ByVal value As String)
      m_Value = value
    End Set
  End Property
#End Region

End Class
