''' <summary>
''' Plain value types describing LED dot-matrix symbols: a symbol pairs a numeric code and a
''' description with a two-dimensional on/off grid, symbols group into named fonts, and fonts group
''' into a collection. LedOnLine pairs a line number with a string of lit LEDs. Because these are
''' structures, copies share the same array and list references.
''' </summary>
Friend Structure LedOnLine
  Public LineNo As Integer
  Public LedOn As String

  Public Sub New(ByVal LineNo As Integer, ByVal LedOn As String)
    Me.LineNo = LineNo
    Me.LedOn = LedOn
  End Sub
End Structure

Friend Structure LedMatrixSymbol
  Public LedOnMatrix(,) As Boolean
  Public Description As String
  Public Code As UInt32

  Public Sub New(ByVal Code As UInt32, ByVal Description As String, ByVal LedOnMatrix(,) As Boolean)
    Me.Code = Code
    Me.Description = Description
    Me.LedOnMatrix = LedOnMatrix
  End Sub
End Structure

Friend Structure LedMatrixSymbolFont
  Public Name As String
  Public SymbolList As List(Of LedMatrixSymbol)

  Public Sub New(ByVal Name As String, ByVal SymbolList As List(Of LedMatrixSymbol))
    Me.Name = Name
    Me.SymbolList = SymbolList
  End Sub
End Structure

Friend Structure LedMatrixSymbolFontCollection
  Public FontList As List(Of LedMatrixSymbolFont)

  Public Sub New(ByVal FontList As List(Of LedMatrixSymbolFont))
    Me.FontList = FontList
  End Sub
End Structure
