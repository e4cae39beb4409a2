Imports System
Imports System.Collections.Generic
Imports System.Runtime.Serialization

''' <summary>
''' Provides a map of ranges of frequencies to bands.
''' </summary>
''' <remarks></remarks>
<Serializable(), _
DataContract()> Public Class BandSegment

#Region "Private Member Variables"
  ''' <summary>
  ''' A shared, fixed table of 250 segments keyed 0 to 249. The shared constructor builds it once,
  ''' before any member is used.
  ''' </summary>
  Private Shared s_Segments As Dictionary(Of Integer, BandSegment)
  Private m_SegmentID As Integer
  Private m_LowerFrequencyKhz As Integer
  Private m_UpperFrequencyKhz As Integer
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Initializes the IxroLix.Framework.Hardware.BandSegment class.
  ''' </summary>
  ''' <remarks></remarks>
  Shared Sub New()
    'Generate Segments
    GenerateSegments()
  End Sub

  ''' <summary>
  ''' Initializes a new instance of the IxroLix.Framework.Hardware.BandSegment class.
  ''' </summary>
  ''' <param name="pSegmentID">The ID of the segment.</param>
  ''' <param name="pLowerFrequency">The lower extents of the frequencies contained within the segment.</param>
  ''' <param name="pUpperFrequency">The upper extents of the frequencies contained within the segment.</param>
  ''' <remarks></remarks>
  Private Sub New(ByVal pSegmentID As Integer, ByVal pLowerFrequency As Integer, _
                  ByVal pUpperFrequency As Integer)
    m_SegmentID = pSegmentID
    m_LowerFrequencyKhz = pLowerFrequency
    m_UpperFrequencyKhz = pUpperFrequency
  End Sub
#End Region

#Region "Public Access to Segments"
  ''' <summary>
  ''' The ID of the segment.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <DataMember()> Public Property SegmentID() As Integer
    Get
      Return m_SegmentID
    End Get
    Set(ByVal value As Integer)
      m_SegmentID = value
    End Set
  End Property

  ''' <summary>
  ''' The lower extents of the frequencies contained within the segment.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <DataMember()> Public Property LowerFrequency() As Integer
    Get
      Return m_LowerFrequencyKhz
    End Get
    Set(ByVal value As Integer)
      m_LowerFrequencyKhz = value
    End Set
  End Property

  ''' <summary>
  ''' The upper extents of the frequencies contained within the segment.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <DataMember()> Public Property UpperFrequency() As Integer
    Get
      Return m_UpperFrequencyKhz
    End Get
    Set(ByVal value As Integer)
      m_UpperFrequencyKhz = value
    End Set
  End Property

  ''' <summary>
  ''' Returns a segment based on its ID.
  ''' </summary>
  ''' <param name="ID"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function GetSegment(ByVal ID As Integer) As BandSegment
    ' IDs outside 0 to 249 are not keys, so the Dictionary indexer throws KeyNotFoundException.
    Return s_Segments(ID)
  End Function

  ''' <summary>
  ''' Returns the segment that contains the given frequency.
  ''' </summary>
  ''' <param name="FrequencyKhz">The frequency value.</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function GetSegmentFromFrequency(ByVal FrequencyKhz As Integer) As BandSegment
    For Each s As KeyValuePair(Of Integer, BandSegment) In s_Segments
      ' Both bounds are inclusive and neighbouring segments share a boundary. A value such as
      ' 2150 kHz therefore matches two segments, and the first one enumerated wins.
      If (FrequencyKhz >= s.Value.LowerFrequency And FrequencyKhz <= s.Value.UpperFrequency) Then
        Return s.Value
      End If
    Next

    ' Reached for frequencies below 1750 kHz or above 30000 kHz, so callers must handle Nothing.
    Return Nothing
  End Function
#End Region

#Region "Private Methods"
  Private Shared Sub GenerateSegments()
    s_Segments = New Dictionary(Of Integer, BandSegment)

    Dim lowerFrequency, upperFrequency, stepSize, segmentID As Integer
    ' stepSize starts at 0 and is set only when lowerFrequency exactly equals a case value. The
    ' start must therefore be a case value; any other start adds zero forever and the loop never
    ' ends.
    lowerFrequency = 1750
    upperFrequency = 0
    segmentID = 0

    While upperFrequency <> 30000
      ' Each step must land exactly on the next case value, or the old step carries on. For
      ' example, 25 kHz steps reach 2150 after 16 segments, and 50 kHz steps reach 5000 after 57
      ' more.
      Select Case lowerFrequency
        Case 1750
          stepSize = 25
        Case 2150
          stepSize = 50
        Case 5000
          stepSize = 100
        Case 15000
          stepSize = 150
        Case 21900
          stepSize = 200
        Case 22500
          stepSize = 250
        Case 26500
          stepSize = 300
      End Select

      upperFrequency = lowerFrequency + stepSize
      ' 300 kHz steps from 26500 miss 30000 (29800 + 300 = 30100), so the last segment is
      ' clipped to 29800 to 30000. Without this clip the loop never ends.
      If (upperFrequency > 30000) Then
        upperFrequency = 30000
      End If

      s_Segments.Add(segmentID, New BandSegment(segmentID, lowerFrequency, upperFrequency))
      segmentID = segmentID + 1
      lowerFrequency = upperFrequency
    End While
  End Sub
#End Region

End Class
