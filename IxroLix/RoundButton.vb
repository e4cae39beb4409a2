''' <summary>
''' A round button, drawn in DisabledColor while it is disabled; it raises Click like any button.
''' </summary>
Public Class RoundButton
    Inherits Button

    Private m_DisabledColor As Color = SystemColors.Control

    Public Property DisabledColor() As Color
        Get
            Return m_DisabledColor
        End Get
        Set(ByVal value As Color)
            m_DisabledColor = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        ' Clicks land only inside the circle.
        Using Outline As New Drawing2D.GraphicsPath
            Outline.AddEllipse(ClientRectangle)
            Region = New Region(Outline)
        End Using
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Using Fill As New SolidBrush(If(Enabled, BackColor, DisabledColor))
            e.Graphics.FillEllipse(Fill, 0, 0, Width - 1, Height - 1)
        End Using
        TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
    End Sub
End Class
