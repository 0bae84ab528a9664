Imports System.Reflection
Imports Landador.McLog
Imports Landador.Risorse

''' <summary>003's licence as it stays in force: no key is made here, every try is refused.</summary>
Public Class LicenceTests
    Implements IDisposable

    ''' <summary>
    ''' A key in the shown format that every refusal test feeds in.
    ''' </summary>
    Private Const MadeUpKey As String = "ABCD-EFGH-JKLM-NPQR-TUVW-XY01-2345-6789"

    ''' <summary>The folder of the online check's results (License.appSettingsFile), made by License.Init.</summary>
    Private Shared ReadOnly MmcDir As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & Path.DirectorySeparatorChar & "Microsoft\Mmc"
    ''' <summary>
    ''' Read per test instance, before License.Init can create the folder.
    ''' </summary>
    Private ReadOnly mMmcExisted As Boolean = Directory.Exists(MmcDir)

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Removes the folder only if this test made it and it is still empty. A folder that
        ' existed before, or files left inside it, stay.
        If Not mMmcExisted AndAlso Directory.Exists(MmcDir) AndAlso Not Directory.EnumerateFileSystemEntries(MmcDir).Any() Then Directory.Delete(MmcDir)
    End Sub

    ''' <summary>
    ''' A LandadorApplication with a log that keeps its shown messages and its licence read as the program reads it. The
    ''' licence (and, given, the window) are put in place as Init does, without Init's language, settings and shared tag
    ''' routes, which other tests' window uses in this process.
    ''' </summary>
    Private Shared Function NewApplication(logged As List(Of String), Optional withWindow As Boolean = False) As LandadorApplication
        ' SendLogDelegate appends each message text to logged, which the tests then search. The
        ' empty Driver.Project gives 0 used tags.
        Dim app As New LandadorApplication() With {.Logger = New Log("test", False) With {.SendLogDelegate = Sub(m, t) logged.Add(m)}, .Progetto = New Driver.Project}
        Dim lic As New License(app)
        lic.Init()
        ' mLicense and mFormMain are private fields reached by reflection. If either is renamed,
        ' GetField returns Nothing and SetValue throws a NullReferenceException.
        GetType(LandadorAppBase).GetField("mLicense", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(app, lic)
        If withWindow Then GetType(LandadorAppBase).GetField("mFormMain", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(app, New Finestre.frmMain(app))
        Return app
    End Function

    <Fact>
    Public Sub Base32RoundTripsAndRejectsAnyChangedCharacterWrongLengthOrForeignCharacter()
        Dim data As Byte() = {0, 1, 77, 200, 255, 0, 5}
        Dim code = Base32.BytesToBase32(data)
        ' The decoded array is cut to data.Length, so only the first bytes are compared with the
        ' input.
        Assert.Equal(data, Base32.Base32ToBytes(code).Take(data.Length).ToArray())
        Assert.Equal("ModSlaUA", Base32.Base32ToStr(Base32.StrToBase32("ModSlaUA")))
        ' A random seed byte: the same bytes give another code each time, both decode alike.
        Assert.Equal(Base32.Base32ToBytes(code), Base32.Base32ToBytes(Base32.BytesToBase32(data)))
        For i = 0 To code.Length - 1
            ' Each position in turn is swapped for a different character, '0' or else 'A'. Every
            ' single-character change must make decoding return Nothing.
            Dim other = If(code(i) = "0"c, "A"c, "0"c)
            Assert.Null(Base32.Base32ToBytes(code.Substring(0, i) & other & code.Substring(i + 1)))
        Next
        ' Dropping the first character gives a wrong length.
        Assert.Null(Base32.Base32ToBytes(code.Substring(1)))
        ' Putting "I" in place of the first character is refused as a foreign character.
        Assert.Null(Base32.Base32ToBytes("I" & code.Substring(1)))
        ' Separators every 4 characters come and go.
        Dim shown = Base32.InserisciSeparatore(code)
        Assert.Equal(code, Base32.TogliSeparatore(shown))
        ' Without dashes TogliSeparatore gives "", so it accepts only the dashed form.
        Assert.Equal("", Base32.TogliSeparatore(shown.Replace("-", "")))
    End Sub

    <Fact>
    Public Sub InstallationCodeOfThisMachineParsesBackAndComparesByContent()
        ' The 2 and 19 come back as MajorVersion and MinorVersion, and HardwareID is eight
        ' upper-case hex digits.
        Dim ic As New InstallationCode("ModSlaUA", 2, 19)
        Dim parsed As New InstallationCode(ic.InstallationCodeString)
        Assert.Equal("ModSlaUA", parsed.ApplicationID)
        Assert.Equal(ic.HardwareID, parsed.HardwareID)
        Assert.Matches("^[0-9A-F]{8}$", parsed.HardwareID)
        Assert.Equal({2, 19}, {parsed.MajorVersion, parsed.MinorVersion})
        Assert.Equal(Utils.HardwareInfo.GetComputerType(), parsed.ComputerType)
        ' Another string of the same code (new seed) is equal; another version is not.
        Dim again As New InstallationCode("ModSlaUA", 2, 19)
        Assert.NotEqual(ic.InstallationCodeString, again.InstallationCodeString)
        ' = compares decoded content, not strings, so two codes with different seeds are equal.
        Assert.True(parsed = again)
        Assert.True(parsed <> New InstallationCode("ModSlaUA", 2, 20))
        ' Empty or broken strings decode to nothing: equal to each other only.
        Dim empty As New InstallationCode("")
        ' An empty string gives versions -1, -1 and an empty HardwareID.
        Assert.Equal({-1, -1}, {empty.MajorVersion, empty.MinorVersion})
        Assert.Equal("", empty.HardwareID)
        ' Replacing the first four characters with ZZZZ breaks the code. A broken code equals the
        ' empty one, though neither equals a valid code.
        Assert.True(empty = New InstallationCode("ZZZZ-" & ic.InstallationCodeString.Substring(5)))
        Assert.False(empty = parsed)
    End Sub

    <Fact>
    Public Sub LicenzaSWKeepsTheStoredInstallationCodeOfThisVersionAndRenewsAnOtherOne()
        Dim lsw As New LicenzaSW
        Dim current = New InstallationCode("ModSlaUA", Configurazione.App.VersioneMaggiore, Configurazione.App.VersioneMinore).InstallationCodeString
        lsw.InstallationCode = current
        Assert.Equal(current, lsw.InstallationCode)
        ' The stored code is for version 1.0, yet the property gives back a code equal to the
        ' current version's.
        lsw.InstallationCode = New InstallationCode("ModSlaUA", 1, 0).InstallationCodeString
        Assert.True(New InstallationCode(lsw.InstallationCode) = New InstallationCode(current))
        ' Two reads give the same string, even though building a new code gives a new seed each
        ' time.
        Assert.Equal(lsw.InstallationCode, lsw.InstallationCode)
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData(MadeUpKey)>
    <InlineData("ABCDEFGHJKLMNPQRTUVWXY0123456789")>
    Public Sub RegisterRefusesAWrongOrEmptyKey(key As String)
        Dim lsw As New LicenzaSW
        lsw.Register(key)
        ' RegistrationCode keeps the key exactly as given, even when it is refused.
        Assert.Equal(key, lsw.RegistrationCode)
        Assert.False(lsw.IsLicenced)
        Assert.Equal(LicenzaSW.LicenceTypeEnum.None, lsw.LicenceType)
        Assert.False(lsw.CheckLicense(0))
        ' The default indexer and CheckLicense both refuse any index while unlicensed.
        Assert.False(lsw(1))
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub UnlicensedLicenzaOKFailsInEitherModeAndTheMissingDongleIsCaught(software As Boolean)
        Dim logged As New List(Of String)
        Dim lic = NewApplication(logged).License
        lic.LSW.Register(MadeUpKey)
        lic.LicenseSetting.SoftwareLicense = software
        Assert.False(lic.LicenzaOK())
        ' Both checks are asserted false for either value of SoftwareLicense.
        Assert.False(lic.LicenzaWindowsServiceOK())
        ' Neither mode passed, so the chosen one stays.
        Assert.Equal(software, lic.LicenseSetting.SoftwareLicense)
        Assert.False(lic.LicMx.IsLicenced)
        ' The dongle library cannot be used in this test process. The failure is logged as "Find
        ' Dongle error" with the exception name, not thrown to the caller.
        Assert.Contains(logged, Function(m) m.StartsWith("Find Dongle error") AndAlso (m.Contains("DllNotFoundException") OrElse m.Contains("EntryPointNotFoundException")))
    End Sub

    <Fact>
    Public Sub UnlicensedTimerLogsNotOkEachTickAndStopsTheRunningApplicationAfter30Failures()
        Dim logged As New List(Of String)
        ' Built with the main window, which the Finally block disposes.
        Dim app = NewApplication(logged, True)
        Try
            ' Creates VariableLicenseTags and VariableUsedTags, which are read after the ticks.
            app.InitTags()
            app.DriverAvviato = True
            ' The private tick handler is called directly with a Nothing sender, so the test does
            ' not wait for the timer.
            Dim handler = GetType(License).GetMethod("mTimerLicenza_Elapsed", BindingFlags.NonPublic Or BindingFlags.Instance)
            ' Thirty failed ticks each log "NOT OK" but keep the driver running. The 31st stops it
            ' and logs demo mode.
            For i = 1 To 30
                handler.Invoke(app.License, {Nothing, EventArgs.Empty})
            Next
            Assert.Equal(30, logged.Where(Function(m) m = TestiCommon.Licenza & ": NOT OK").Count())
            Assert.True(app.DriverAvviato)
            ' The tags follow the state: no licence gives 0 licensed points, an empty project 0 used.
            Assert.Equal(0, app.VariableLicenseTags.Value)
            Assert.Equal(0, app.VariableUsedTags.Value)
            handler.Invoke(app.License, {Nothing, EventArgs.Empty})
            Assert.False(app.DriverAvviato)
            Assert.Equal(TestiCommon.strDemoMode, logged.Last())
        Finally
            app.FormMain.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub AppSettingKeepsTheOnlineResultInTheSignOfItsIdThroughTheFile()
        Dim settings As New AppSettings()
        ' The online entry for 7 is stored with ID -7 while failing. SetValue(True) turns it back
        ' to 7, as checked on the reloaded copy.
        Dim sw = settings.GetAppSetting(7, True)
        sw.SetValue(False)
        Assert.Equal(-7, sw.ID)
        Assert.False(sw.IsOK)
        ' Found again by the absolute ID, and kept apart from the dongle's entry.
        Assert.Same(sw, settings.GetAppSetting(7, True))
        ' The dongle entry for 7 is a separate object that starts OK, which makes two entries.
        Assert.True(settings.GetAppSetting(7, False).IsOK)
        Assert.Equal(2, settings.Application.Count)
        Dim f = Path.GetTempFileName()
        Try
            settings.Save(f)
            Dim back = AppSettings.RestoreOrEmpty(f)
            ' The failing state survives the save and reload through the sign of the ID.
            Assert.False(back.GetAppSetting(7, True).IsOK)
            back.GetAppSetting(7, True).SetValue(True)
            Assert.Equal(7, back.GetAppSetting(7, True).ID)
            File.WriteAllText(f, "not xml")
            ' A file that is not XML gives an empty set instead of an exception.
            Assert.Empty(AppSettings.RestoreOrEmpty(f).Application)
        Finally
            File.Delete(f)
            ' Deleted as well, in case Save left a backup beside the file.
            File.Delete(f & ".bak")
        End Try
    End Sub

    <Fact>
    Public Sub LicenseSettingsRewritesAnOldLicenceFileBeforeReadingIt()
        Dim f = Path.GetTempFileName()
        Try
            ' The old file spells Licence in its element names and in a value. Restore rewrites
            ' every "Licence" to "License" before reading, so RegistrationCode comes back as
            ' "License".
            File.WriteAllText(f, "<?xml version=""1.0""?><LicenceSettings><InstallationCode>IC</InstallationCode>" &
                              "<RegistrationCode>Licence</RegistrationCode><SoftwareLicence>true</SoftwareLicence></LicenceSettings>")
            Dim ls = LicenseSettings.Restore(f)
            Assert.Equal({"IC", "License"}, {ls.InstallationCode, ls.RegistrationCode})
            Assert.True(ls.SoftwareLicense)
            Assert.DoesNotContain("Licence", File.ReadAllText(f))
            File.WriteAllText(f, "<broken")
            ' RestoreOrEmpty gives empty settings for a broken file, while Restore throws.
            Assert.Equal("", LicenseSettings.RestoreOrEmpty(f).InstallationCode)
            Assert.Throws(Of InvalidOperationException)(Function() LicenseSettings.Restore(f))
        Finally
            File.Delete(f)
        End Try
    End Sub

End Class
