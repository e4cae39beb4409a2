' Mutable holder for one LED's position and radius, both zero until set; Location returns a copy
' of the Point, so changing X on the result leaves this object unchanged.
Option Strict On

Friend Class LedProperty
  Private m_Location As System.Drawing.Point
  Private m_Radius As Integer

  Public Sub New()
    m_Location.X = 0
    m_Location.Y = 0
    m_Radius = 0
  End Sub

  Public Property Location() As Point
    Get
      Return m_Location
    End Get
    Set(ByVal value As Point)
      m_Location = value
    End Set
  End Property

  Public Property Radius() As Integer
    Get
      Return m_Radius
    End Get
    Set(ByVal value As Integer)
      m_Radius = value
    End Set
  End Property

End Class
