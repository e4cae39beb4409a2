' Loads or creates a per-user XML settings file under the application-data folder and exposes it
' through one lazily built shared instance. The constructor builds the path, creates the folder
' and an empty file on first run, then wraps the source in a VELDANIAConfiguration, so that
' wrapper and Save here both act on the same source object.
Imports IxroLix.Framework.Configuration
Imports System.IO

Namespace Configuration
  Friend Class SystemConfiguration
    Private Shared m_Singleton As SystemConfiguration
    Private m_ConfigSource As XmlConfigSource
    Private m_VELDANIAConfiguration As VELDANIAConfiguration

    Private Sub New()
      Dim Folder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\VELVARA Systems\VELDANIA Director"
      Dim FileName As String = Folder & "\IxroLix.Config.xml"

      If Not Directory.Exists(Folder) Then Directory.CreateDirectory(Folder)

      If Not File.Exists(FileName) Then
        m_ConfigSource = New XmlConfigSource()
        m_ConfigSource.Save(FileName)
      Else
        m_ConfigSource = New XmlConfigSource(FileName)
      End If

      m_VELDANIAConfiguration = New VELDANIAConfiguration(m_ConfigSource)
    End Sub

    Public Shared ReadOnly Property Instance() As SystemConfiguration
      Get
        ' Built on the first read of Instance; the private constructor stops other code from
        ' making a second copy.
        If m_Singleton Is Nothing Then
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
