' Draws a round indicator light as a transparent-background control whose look follows a tri-state
' LED status. Setting State either fixes the lit flag and repaints or starts a timer that flips
' the flag and repaints on every tick. OnPaint renders into an off-screen bitmap through
' drawControl, which picks colours from the lit flag and the derived darker shades. Setting Color
' recomputes both darker shades, so DarkColor and DarkDarkColor only hold custom values until
' Color is next assigned.
Imports System.ComponentModel

Public Class LedBulb
	Inherits Control


	Private m_DarkColor As Color
	Private m_DarkDarkColor As Color
	Private m_Color As Color

	''' <summary>
	''' Lit flag read by drawControl; State sets it directly for On and Off, while Blinking leaves
	''' it to the timer.
	''' </summary>
	Private m_On As Boolean

	Private m_State As Framework.Hardware.LedStatus

	''' <summary>
	''' Ticks every 100 ms once enabled, so a blinking LED completes one on-off cycle every 200 ms.
	''' </summary>
	Private WithEvents m_BlinkTimer As New Timer

	Public Sub New()
		MyBase.New()
		SetStyle(ControlStyles.SupportsTransparentBackColor, True)
		Color = System.Drawing.Color.FromArgb(255, 153, 255, 54)
		m_BlinkTimer.Interval = 100
		m_BlinkTimer.Enabled = False
	End Sub

	Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
		<System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
		Get
			Dim cp As CreateParams = MyBase.CreateParams
			cp.ExStyle = cp.ExStyle Or &H20
			Return cp
		End Get
	End Property

	<DefaultValue(GetType(Color), "153, 255, 54")> _
	Public Property Color() As Color
		Get
			Return m_Color
		End Get
		Set(ByVal value As Color)
			m_Color = value
			DarkColor = ControlPaint.Dark(m_Color)
			DarkDarkColor = ControlPaint.DarkDark(m_Color)
			Invalidate()
		End Set
	End Property

	Public Property DarkColor() As Color
		Get
			Return m_DarkColor
		End Get
		Set(ByVal value As Color)
			m_DarkColor = value
		End Set
	End Property

	Public Property DarkDarkColor() As Color
		Get
			Return m_DarkDarkColor
		End Get
		Set(ByVal value As Color)
			m_DarkDarkColor = value
		End Set
	End Property

	Public Property State() As Framework.Hardware.LedStatus
		Get
			Return m_State
		End Get
		Set(ByVal value As Framework.Hardware.LedStatus)
			m_State = value
			Select Case m_State
				Case Framework.Hardware.LedStatus.On
					m_On = True
					m_BlinkTimer.Enabled = False
					Invalidate()
				Case Framework.Hardware.LedStatus.Off
					m_On = False
					m_BlinkTimer.Enabled = False
					Invalidate()
				' Blinking does not reset m_On, so the first tick starts from whichever phase the
				' light was in, and no repaint happens until that tick.
				Case Framework.Hardware.LedStatus.Blinking
					m_BlinkTimer.Enabled = True
			End Select
		End Set
	End Property

	Protected Overrides Sub OnMove(ByVal e As System.EventArgs)
		'causes recalculation of the visible region
		RecreateHandle()
		MyBase.OnMove(e)
	End Sub

	''' <summary>
	''' Needs a client area at least one pixel wide and high, because a Bitmap cannot be created
	''' with a zero size.
	''' </summary>
	Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
		If (e Is Nothing) Then
			Throw New ArgumentNullException("e")
		End If

		'cache the normal graphics surface
		Using bufferBmp As New System.Drawing.Bitmap(ClientRectangle.Width, ClientRectangle.Height)
			'get the graphics surface for the cached bitmap
			Using memoryGraphics As Graphics = Graphics.FromImage(bufferBmp)
				memoryGraphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
				'paint control on memory graphics
				drawControl(memoryGraphics)
				'copy cached bitmap to screen
				e.Graphics.DrawImageUnscaled(bufferBmp, 0, 0)
			End Using
		End Using
	End Sub

	Private Sub drawControl(ByVal g As Graphics)
		If (g Is Nothing) Then
			Throw New ArgumentNullException("g")
		End If

		Dim centerColor As Color = IIf(m_On, ControlPaint.Light(Color), DarkColor)
		Dim lightColor As Color = IIf(m_On, Color, DarkDarkColor)

		' Padded area shrunk by one pixel so the ellipse edge stays inside the bitmap; e.g. a
		' 24x20 control with padding 2 gives 19x15, so the diameter is 15 and the circle sits at
		' the top-left of the padded area rather than centred.
		Dim rect As Rectangle = New Rectangle(Padding.Left, Padding.Top, _
			Me.Width - (Padding.Left + Padding.Right), _
			Me.Height - (Padding.Top + Padding.Bottom))

		rect.Width -= 1
		rect.Height -= 1

		Dim Diameter As Integer = CType(IIf(rect.Width < rect.Height, rect.Width, rect.Height), Integer)
		Dim circleRect As Rectangle = New Rectangle(rect.X, rect.Y, _
			Diameter, Diameter)

		' Clamped to 1 so very small or over-padded controls still produce a valid ellipse for the
		' path and brushes.
		If (circleRect.Width < 1) Then
			circleRect.Width = 1
		End If
		If (circleRect.Height < 1) Then
			circleRect.Height = 1
		End If

		'fill circle with dark color
		Using b As SolidBrush = New SolidBrush(lightColor)
			g.FillEllipse(b, circleRect)
		End Using

		'do radial brush stuff
		Using circlePath As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
			circlePath.AddEllipse(circleRect)
			' Radial gradient from the centre colour to a fully transparent copy of it, blended
			' over the flat fill to give the lit centre.
			Using b As Drawing2D.PathGradientBrush = New Drawing2D.PathGradientBrush(circlePath)
				b.CenterColor = centerColor
				b.SurroundColors = New Color() {System.Drawing.Color.FromArgb(0, centerColor)}
				g.FillEllipse(b, circleRect)
			End Using
		End Using

		Using circlePath As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
			circlePath.AddEllipse(circleRect)
			g.SetClip(circlePath)
		End Using

		Using glassPath As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
			' Highlight ellipse shifted up and left by 15% of the diameter and sized to 80%; for a
			' 20-pixel circle at 0,0 it sits at -3,-3 with size 16, and the circular clip set
			' above trims the part outside the light.
			Dim glassRect As New System.Drawing.Rectangle(circleRect.X - CInt(circleRect.Width * 0.15F), _
				circleRect.Y - CInt(circleRect.Width * 0.15F), _
				CInt(circleRect.Width * 0.8F), _
				CInt(circleRect.Height * 0.8F))
			glassPath.AddEllipse(glassRect)
			Using b As Drawing2D.PathGradientBrush = New Drawing2D.PathGradientBrush(glassPath)
				b.CenterColor = Color.FromArgb(180, 255, 255, 255)
				b.SurroundColors = New Color() {System.Drawing.Color.FromArgb(0, 255, 255, 255)}
				g.FillEllipse(b, glassRect)
			End Using
		End Using
		g.SetClip(ClientRectangle)

		If (m_On) Then
			Using borderPen As Pen = New Pen(Color.FromArgb(85, Color.Black), 1)
				g.DrawEllipse(borderPen, circleRect)
			End Using
		End If

	End Sub

	''' <summary>
	''' Only runs while State is Blinking, since On and Off disable the timer.
	''' </summary>
	Private Sub m_BlinkTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_BlinkTimer.Tick
		If (m_On) Then
			m_On = False
		Else
			m_On = True
		End If
		Invalidate()
	End Sub
End Class

''' <summary>
''' Plain value holder; the constructor sets the point to the origin and the radius to zero.
''' </summary>
Friend Class LedProperty
	Public Sub New()
		m_Location.X = 0
		m_Location.Y = 0
		m_Radius = 0
	End Sub


	Private m_Location As Point
	Public Property Location() As Point
		Get
			Return m_Location
		End Get
		Set(ByVal value As Point)
			m_Location = value
		End Set
	End Property

	Private m_Radius As Integer
	Public Property Radius() As Integer
		Get
			Return m_Radius
		End Get
		Set(ByVal value As Integer)
			m_Radius = value
		End Set
	End Property
End Class
