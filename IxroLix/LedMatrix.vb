''' <summary>
''' Plain data holders for LED matrix symbols: a font collection holds a list of fonts, each font
''' holds a named list of symbols, and each symbol pairs a numeric code and description with a
''' two-dimensional on/off grid. These are value types, but copies still share the same lists and
''' arrays.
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
        ' The caller's array is kept, not copied, so later edits to it change this symbol.
        Me.LedOnMatrix = LedOnMatrix

    End Sub

End Structure

Friend Structure LedMatrixSymbolFont

    Public Name As String

    Public SymbolList As List(Of LedMatrixSymbol)

    Public Sub New(ByVal Name As String, ByVal SymbolList As List(Of LedMatrixSymbol))

        Me.Name = Name
        ' The list is stored as given and may be Nothing.
        Me.SymbolList = SymbolList

    End Sub

End Structure

Friend Structure LedMatrixSymbolFontCollection

    Public FontList As List(Of LedMatrixSymbolFont)

    Public Sub New(ByVal FontList As List(Of LedMatrixSymbolFont))

        Me.FontList = FontList

    End Sub

End Structure
