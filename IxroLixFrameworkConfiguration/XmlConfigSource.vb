''' <summary>
''' Settings kept in a plain XML file of sections of named values:
''' &lt;Configuration&gt;&lt;Section Name=".."&gt;&lt;Key Name=".." Value=".." /&gt;&lt;/Section&gt;&lt;/Configuration&gt;
''' </summary>
Public Class XmlConfigSource
    Private ReadOnly m_Configs As New ConfigCollection
    Private m_FileName As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal FileName As String)
        m_FileName = FileName
        For Each Section As XElement In XDocument.Load(FileName).Root.<Section>
            Dim Config As IConfig = m_Configs.Add(Section.@Name)
            For Each Key As XElement In Section.<Key>
                Config.SetValue(Key.@Name, Key.@Value)
            Next
        Next
    End Sub

    Public ReadOnly Property Configs() As ConfigCollection
        Get
            Return m_Configs
        End Get
    End Property

    ''' <summary>
    ''' Writes to FileName, which later calls of Save() then use.
    ''' </summary>
    Public Sub Save(ByVal FileName As String)
        m_FileName = FileName
        Save()
    End Sub

    Public Sub Save()
        Dim Document As XElement =
            <Configuration>
                <%= From Section In m_Configs.Sections Select
                    <Section Name=<%= Section.Key %>>
                        <%= From Value In Section.Value.Values Select <Key Name=<%= Value.Key %> Value=<%= Value.Value %>/> %>
                    </Section> %>
            </Configuration>
        Document.Save(m_FileName)
    End Sub
End Class
