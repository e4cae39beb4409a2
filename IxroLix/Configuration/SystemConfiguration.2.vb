' Lazily builds one shared settings object backed by an XML file in the user's roaming
' application-data folder, creating the folder and an empty file on first use.
' VELDANIAConfiguration is created over the same source, so Save here and its Save both persist
' it.
Namespace Configuration
Friend Class SystemConfiguration
	Private Shared m_Singleton As SystemConfiguration

	Private m_ConfigSource As Framework.Configuration.XmlConfigSource
	Private m_VELDANIAConfiguration As VELDANIAConfiguration

	Private Sub New()

		Dim directoryPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\VELVARA Systems\VELDANIA Director"
		Dim filePath As String = directoryPath + "\IxroLix.Config.xml"

		If (Not IO.Directory.Exists(directoryPath)) Then
			IO.Directory.CreateDirectory(directoryPath)
		End If

		If (Not IO.File.Exists(filePath)) Then
			m_ConfigSource = New Framework.Configuration.XmlConfigSource()
			m_ConfigSource.Save(filePath)
		Else
			m_ConfigSource = New Framework.Configuration.XmlConfigSource(filePath)
		End If

		' Shares the same source, so this Save and VELDANIAConfiguration.Save write the same data.
		m_VELDANIAConfiguration = New VELDANIAConfiguration(m_ConfigSource)
	End Sub

	''' <summary>
	''' The first read of Instance runs the constructor, so the folder and file exist from then on;
	''' later reads return the same object.
	''' </summary>
	Public Shared ReadOnly Property Instance() As SystemConfiguration
		Get
			If (m_Singleton Is Nothing) Then
				m_Singleton = New SystemConfiguration()
			End If

			Return m_Singleton
		End Get
	End Property

	Public ReadOnly Property VELDANIAConfiguration() As VELDANIAConfiguration
		Get
			Return m_VELDANIAConfiguration
		End Get
	End Property


	Public Sub Save()
		m_ConfigSource.Save()
	End Sub

End Class
End Namespace
