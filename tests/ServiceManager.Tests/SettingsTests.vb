Imports Landador

''' <summary>The Service Manager's own settings file (.ini): what closing writes and the next start restores.</summary>
Public Class SettingsTests

    ''' <summary>
    ''' Each test gets its own unique temporary file and deletes it at the end.
    ''' </summary>
    Private ReadOnly mFile As String = Path.Combine(Path.GetTempPath(), System.Guid.NewGuid().ToString("N") & ".ini")

    <Fact>
    Public Sub SettingsRoundTripThroughTheIniFile()
        Dim s As New Settings(mFile) With {.Server = "127.0.0.1:9000", .Language = Lingue.Inglese,
            .SettingsFinestra = New ImpostazioniFinestra With {.Left = 10, .Top = 20, .Width = 700, .Height = 500}}
        ' Column widths are added after construction; the round trip keeps their count and order.
        s.SettingsFinestra.LoggerColumnsWidths.AddRange({120, 80, 400})
        s.Save()

        Dim r As Settings = Settings.RestoreOrEmpty(mFile)
        Assert.Equal("127.0.0.1:9000", r.Server)
        Assert.Equal(Lingue.Inglese, r.Language)
        Assert.Equal(700, r.SettingsFinestra.Width)
        Assert.Equal({120, 80, 400}, r.SettingsFinestra.LoggerColumnsWidths)
        File.Delete(mFile)
    End Sub

    <Fact>
    Public Sub UnreadableFileGivesDefaultsBoundToTheSamePath()
        ' Content that is not XML gives defaults instead of an exception.
        File.WriteAllText(mFile, "not xml")
        Dim r As Settings = Settings.RestoreOrEmpty(mFile)
        Assert.Equal("localhost:8358", r.Server)
        Assert.Equal(Lingue.Italiano, r.Language)
        Assert.EndsWith("ModbusSlaveUA.exe", r.ServiceFilePath)
        ' The default object stays bound to mFile, so Save writes there and the next restore reads
        ' "host:1".
        r.Server = "host:1"
        r.Save()
        Assert.Equal("host:1", Settings.RestoreOrEmpty(mFile).Server)
        File.Delete(mFile)
    End Sub

End Class
