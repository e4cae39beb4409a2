Imports System.Drawing
Imports System.Windows.Forms
Imports IxroLix.Framework.Hardware
Imports Xunit

Public Class DisplayControlTests

    ''' <summary>The LEDs of a display that show its LedOnColor anywhere in their cell.</summary>
    Friend Shared Function LitLeds(ByVal Matrix As LedMatrixControl) As HashSet(Of Point)
        ' The control's pixels are split into NbLedRows columns by NbLedLines lines using integer
        ' division. A cell counts as lit if any of its pixels matches LedOnColor exactly. For the
        ' panel display, 476 \ 119 = 4 and 124 \ 31 = 4, so column 2 covers pixels 8 to 11.
        Dim Lit As New HashSet(Of Point)
        Using Image As New Bitmap(Matrix.Width, Matrix.Height)
            ' DrawToBitmap renders the control without it being shown on screen.
            Matrix.DrawToBitmap(Image, New Rectangle(0, 0, Matrix.Width, Matrix.Height))
            For X As Integer = 0 To Matrix.NbLedRows - 1
                For Y As Integer = 0 To Matrix.NbLedLines - 1
                    For PixelX As Integer = X * Matrix.Width \ Matrix.NbLedRows To (X + 1) * Matrix.Width \ Matrix.NbLedRows - 1
                        For PixelY As Integer = Y * Matrix.Height \ Matrix.NbLedLines To (Y + 1) * Matrix.Height \ Matrix.NbLedLines - 1
                            ' Comparing ToArgb ignores the colour's name, which Color equality
                            ' would also compare; only an exact colour match counts as lit.
                            If Image.GetPixel(PixelX, PixelY).ToArgb = Matrix.LedOnColor.ToArgb Then Lit.Add(New Point(X, Y))
                        Next
                    Next
                Next
            Next
        End Using
        Return Lit
    End Function

    ''' <summary>A display set up as the control panel's designer sets it.</summary>
    Friend Shared Function NewPanelDisplay() As LedMatrixControl
        Dim Matrix As New LedMatrixControl With {.BackColor = Color.YellowGreen, .LedOffColor = Color.FromArgb(116, 154, 33), .LedOnColor = Color.FromArgb(39, 39, 39),
                                                 .NbLedRows = 119, .NbLedLines = 31, .SizeCoeff = 0.85, .Size = New Size(476, 124)}
        Matrix.SetLedStyle(LedStyle.Square)
        Matrix.LoadFontCollectionFromResource("IxroLix.LedMatrixSymbolFile.xml")
        Return Matrix
    End Function

    <Fact>
    Public Sub TextLightsTheLedsOfItsGlyphsOnly()
        UIThread.Run(AddressOf TextLightsTheLedsOfItsGlyphsOnlyOnUI)
    End Sub

    Private Sub TextLightsTheLedsOfItsGlyphsOnlyOnUI()
        Using Matrix As LedMatrixControl = NewPanelDisplay()
            Dim Line1 As Integer = Matrix.AddTextItem("", New Point(0, 0), ItemDirection.Right, ItemSpeed.Idle)
            Dim Line2 As Integer = Matrix.AddTextItem("", New Point(0, 8), ItemDirection.Right, ItemSpeed.Idle)
            Assert.Empty(LitLeds(Matrix))

            Matrix.SetItemText(Line1, "A")
            ' Each string is one LED line of a 5 by 7 glyph, with '#' marking a lit LED.
            Dim Glyph() As String = {".###.", "#...#", "#...#", "#####", "#...#", "#...#", "#...#"}
            Dim Expected As New HashSet(Of Point)
            For Y As Integer = 0 To 6
                For X As Integer = 0 To 4
                    If Glyph(Y)(X) = "#"c Then Expected.Add(New Point(X, Y))
                Next
            Next
            Assert.True(Expected.SetEquals(LitLeds(Matrix)))

            ' The second item's glyph stands one LED to the right of each earlier one, 8 rows down.
            Matrix.SetItemText(Line1, "")
            Matrix.SetItemText(Line2, " A")
            ' Each character advances 6 columns, so the A after one space starts at column 6; the
            ' +8 is Line2's starting line.
            Dim Shifted As New HashSet(Of Point)(Expected.Select(Function(P) New Point(P.X + 6, P.Y + 8)))
            Assert.True(Shifted.SetEquals(LitLeds(Matrix)))
        End Using
    End Sub

    <Fact>
    Public Sub FontHasAGlyphForEveryCharacterTheDisplayIsGiven()
        UIThread.Run(AddressOf FontHasAGlyphForEveryCharacterTheDisplayIsGivenOnUI)
    End Sub

    Private Sub FontHasAGlyphForEveryCharacterTheDisplayIsGivenOnUI()
        Using Matrix As LedMatrixControl = NewPanelDisplay()
            Dim Line As Integer = Matrix.AddTextItem("", New Point(0, 0), ItemDirection.Right, ItemSpeed.Idle)
            ' Range(33, 94) gives codes 33 to 126, every printable ASCII character except the
            ' space.
            Dim Characters As New List(Of Char)(Enumerable.Range(33, 94).Select(Function(Code) ChrW(Code)))
            Characters.AddRange({"£"c, "¬"c})
            For Each Character As Char In Characters
                Matrix.SetItemText(Line, Character)
                Assert.True(LitLeds(Matrix).Count > 0, "no glyph for " & Character)
            Next
            Matrix.SetItemText(Line, "¬")
            ' 35 is 5 × 7, every LED of a glyph cell as the "A" test sizes it.
            Assert.Equal(35, LitLeds(Matrix).Count)
            ' A space, a control character and a character outside the set above must all light
            ' nothing.
            For Each Blank As Char In {" "c, ChrW(1), "€"c}
                Matrix.SetItemText(Line, Blank)
                Assert.Empty(LitLeds(Matrix))
            Next
        End Using
    End Sub

    Private Shared Function CentreColour(ByVal Item As Control) As Color
        Using Image As New Bitmap(Item.Width, Item.Height)
            Item.DrawToBitmap(Image, New Rectangle(0, 0, Item.Width, Item.Height))
            ' Only the centre pixel is sampled, which is (6, 6) for the 12 by 12 bulb.
            Return Image.GetPixel(Item.Width \ 2, Item.Height \ 2)
        End Using
    End Function

    <Fact>
    Public Sub LedBulbIsLitOnDarkOffAndAlternatesWhileBlinking()
        UIThread.Run(AddressOf LedBulbIsLitOnDarkOffAndAlternatesWhileBlinkingOnUI)
    End Sub

    Private Sub LedBulbIsLitOnDarkOffAndAlternatesWhileBlinkingOnUI()
        Using Bulb As New LedBulb With {.Size = New Size(12, 12), .Color = Color.Red}
            Bulb.State = LedStatus.Off
            Dim Dark As Color = CentreColour(Bulb)
            Bulb.State = LedStatus.On
            Dim Lit As Color = CentreColour(Bulb)
            Assert.NotEqual(Dark, Lit)

            Bulb.State = LedStatus.Blinking
            Dim Seen As New HashSet(Of Color)
            ' For 600 ms the bulb is sampled about every 20 ms. DoEvents runs the thread's pending
            ' messages between samples, because the loop otherwise holds the UI thread. Both
            ' colours must appear within that window.
            Dim Until As DateTime = Now.AddMilliseconds(600)
            Do While Now < Until
                Application.DoEvents()
                Seen.Add(CentreColour(Bulb))
                Threading.Thread.Sleep(20)
            Loop
            Assert.Contains(Dark, Seen)
            Assert.Contains(Lit, Seen)

            Bulb.State = LedStatus.Off
            ' Switching to Off after blinking must give the dark colour at once, whichever phase
            ' the blink was in.
            Assert.Equal(Dark, CentreColour(Bulb))
        End Using
    End Sub

    <Fact>
    Public Sub MeterLightsItsShareOfLevelMax()
        UIThread.Run(AddressOf MeterLightsItsShareOfLevelMaxOnUI)
    End Sub

    Private Sub MeterLightsItsShareOfLevelMaxOnUI()
        ' With Led2Count 0 there are 11 + 5 = 16 LEDs. LevelMax 16 matches that count, so each
        ' level step is one LED.
        Using Meter As New LEDMeter With {.Led1Count = 11, .Led2Count = 0, .Led3Count = 5, .LedSize = New Size(13, 5), .LedSpace = 3, .LevelMax = 16,
                                          .Led1ColorOff = Color.FromArgb(0, 60, 0), .Led3ColorOff = Color.FromArgb(60, 0, 0), .Peakms = 3000}
            Meter.Level = 8
            Dim Lit As New List(Of Boolean)
            Using Image As New Bitmap(Meter.Width, Meter.Height)
                Meter.DrawToBitmap(Image, New Rectangle(0, 0, Meter.Width, Meter.Height))
                For Index As Integer = 0 To 15
                    ' After a 3-pixel margin, LEDs 13 wide with 3 pixels of space repeat every 16
                    ' pixels. The +6 lands inside an LED and y = 5 lies inside its 5-pixel height.
                    ' Index 0 samples (9, 5) and index 15 samples (249, 5).
                    Dim Colour As Color = Image.GetPixel(3 + Index * 16 + 6, 3 + 2)
                    ' A pixel counts as lit if it matches neither off colour: the first 11 LEDs
                    ' use Led1ColorOff and the last 5 use Led3ColorOff.
                    Lit.Add(Colour.ToArgb <> Color.FromArgb(0, 60, 0).ToArgb AndAlso Colour.ToArgb <> Color.FromArgb(60, 0, 0).ToArgb)
                Next
            End Using
            Assert.Equal(Enumerable.Range(0, 16).Select(Function(Index) Index < 8), Lit)
            ' The width is 3 + 16 × (13 + 3) = 259 and the height is 3 + 5 + 3 = 11.
            Assert.Equal(New Size(16 * 16 + 3, 11), Meter.Size)
        End Using
    End Sub

End Class
