''' <summary>
''' One section of named values. A getter gives DefaultValue while its key is absent.
''' </summary>
Public Interface IConfig
    Function GetString(ByVal Key As String, ByVal DefaultValue As String) As String
    Function GetInt32(ByVal Key As String, ByVal DefaultValue As Integer) As Integer
    Function GetBoolean(ByVal Key As String, ByVal DefaultValue As Boolean) As Boolean
    Sub SetValue(ByVal Key As String, ByVal Value As Object)
End Interface
