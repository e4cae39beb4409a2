Imports System.Windows.Forms.Design

''' <summary>
''' The LEDMeter sizes itself, so in the designer it can be moved but not sized.
''' </summary>
Friend Class LEDMeterDesigner
    Inherits ControlDesigner

    Public Overrides ReadOnly Property SelectionRules() As SelectionRules
        Get
            Return SelectionRules.Moveable Or SelectionRules.Visible
        End Get
    End Property
End Class
