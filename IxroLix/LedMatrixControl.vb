''' <summary>
''' How each LED of a LedMatrixControl is drawn.
''' </summary>
Public Enum LedStyle
    Round
    Square
End Enum

''' <summary>
''' The direction a text item runs in.
''' </summary>
Public Enum ItemDirection
    Right
End Enum

''' <summary>
''' How fast a text item moves; an Idle item stands still.
''' </summary>
Public Enum ItemSpeed
    Idle
End Enum

''' <summary>
''' A grid of NbLedRows LEDs across and NbLedLines down. Every LED is drawn in LedOffColor, and the
''' LEDs of each text item's glyphs, taken from the first font of the symbol font collection, are lit
''' in LedOnColor. A character with no glyph shows blank.
''' </summary>
Public Class LedMatrixControl
    Inherits Control

    ''' <summary>
    ''' A glyph is 5 LEDs wide and 7 high; one dark LED follows it across and below.
    ''' </summary>
    Private Const SYMBOL_WIDTH As Integer = 5
    Private Const SYMBOL_HEIGHT As Integer = 7

    Private Class TextItem
        Public Text As String
        Public Location As Point
    End Class

    Private m_LedOnColor As Color = Color.Red
    Private m_LedOffColor As Color = Color.DimGray
    Private m_NbLedRows As Integer = 1
    Private m_NbLedLines As Integer = 1
    Private m_SizeCoeff As Double = 1
    Private m_LedStyle As LedStyle = LedStyle.Round
    Private m_FontCollection As New LedMatrixSymbolFontCollection(New List(Of LedMatrixSymbolFont))
    Private ReadOnly m_Items As New List(Of TextItem)

    Public Sub New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
    End Sub

    Public Property LedOnColor() As Color
        Get
            Return m_LedOnColor
        End Get
        Set(ByVal value As Color)
            m_LedOnColor = value
            Invalidate()
        End Set
    End Property

    Public Property LedOffColor() As Color
        Get
            Return m_LedOffColor
        End Get
        Set(ByVal value As Color)
            m_LedOffColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The number of LEDs across.
    ''' </summary>
    Public Property NbLedRows() As Integer
        Get
            Return m_NbLedRows
        End Get
        Set(ByVal value As Integer)
            m_NbLedRows = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The number of LEDs down.
    ''' </summary>
    Public Property NbLedLines() As Integer
        Get
            Return m_NbLedLines
        End Get
        Set(ByVal value As Integer)
            m_NbLedLines = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The LED's share of its cell, across and down.
    ''' </summary>
    Public Property SizeCoeff() As Double
        Get
            Return m_SizeCoeff
        End Get
        Set(ByVal value As Double)
            m_SizeCoeff = value
            Invalidate()
        End Set
    End Property

    Public Sub SetLedStyle(ByVal Style As LedStyle)
        m_LedStyle = Style
        Invalidate()
    End Sub

    ''' <summary>
    ''' Loads the symbol fonts from the XML resource of that name in this assembly. Each Symbol gives
    ''' its character Code and the lines of its LEDs, top line 0, '#' for an LED that is on.
    ''' </summary>
    Public Sub LoadFontCollectionFromResource(ByVal ResourceName As String)
        Dim Fonts As New List(Of LedMatrixSymbolFont)
        Using Stream As IO.Stream = GetType(LedMatrixControl).Assembly.GetManifestResourceStream(ResourceName)
            For Each FontElement As XElement In XDocument.Load(Stream).Root.<Font>
                Dim Symbols As New List(Of LedMatrixSymbol)
                For Each SymbolElement As XElement In FontElement.<Symbol>
                    Dim LedOnMatrix(SYMBOL_WIDTH - 1, SYMBOL_HEIGHT - 1) As Boolean
                    For Each Line As LedOnLine In From Element In SymbolElement.<Line> Select New LedOnLine(CInt(Element.@No), Element.Value)
                        For Column As Integer = 0 To Line.LedOn.Length - 1
                            LedOnMatrix(Column, Line.LineNo) = (Line.LedOn(Column) = "#"c)
                        Next
                    Next
                    Symbols.Add(New LedMatrixSymbol(CUInt(SymbolElement.@Code), SymbolElement.@Description, LedOnMatrix))
                Next
                Fonts.Add(New LedMatrixSymbolFont(FontElement.@Name, Symbols))
            Next
        End Using
        m_FontCollection = New LedMatrixSymbolFontCollection(Fonts)
        Invalidate()
    End Sub

    ''' <summary>
    ''' Adds a line of text whose first glyph's top left LED is at Location (in LEDs), and gives the
    ''' index that SetItemText takes.
    ''' </summary>
    Public Function AddTextItem(ByVal Text As String, ByVal Location As Point, ByVal Direction As ItemDirection, ByVal Speed As ItemSpeed) As Integer
        m_Items.Add(New TextItem With {.Text = Text, .Location = Location})
        Invalidate()
        Return m_Items.Count - 1
    End Function

    Public Sub SetItemText(ByVal Index As Integer, ByVal Text As String)
        m_Items(Index).Text = Text
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim LedOn(m_NbLedRows - 1, m_NbLedLines - 1) As Boolean
        Dim Symbols As New List(Of LedMatrixSymbol)
        If m_FontCollection.FontList.Count > 0 Then Symbols = m_FontCollection.FontList(0).SymbolList
        For Each Item As TextItem In m_Items
            For Index As Integer = 0 To If(Item.Text, "").Length - 1
                Dim Code As UInt32 = CUInt(AscW(Item.Text(Index)))
                Dim Symbol As LedMatrixSymbol = Symbols.Find(Function(Candidate) Candidate.Code = Code)
                If Symbol.LedOnMatrix Is Nothing Then Continue For
                For Column As Integer = 0 To SYMBOL_WIDTH - 1
                    For Row As Integer = 0 To SYMBOL_HEIGHT - 1
                        Dim X As Integer = Item.Location.X + Index * (SYMBOL_WIDTH + 1) + Column
                        Dim Y As Integer = Item.Location.Y + Row
                        If Symbol.LedOnMatrix(Column, Row) AndAlso X < m_NbLedRows AndAlso Y < m_NbLedLines Then LedOn(X, Y) = True
                    Next
                Next
            Next
        Next

        ' Cells start on whole pixels, so every LED keeps the same gap to the next.
        Using OnBrush As New SolidBrush(m_LedOnColor), OffBrush As New SolidBrush(m_LedOffColor)
            For X As Integer = 0 To m_NbLedRows - 1
                Dim Left As Integer = X * Width \ m_NbLedRows
                Dim CellWidth As Integer = (X + 1) * Width \ m_NbLedRows - Left
                Dim LedWidth As Integer = Math.Max(1, CInt(Math.Floor(CellWidth * m_SizeCoeff)))
                For Y As Integer = 0 To m_NbLedLines - 1
                    Dim Top As Integer = Y * Height \ m_NbLedLines
                    Dim CellHeight As Integer = (Y + 1) * Height \ m_NbLedLines - Top
                    Dim LedHeight As Integer = Math.Max(1, CInt(Math.Floor(CellHeight * m_SizeCoeff)))
                    Dim Led As New Rectangle(Left + (CellWidth - LedWidth) \ 2, Top + (CellHeight - LedHeight) \ 2, LedWidth, LedHeight)
                    If m_LedStyle = LedStyle.Square Then
                        e.Graphics.FillRectangle(If(LedOn(X, Y), OnBrush, OffBrush), Led)
                    Else
                        e.Graphics.FillEllipse(If(LedOn(X, Y), OnBrush, OffBrush), Led)
                    End If
                Next
            Next
        End Using
    End Sub
End Class
