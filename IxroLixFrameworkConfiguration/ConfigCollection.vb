''' <summary>
''' The sections of an XmlConfigSource by name.
''' </summary>
Public Class ConfigCollection
    Friend ReadOnly Sections As New Dictionary(Of String, Config)

    ''' <summary>
    ''' Nothing when there is no section of that name.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Name As String) As IConfig
        Get
            Dim Section As Config = Nothing
            Sections.TryGetValue(Name, Section)
            Return Section
        End Get
    End Property

    Public Function Add(ByVal Name As String) As IConfig
        Dim Section As New Config
        Sections.Add(Name, Section)
        Return Section
    End Function
End Class
