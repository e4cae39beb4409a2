Imports System.IO
Imports IxroLix.Framework.Configuration
Imports Xunit

Public Class ConfigurationTests

    <Fact>
    Public Sub ValuesSavedAreReadBackByANewSourceOfTheFile()
        ' GetTempFileName creates an empty file, and the Finally deletes it even when an assertion
        ' fails.
        Dim FileName As String = Path.GetTempFileName
        Try
            Dim Source As New XmlConfigSource
            Assert.Null(Source.Configs("VELDANIAConfiguration"))
            Dim Section As IConfig = Source.Configs.Add("VELDANIAConfiguration")
            ' XML-special characters check that Save escapes them and the loading constructor
            ' restores them.
            Section.SetValue("VELDANIA2000COMPort", "COM3 & <4>")
            Section.SetValue("RemoteConnectionPort", 8874)
            Section.SetValue("KeepWindowOnTop", True)
            Source.Save(FileName)
            ' Save() with no argument must reuse the name given to Save(FileName), so the reloaded
            ' file has to hold 8875, not 8874.
            Section.SetValue("RemoteConnectionPort", 8875)
            Source.Save()

            Dim Reloaded As IConfig = New XmlConfigSource(FileName).Configs("VELDANIAConfiguration")
            Assert.Equal("COM3 & <4>", Reloaded.GetString("VELDANIA2000COMPort", ""))
            Assert.Equal(8875, Reloaded.GetInt32("RemoteConnectionPort", 0))
            Assert.True(Reloaded.GetBoolean("KeepWindowOnTop", False))
            ' Keys that were never written give back the default passed in, for each of the three
            ' types.
            Assert.Equal("TCP", Reloaded.GetString("RemoteConnectionMethod", "TCP"))
            Assert.Equal(-1, Reloaded.GetInt32("MiniControlPanelLocationX", -1))
            Assert.True(Reloaded.GetBoolean("SupportsRemotePowerOn", True))
        Finally
            File.Delete(FileName)
        End Try
    End Sub

End Class
