Imports Galtarix.Analytics.Capture.Common

Public Class SettingsTests

    <Fact>
    Public Sub WriteThenRead_KeepsCredentialsEncryptedOnDisk()
        WriteConfig("http://127.0.0.1:8080/")
        Dim file = IO.File.ReadAllText(Path.Combine(ServerPath, "Config", "KA4CConfig.xml"))
        ' WriteConfig set these credentials, so the file must hold neither in plain text.
        Assert.DoesNotContain("s3cret", file)
        Assert.DoesNotContain("analyst", file)

        Dim config = GaltarixAnalyticsForCaptureConfig.Read()
        Assert.Equal("http://127.0.0.1:8080/", config.Url)
        Assert.Equal("analyst", config.Username)
        Assert.Equal("s3cret", config.Password)
        ' The service URI is the base URL joined with the listener's service path.
        Assert.Equal(New Uri("http://127.0.0.1:8080/GaltarixAnalyticsForCapture/eventListener.svc"), config.WebServiceUri)

        ' A round trip keeps the decrypted password and serializes to the same text again.
        Dim copy = GaltarixAnalyticsForCaptureConfig.Deserialize(config.Serialize())
        Assert.Equal("s3cret", copy.Password)
        Assert.Equal(config.Serialize(), copy.Serialize())
    End Sub

    <Fact>
    Public Sub Refresh_ReloadsOnlyAChangedFile()
        WriteConfig("http://127.0.0.1:8080/")
        Dim config = GaltarixAnalyticsForCaptureConfig.Read()
        config.Url = "http://unsaved/"
        ' The file has not changed since Read, so Refresh keeps the unsaved in-memory URL.
        config.Refresh()
        Assert.Equal("http://unsaved/", config.Url)

        WriteConfig("http://127.0.0.1:9090/")
        ' Rewriting the file makes Refresh reload everything from disk, dropping the unsaved URL.
        config.Refresh()
        Assert.Equal("http://127.0.0.1:9090/", config.Url)
        Assert.Equal("s3cret", config.Password)
    End Sub

    <Fact>
    Public Sub MissingFile_GivesDefaults()
        ' With no settings file, Read gives defaults instead of failing.
        File.Delete(Path.Combine(ServerPath, "Config", "KA4CConfig.xml"))
        Dim config = GaltarixAnalyticsForCaptureConfig.Read()
        Assert.Equal("http://localhost", config.Url)
        Assert.Null(config.Password)
        Assert.True(config.KeepAliveEnabled)
        Assert.Empty(config.SecureFieldNames)
    End Sub
End Class
