Imports System.Globalization

''' <summary>
''' A section whose values are kept as invariant-culture text, the form they take in the file.
''' </summary>
Friend Class Config
    Implements IConfig

    ''' <summary>
    ''' Keys use the dictionary's default comparer, which is ordinal and case-sensitive, so "Port"
    ''' and "port" are separate entries.
    ''' </summary>
    Friend ReadOnly Values As New Dictionary(Of String, String)

    Public Function GetString(ByVal Key As String, ByVal DefaultValue As String) As String Implements IConfig.GetString
        Dim Value As String = Nothing
        Return If(Values.TryGetValue(Key, Value), Value, DefaultValue)
    End Function

    Public Function GetInt32(ByVal Key As String, ByVal DefaultValue As Integer) As Integer Implements IConfig.GetInt32
        Dim Value As String = Nothing
        ' A stored value that is not an integer throws FormatException here instead of giving
        ' DefaultValue.
        Return If(Values.TryGetValue(Key, Value), Integer.Parse(Value, CultureInfo.InvariantCulture), DefaultValue)
    End Function

    Public Function GetBoolean(ByVal Key As String, ByVal DefaultValue As Boolean) As Boolean Implements IConfig.GetBoolean
        Dim Value As String = Nothing
        ' Boolean.Parse accepts "True" and "False" in any case, which is what SetValue writes for
        ' a Boolean; any other text throws.
        Return If(Values.TryGetValue(Key, Value), Boolean.Parse(Value), DefaultValue)
    End Function

    Public Sub SetValue(ByVal Key As String, ByVal Value As Object) Implements IConfig.SetValue
        ' Setting an existing key replaces its value, and a Nothing Value is stored as an empty
        ' string.
        Values(Key) = Convert.ToString(Value, CultureInfo.InvariantCulture)
    End Sub
End Class
