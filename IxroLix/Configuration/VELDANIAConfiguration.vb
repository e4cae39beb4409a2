' Wraps one named section of an XML configuration source as typed properties covering the serial
' port, the remote link, control panel placement and logger settings. The constructor finds or
' adds the section once and keeps it, so every property reads and writes that same section object.
' When SystemConfiguration builds this class, both Save methods call Save on the one shared
' source, so either call persists changes made through these properties.
Option Strict On
Option Explicit On
Imports IxroLix.Framework.Configuration

Namespace Configuration
  ''' <summary>
  ''' Typed access to the "VELDANIAConfiguration" section of a shared XmlConfigSource. Each getter
  ''' returns the given default while its key is absent. Setters change only the in-memory source,
  ''' so nothing reaches disk until Save runs.
  ''' </summary>
  Friend Class VELDANIAConfiguration
    Private m_Config As XmlConfigSource
    ''' <summary>
    ''' Section handle that every property uses; it is set once in the constructor and never
    ''' replaced.
    ''' </summary>
    Private m_ThisConfig As IConfig

    Public Sub New(ByVal Config As XmlConfigSource)
      ' A null source is rejected here because every later member works through the section taken
      ' from it.
      If Config Is Nothing Then Throw New ArgumentNullException("Config")
      m_Config = Config
      m_ThisConfig = Config.Configs("VELDANIAConfiguration")
      ' A new or hand-edited file may lack the section, so it is added to give the properties
      ' something to read and write even when the file is empty.
      If m_ThisConfig Is Nothing Then m_ThisConfig = Config.Configs.Add("VELDANIAConfiguration")
    End Sub

    Public Property VELDANIA2000COMPort() As String
      Get
        ' An empty string comes back until a port name has been stored.
        Return m_ThisConfig.GetString("VELDANIA2000COMPort", "")
      End Get
      Set(ByVal value As String)
        m_ThisConfig.SetValue("VELDANIA2000COMPort", value)
      End Set
    End Property

    Public Property RemoteConnectionMethod() As String
      Get
        ' Stored as free text, and the setter accepts any string, so readers must cope with values
        ' other than the TCP default.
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

    Public Property LargeControlPanelLocationX() As Integer
      Get
        ' All four location properties return -1 until a coordinate is stored, so an unsaved
        ' position can be told apart from a saved 0.
        Return m_ThisConfig.GetInt32("LargeControlPanelLocationX", -1)
      End Get
      Set(ByVal value As Integer)
        ' The Large and Mini panels keep separate X and Y keys, so saving one panel's position
        ' never changes the other's.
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

    Public Property RemoteConnectionPort() As Integer
      Get
        ' The port is kept as a plain Integer with no range check, so values outside 0 to 65535
        ' are stored as given.
        Return m_ThisConfig.GetInt32("RemoteConnectionPort", 8873)
      End Get
      Set(ByVal value As Integer)
        m_ThisConfig.SetValue("RemoteConnectionPort", value)
      End Set
    End Property

    Public Property SupportsRemotePowerOn() As Boolean
      Get
        ' This is the only Boolean flag in the section whose default is True; all the others
        ' default to False.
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
        ' Plain integer code with a default of 2; the setter does not check it against any list of
        ' allowed mechanisms.
        Return m_ThisConfig.GetInt32("RemotePowerOnMechanism", 2)
      End Get
      Set(ByVal value As Integer)
        m_ThisConfig.SetValue("RemotePowerOnMechanism", value)
      End Set
    End Property

    Public Property Logger32InterfaceEnabled() As Boolean
      Get
        Return m_ThisConfig.GetBoolean("Logger32InterfaceEnabled", False)
      End Get
      Set(ByVal value As Boolean)
        m_ThisConfig.SetValue("Logger32InterfaceEnabled", value)
      End Set
    End Property

    Public Property Logger32RadioNumber() As Integer
      Get
        ' Numbering starts at 1 here, so an unset value reads as radio 1, not 0.
        Return m_ThisConfig.GetInt32("Logger32RadioNumber", 1)
      End Get
      Set(ByVal value As Integer)
        m_ThisConfig.SetValue("Logger32RadioNumber", value)
      End Set
    End Property


    ''' <summary>
    ''' Saves the whole shared source, not just this section, so pending edits made through any
    ''' other holder of that source are written too.
    ''' </summary>
    Public Sub Save()
      m_Config.Save()
    End Sub

  End Class
End Namespace
