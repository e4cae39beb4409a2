' A horizontal LED bar meter drawn as a row of equal rectangles split into three coloured zones,
' lit from the left in proportion to Level on a linear or log10 scale. Every property setter
' clamps its input and calls Invalidate, so OnPaint repaints through DrawBorder and then DrawLeds
' from the current fields. Setters that change LED count, size or spacing also call CalcSize,
' which forces the control's Size to fit the LEDs exactly. Peak hold works through m_PeakTimer:
' Level raises m_PeakLevel and restarts the timer, and each tick drops the peak back to the
' current level.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D

<Designer(GetType(LEDMeterDesigner))> Friend Class LEDMeter
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' m_calcValue is the number of lit LEDs and m_calcPeak is the 1-based position of the peak
    ''' LED; DrawLeds recomputes both on every paint.
    ''' </summary>
    Dim m_CurrentLevel, m_PeakLevel, m_LedCount1, m_LedCount2, m_LedCount3, m_calcValue, m_calcPeak As Integer
    Dim m_LedColorOn1, m_LedColorOn2, m_LedColorOn3, m_LedColorOff1, m_LedColorOff2, m_LedColorOff3 As Color
    ''' <summary>
    ''' m_Min is not assigned by any member here, so Level's lower bound stays at zero.
    ''' </summary>
    Dim m_Min, m_Max, m_PeakHoldTime As Integer
    Dim m_ShowPeak As Boolean
    Protected m_PeakTimer As Timer
    Dim m_Led As Size
    Dim m_LedSpacing As Integer

    Public Sub New()
        ' Tick must be wired before any property can start the timer; the interval stays at the
        ' timer's default until Peakms is set.
        m_PeakTimer = New Timer
        AddHandler m_PeakTimer.Tick, AddressOf PeakTimer_Tick
        ' The defaults that the property descriptions give; LevelMax starts at the total LED count.
        Led1Count = 6
        ' When Led1Count is set, the other two counts are still zero, but 6 already meets the
        ' minimum total of 1, so the zone-1 fallback is not triggered.
        Led2Count = 6
        Led3Count = 4
        ' LevelMax is set last because its lower bound is the total LED count, 16 here. Later
        ' count changes do not re-clamp m_Max.
        LevelMax = Led1Count + Led2Count + Led3Count
    End Sub

    Friend Enum MeterScaleEnum
        Analog
        Log10
    End Enum
    Dim m_MeterScale As MeterScaleEnum

    <Category("LED Meter"), _
    Description("Display value in analog or logarithmic scale")> _
    Public Property MeterScale() As MeterScaleEnum
        Get
            Return m_MeterScale
        End Get
        Set(ByVal Value As MeterScaleEnum)
            m_MeterScale = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("LED Meter"), _
    Description("Led size (1 to 72 pixels)")> _
    Public Property LedSize() As Size
        Get
            Return m_Led
        End Get
        Set(ByVal Value As Size)
            ' Height and width are clamped separately, so a size of 0x100 becomes 1x72.
            If Value.Height < 1 Then
                m_Led.Height = 1
            ElseIf Value.Height > 72 Then
                m_Led.Height = 72
            Else
                m_Led.Height = Value.Height
            End If

            If Value.Width < 1 Then
                m_Led.Width = 1
            ElseIf Value.Width > 72 Then
                m_Led.Width = 72
            Else
                m_Led.Width = Value.Width
            End If

            CalcSize()
            Me.Invalidate()
        End Set
    End Property

    <Category("LED Meter"), _
    Description("Led spacing (0 to 72 pixels)")> _
    Public Property LedSpace() As Integer
        Get
            Return m_LedSpacing
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then
                m_LedSpacing = 0
            ElseIf Value > 72 Then
                m_LedSpacing = 72
            Else
                m_LedSpacing = Value
            End If
            CalcSize()
            Me.Invalidate()
        End Set
    End Property

    <Category("LED Meter"), _
    Description("Max value from total LedCount to 65535")> _
    Public Property LevelMax() As Integer
        Get
            Return m_Max
        End Get
        Set(ByVal Value As Integer)
            ' A maximum below the LED count is raised to that count. Otherwise some LEDs could
            ' light for a level step smaller than one LED.
            If Value < Led1Count + Led2Count + Led3Count Then
                m_Max = Led1Count + Led2Count + Led3Count
            ElseIf Value > 65535 Then
                m_Max = 65535
            Else
                m_Max = Value
            End If

            Me.Invalidate()
        End Set
    End Property

    <Category("LED Meter"), _
    Description("The level shown (between Min and Max)")> _
    Public Property Level() As Integer
        Get
            Return m_CurrentLevel
        End Get

        Set(ByVal Value As Integer)
            ' Setting an unchanged value skips the clamp, the peak update and the repaint.
            If Value <> m_CurrentLevel Then
                If Value < m_Min Then
                    m_CurrentLevel = m_Min
                ElseIf Value > m_Max Then
                    m_CurrentLevel = m_Max
                Else
                    m_CurrentLevel = Value
                End If

                ' Peak rises only while PeakHold is on. Stopping and restarting the timer resets
                ' the hold countdown, so a new peak stays visible for a full Peakms before the
                ' tick lowers it.
                If m_CurrentLevel > m_PeakLevel And m_ShowPeak Then
                    m_PeakLevel = m_CurrentLevel
                    m_PeakTimer.Stop()
                    m_PeakTimer.Start()
                End If
                Me.Invalidate()
            End If
        End Set
    End Property

    <Category("LED Meter"), _
    Description("How many mS to hold peak indicator (50 to 10000mS)")> _
    Public Property Peakms() As Integer
        Get
            Return m_PeakHoldTime
        End Get
        Set(ByVal Value As Integer)
            If Value < 50 Then
                m_PeakHoldTime = 50
            ElseIf Value > 10000 Then
                m_PeakHoldTime = 10000
            Else
                m_PeakHoldTime = Value
            End If
            ' The hold time becomes the timer interval, so it is also the period between peak
            ' decays.
            m_PeakTimer.Interval = m_PeakHoldTime
            Me.Invalidate()
        End Set
    End Property

    <Category("LED Meter"), _
    Description("Use peak indicator")> _
    Public Property PeakHold() As Boolean
        Get
            Return m_ShowPeak
        End Get
        Set(ByVal Value As Boolean)
            m_ShowPeak = Value
            Me.Invalidate()
        End Set
    End Property


    <Category("LED Meter"), _
    Description("Number of Leds in first area (0 to 32, default 6) Total Led count must be at least 1")> _
    Public Property Led1Count() As Integer
        Get
            Return m_LedCount1
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then
                m_LedCount1 = 0
            ElseIf Value > 32 Then
                m_LedCount1 = 32
            Else
                m_LedCount1 = Value
            End If

            ' If all three counts would be zero, this zone is forced to 1, keeping the total at
            ' least 1. The same rule applies in the other count setters.
            If m_LedCount1 + m_LedCount2 + m_LedCount3 < 1 Then
                m_LedCount1 = 1
            End If

            CalcSize()
            Me.Invalidate()
        End Set
    End Property

    <Category("LED Meter"), _
    Description("Number of Leds in middle area (0 to 32, default 6) Total Led count must be at least 1")> _
    Public Property Led2Count() As Integer
        Get
            Return m_LedCount2
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then
                m_LedCount2 = 0
            ElseIf Value > 32 Then
                m_LedCount2 = 32
            Else
                m_LedCount2 = Value
            End If

            If m_LedCount1 + m_LedCount2 + m_LedCount3 < 1 Then
                m_LedCount2 = 1
            End If

            CalcSize()
            Me.Invalidate()
        End Set
    End Property

    <Category("LED Meter"), _
    Description("Number of Leds in last area (0 to 32, default 4) Total Led count must be at least 1")> _
    Public Property Led3Count() As Integer
        Get
            Return m_LedCount3
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then
                m_LedCount3 = 0
            ElseIf Value > 32 Then
                m_LedCount3 = 32
            Else
                m_LedCount3 = Value
            End If

            If m_LedCount1 + m_LedCount2 + m_LedCount3 < 1 Then
                m_LedCount3 = 1
            End If

            CalcSize()
            Me.Invalidate()
        End Set
    End Property

    <Category("LED Meter - Colors"), _
    Description("Color of Leds in first area (Led on)")> _
    Public Property Led1ColorOn() As Color
        Get
            Return m_LedColorOn1
        End Get
        Set(ByVal Value As Color)
            m_LedColorOn1 = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("LED Meter - Colors"), _
    Description("Color of Leds in middle area (Led on)")> _
    Public Property Led2ColorOn() As Color
        Get
            Return m_LedColorOn2
        End Get
        Set(ByVal Value As Color)
            m_LedColorOn2 = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("LED Meter - Colors"), _
    Description("Color of Leds in last area (Led on)")> _
    Public Property Led3ColorOn() As Color
        Get
            Return m_LedColorOn3
        End Get
        Set(ByVal Value As Color)
            m_LedColorOn3 = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("LED Meter - Colors"), _
    Description("Color of Leds in first area (Led off)")> _
    Public Property Led1ColorOff() As Color
        Get
            Return m_LedColorOff1
        End Get
        Set(ByVal Value As Color)
            m_LedColorOff1 = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("LED Meter - Colors"), _
    Description("Color of Leds in middle area (Led off)")> _
    Public Property Led2ColorOff() As Color
        Get
            Return m_LedColorOff2
        End Get
        Set(ByVal Value As Color)
            m_LedColorOff2 = Value
            Me.Invalidate()
        End Set
    End Property


    <Category("LED Meter - Colors"), _
    Description("Color of Leds in last area (Led off)")> _
    Public Property Led3ColorOff() As Color
        Get
            Return m_LedColorOff3
        End Get
        Set(ByVal Value As Color)
            m_LedColorOff3 = Value
            Me.Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' A null argument would otherwise fail when e.Graphics is read.
        If e Is Nothing Then
            Throw New ArgumentNullException("e")
        End If

        Dim g As Graphics = e.Graphics
        ' The background is filled first so that the spacing between LEDs shows BackColor, and the
        ' LEDs are painted over it.
        DrawBorder(g)
        DrawLeds(g)
    End Sub


    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' The control cannot be resized freely. Any new size is replaced by the size CalcSize
        ' derives, and that second resize changes nothing further.
        CalcSize()
        MyBase.OnResize(e)
        Me.Invalidate()
    End Sub

    Private Sub PeakTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The peak falls straight to the current level, not step by step. Restarting keeps the
        ' timer ticking every hold period even while the level stays steady.
        m_PeakTimer.Stop()
        m_PeakLevel = m_CurrentLevel

        Me.Invalidate()
        m_PeakTimer.Start()
    End Sub

    Private Sub CalcSize()
        ' Width is count*(width+spacing)+spacing, and height is LED height plus spacing above and
        ' below. Example: 16 LEDs of 10x10 with spacing 2 give 16*12+2 = 194 by 14 pixels. This
        ' matches the rectangles laid out in DrawLeds.
        Me.Size = New Size((m_LedCount1 + m_LedCount2 + m_LedCount3) * (m_Led.Width + m_LedSpacing) + m_LedSpacing, m_Led.Height + m_LedSpacing * 2)
    End Sub

    Private Sub DrawLeds(ByVal g As Graphics)
        'calculate how many Leds to light
        If m_MeterScale = MeterScaleEnum.Log10 Then
            ' The level is rescaled so that Max maps to 10, then log10(x+1)*total is rounded by
            ' CInt. With 16 LEDs: level 0 gives 0 lit, Max/10 gives log10(2)*16 = 4.8, so 5 lit,
            ' and Max gives log10(11)*16 = 16.7, so 17, which lights all 16.
            m_calcValue = CInt(Math.Log10((m_CurrentLevel / (m_Max / 10)) + 1) * (m_LedCount1 + m_LedCount2 + m_LedCount3))
            If m_ShowPeak Then
                ' The peak uses the same log mapping as the level, so the peak LED lines up with
                ' the lit bar.
                m_calcPeak = CInt(Math.Log10((m_PeakLevel / (m_Max / 10)) + 1) * (m_LedCount1 + m_LedCount2 + m_LedCount3))
            End If
        End If

        If m_MeterScale = MeterScaleEnum.Analog Then
            ' Linear mapping rounded by CInt, which rounds halves to even. Example: level 8 of Max
            ' 16 with 16 LEDs gives 8 lit.
            m_calcValue = CInt(m_CurrentLevel / m_Max * (m_LedCount1 + m_LedCount2 + m_LedCount3))
            If m_ShowPeak Then
                ' The extra 0.5 pushes the peak position up before rounding. Example: a peak of
                ' Max/2 with 16 LEDs gives 8.5, which CInt rounds to 8, so the LED at index 7
                ' shows the peak.
                m_calcPeak = CInt(m_PeakLevel / m_Max * (m_LedCount1 + m_LedCount2 + m_LedCount3) + 0.5)
            End If
        End If

        For LedIndex As Integer = 0 To m_LedCount1 + m_LedCount2 + m_LedCount3 - 1    'draws the leds
            ' Each LED starts one spacing in from the left and is offset by index*(width+spacing),
            ' matching the width computed in CalcSize.
            Dim Rec As Rectangle = New Rectangle((Me.ClientRectangle.X + (LedIndex * (m_Led.Width + m_LedSpacing)) + m_LedSpacing), _
                                                  Me.ClientRectangle.Y + m_LedSpacing, _
                                                  m_Led.Width, _
                                                  m_Led.Height)
            ' An LED is lit if it falls within the bar, or if it is the single peak LED (index+1
            ' equals m_calcPeak) while PeakHold is on. This can leave a gap of unlit LEDs between
            ' the bar and the peak.
            If (LedIndex < m_calcValue) Or ((LedIndex + 1) = m_calcPeak And m_ShowPeak) Then
                ' Zone membership is decided by index alone: the first Led1Count LEDs, then the
                ' next Led2Count, then the rest.
                If LedIndex < m_LedCount1 Then
                    ' First-zone lit LEDs use a gradient from their colour to dark green.
                    Using linearBrush As LinearGradientBrush = New LinearGradientBrush( _
                        New Point(Rec.Left, Rec.Top), _
                        New Point(Rec.Right + 5, Rec.Bottom), _
                        m_LedColorOn1, _
                        Color.FromArgb(0, 60, 0))

                        ' The gradient runs from the top-left corner to 5 pixels beyond the
                        ' bottom-right corner, so the far corner never reaches the full dark
                        ' colour.
                        g.FillRectangle(linearBrush, Rec)
                    End Using
                ElseIf LedIndex < m_LedCount1 + m_LedCount2 Then
                    ' Middle-zone lit LEDs use a flat colour, not a gradient.
                    Using myBrush As SolidBrush = New SolidBrush(m_LedColorOn2)
                        g.FillRectangle(myBrush, Rec)
                    End Using
                Else
                    ' Last-zone lit LEDs use a gradient from their colour to dark red.
                    Using linearBrush As LinearGradientBrush = New LinearGradientBrush( _
                        New Point(Rec.Left, Rec.Top), _
                        New Point(Rec.Right + 5, Rec.Bottom), _
                        m_LedColorOn3, _
                        Color.FromArgb(60, 0, 0))

                        g.FillRectangle(linearBrush, Rec)
                    End Using
                End If
            Else
                ' Unlit LEDs use each zone's off colour as a flat fill.
                If LedIndex < m_LedCount1 Then
                    Using myBrush As SolidBrush = New SolidBrush(m_LedColorOff1)
                        g.FillRectangle(myBrush, Rec)
                    End Using
                ElseIf LedIndex < m_LedCount1 + m_LedCount2 Then
                    Using myBrush As SolidBrush = New SolidBrush(m_LedColorOff2)
                        g.FillRectangle(myBrush, Rec)
                    End Using
                Else
                    Using myBrush As SolidBrush = New SolidBrush(m_LedColorOff3)
                        g.FillRectangle(myBrush, Rec)
                    End Using
                End If
            End If
        Next
    End Sub

    Private Sub DrawBorder(ByVal g As Graphics)
        ' The whole client area is filled with BackColor, clearing the previous frame before the
        ' LEDs are drawn.
        Using myBrush As SolidBrush = New SolidBrush(Me.BackColor)
            g.FillRectangle(myBrush, Me.ClientRectangle)
        End Using
    End Sub

End Class
