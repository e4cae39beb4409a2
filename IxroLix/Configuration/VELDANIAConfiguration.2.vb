' Wraps one named section of the shared XML settings source and exposes each stored setting as a
' typed property whose getter reads a key with a fallback and whose setter writes the same key.
' The constructor must run first to locate or add the section; all properties then go through that
' one section object, and Save writes the whole source, including any other sections it holds.
Namespace Configuration
''' <summary>
''' Typed access to the "VELDANIAConfiguration" section. Each getter's second argument is returned when
''' the key is absent. Renaming a key string leaves values stored under the old name unread.
''' </summary>
Friend Class VELDANIAConfiguration


	''' <summary>
	''' Kept only so Save can write the whole source; property access goes through m_ThisConfig.
	''' </summary>
	Private m_Config As Framework.Configuration.XmlConfigSource
	Private m_ThisConfig As Framework.Configuration.IConfig

	''' <summary>
	''' Throws ArgumentNullException for a Nothing source. When the source has no section of this
	''' name, as with a freshly created empty file, one is added so every getter has a section to
	''' read from and its fallback applies.
	''' </summary>
	Public Sub New(ByVal Config As Framework.Configuration.XmlConfigSource)
		If (Config Is Nothing) Then
			Throw New ArgumentNullException("Config")
		End If

		m_Config = Config
		m_ThisConfig = Config.Configs("VELDANIAConfiguration")
		If (m_ThisConfig Is Nothing) Then
			m_ThisConfig = Config.Configs.Add("VELDANIAConfiguration")
		End If
	End Sub

	Public Property VELDANIA2000COMPort() As String
		Get
			Return m_ThisConfig.GetString("VELDANIA2000COMPort", "")
		End Get
		Set(ByVal value As String)
			m_ThisConfig.SetValue("VELDANIA2000COMPort", value)
		End Set
	End Property

	''' <summary>
	''' Getter and setter must use the identical key string; a mismatch would make a written value
	''' read back as the fallback. Here an absent key reads as "TCP".
	''' </summary>
	Public Property RemoteConnectionMethod() As String
		Get
			Return m_ThisConfig.GetString("RemoteConnectionMethod", "TCP")
		End Get
		Set(ByVal value As String)
			m_ThisConfig.SetValue("RemoteConnectionMethod", value)
		End Set
	End Property

	Public Property ControlPanelType() As String
		Get
			Return m_ThisConfig.GetString("ControlPanelType", "Large")
		End Get
		Set(ByVal value As String)
			m_ThisConfig.SetValue("ControlPanelType", value)
		End Set
	End Property

	''' <summary>
	''' The large and mini panels keep separate X and Y keys, so moving one panel type leaves the
	''' other's stored position untouched; each coordinate falls back to -1 on its own.
	''' </summary>
	Public Property LargeControlPanelLocationX() As Integer
		Get
			Return m_ThisConfig.GetInt32("LargeControlPanelLocationX", -1)
		End Get
		Set(ByVal value As Integer)
			m_ThisConfig.SetValue("LargeControlPanelLocationX", value)
		End Set
	End Property

	Public Property LargeControlPanelLocationY() As Integer
		Get
			Return m_ThisConfig.GetInt32("LargeControlPanelLocationY", -1)
		End Get
		Set(ByVal value As Integer)
			m_ThisConfig.SetValue("LargeControlPanelLocationY", value)
		End Set
	End Property

	Public Property MiniControlPanelLocationX() As Integer
		Get
			Return m_ThisConfig.GetInt32("MiniControlPanelLocationX", -1)
		End Get
		Set(ByVal value As Integer)
			m_ThisConfig.SetValue("MiniControlPanelLocationX", value)
		End Set
	End Property

	Public Property MiniControlPanelLocationY() As Integer
		Get
			Return m_ThisConfig.GetInt32("MiniControlPanelLocationY", -1)
		End Get
		Set(ByVal value As Integer)
			m_ThisConfig.SetValue("MiniControlPanelLocationY", value)
		End Set
	End Property

	Public Property ShowControlPanelOnStartup() As Boolean
		Get
			Return m_ThisConfig.GetBoolean("ShowControlPanelOnStartup", False)
		End Get
		Set(ByVal value As Boolean)
			m_ThisConfig.SetValue("ShowControlPanelOnStartup", value)
		End Set
	End Property

	Public Property KeepWindowOnTop() As Boolean
		Get
			Return m_ThisConfig.GetBoolean("KeepWindowOnTop", False)
		End Get
		Set(ByVal value As Boolean)
			m_ThisConfig.SetValue("KeepWindowOnTop", value)
		End Set
	End Property

	Public Property UseRemoteConnection() As Boolean
		Get
			Return m_ThisConfig.GetBoolean("UseRemoteConnection", False)
		End Get
		Set(ByVal value As Boolean)
			m_ThisConfig.SetValue("UseRemoteConnection", value)
		End Set
	End Property

	Public Property RemoteConnectionAddress() As String
		Get
			Return m_ThisConfig.GetString("RemoteConnectionAddress", "")
		End Get
		Set(ByVal value As String)
			m_ThisConfig.SetValue("RemoteConnectionAddress", value)
		End Set
	End Property

	Public Property AllowRemoteConnections() As Boolean
		Get
			Return m_ThisConfig.GetBoolean("AllowRemoteConnections", False)
		End Get
		Set(ByVal value As Boolean)
			m_ThisConfig.SetValue("AllowRemoteConnections", value)
		End Set
	End Property

	''' <summary>
	''' Reads 8873 when no port has been stored; the property itself applies no range check to
	''' stored or assigned values.
	''' </summary>
	Public Property RemoteConnectionPort() As Integer
		Get
			Return m_ThisConfig.GetInt32("RemoteConnectionPort", 8873)
		End Get
		Set(ByVal value As Integer)
			m_ThisConfig.SetValue("RemoteConnectionPort", value)
		End Set
	End Property

	''' <summary>
	''' Unlike the other Boolean settings in this section, an absent key here reads as True.
	''' </summary>
	Public Property SupportsRemotePowerOn() As Boolean
		Get
			Return m_ThisConfig.GetBoolean("SupportsRemotePowerOn", True)
		End Get
		Set(ByVal value As Boolean)
			m_ThisConfig.SetValue("SupportsRemotePowerOn", value)
		End Set
	End Property

	Public Property DetermineOperateModeOnConnection() As Boolean
		Get
			Return m_ThisConfig.GetBoolean("DetermineOperateModeOnConnection", False)
		End Get
		Set(ByVal value As Boolean)
			m_ThisConfig.SetValue("DetermineOperateModeOnConnection", value)
		End Set
	End Property

	Public Property RemotePowerOnMechanism() As Integer
		Get
			Return m_ThisConfig.GetInt32("RemotePowerOnMechanism", 2)
		End Get
		Set(ByVal value As Integer)
			m_ThisConfig.SetValue("RemotePowerOnMechanism", value)
		End Set
	End Property

	''' <summary>
	''' Saves the whole shared source, not just this section, so pending changes made elsewhere on
	''' the same source are written as well.
	''' </summary>
	Public Sub Save()
		m_Config.Save()
	End Sub
End Class
End Namespace
