Imports System.Reflection
Imports System.Windows.Forms
Imports Landador.Finestre
Imports Landador.McLog

''' <summary>
''' 003's Tools menu on a main window of its own (not shown): Options (frmOpzioni, the date/time format) and the
''' window choices kept in the settings file (top-most, last project, start reduced, start on launch).
''' </summary>
<Collection("003 shared state")>
Public Class OptionsTests
    Implements IDisposable

    ''' <summary>The log's file, or a settings file in the tests that write no log.</summary>
    Private ReadOnly mFile As String = Path.GetTempFileName()
    ''' <summary>
    ''' The log writes to mFile, so the date-format test can read the line it logs back from that
    ''' file.
    ''' </summary>
    Private ReadOnly mApp As New LandadorApplication() With {.Progetto = New Driver.Project, .Setting = New Settings, .Logger = New Log("test", mFile)}
    Private ReadOnly mMain As frmMain

    Public Sub New()
        ' The configuration is loaded before the window is made, so the window is built on the
        ' loaded configuration.
        mApp.Config.Load()
        mMain = New frmMain(mApp)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mMain.Dispose()
        File.Delete(mFile)
    End Sub

    ''' <summary>Clicks Tools > Options; the modal dialog, once open, is handed to answer.</summary>
    Private Sub Options(answer As Action(Of frmOpzioni))
        ' Dialog starts its timer before the click because the click blocks inside the modal
        ' dialog until it closes. The timer's tick finds the dialog and runs answer from within
        ' that modal loop.
        EditWindow.Dialog(Of frmOpzioni)(Sub() mMain.msStrumentiOpzioni.PerformClick(), answer)
    End Sub

    <Fact>
    Public Sub DateTimeFormatChosenInOptionsIsUsedByTheLogTheServerAndTheSettings()
        Options(Sub(dlg)
                    Assert.Equal({"dd/MM/yyyy HH:mm:ss", "MM/dd/yyyy hh:mm:ss tt", "yyyy-MM-dd HH:mm:ss"}, dlg.cmbDateTimeFormatIndex.Items.Cast(Of Object).Select(Function(i) dlg.cmbDateTimeFormatIndex.GetItemText(i)))
                    Assert.Equal(0, dlg.cmbDateTimeFormatIndex.SelectedIndex)
                    dlg.cmbDateTimeFormatIndex.SelectedIndex = 2
                    dlg.NavigationBar.btnOK.PerformClick()
                End Sub)
        Assert.Equal(2, mApp.Setting.DateTimeFormat.Index)
        ' The log format is the chosen pattern with milliseconds after the seconds. Index 2,
        ' "yyyy-MM-dd HH:mm:ss", becomes "yyyy-MM-dd HH:mm:ss.fff".
        Assert.Equal("yyyy-MM-dd HH:mm:ss.fff", mApp.Logger.DateTimeFormat)
        Assert.Equal(mApp.Logger.DateTimeFormat, mApp.ServerOPC.Server.DateTimeFormat)
        mApp.Logger.WriteInfo("formato", False)
        ' The last log line is the timestamp in the new format, a tab, then text ending with the
        ' message.
        Assert.Matches("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3}\t.*formato$", File.ReadAllLines(mFile).Last())
    End Sub

    <Fact>
    Public Sub CancelKeepsTheFormatUnlessAppliedFirst()
        Options(Sub(dlg)
                    ' Apply stays disabled until a choice changes.
                    Assert.False(dlg.NavigationBar.btnApply.Enabled)
                    dlg.cmbDateTimeFormatIndex.SelectedIndex = 1
                    dlg.NavigationBar.btnCancel.PerformClick()
                End Sub)
        ' Cancelling without Apply leaves index 0's pattern in place.
        Assert.Equal("dd/MM/yyyy HH:mm:ss.fff", mApp.Logger.DateTimeFormat)
        Options(Sub(dlg)
                    dlg.cmbDateTimeFormatIndex.SelectedIndex = 1
                    Assert.True(dlg.NavigationBar.btnApply.Enabled)
                    ' Apply commits the choice and disables itself again, and the Cancel that
                    ' follows does not undo it.
                    dlg.NavigationBar.btnApply.PerformClick()
                    Assert.False(dlg.NavigationBar.btnApply.Enabled)
                    dlg.NavigationBar.btnCancel.PerformClick()
                End Sub)
        ' For index 1 the milliseconds go before the AM/PM marker. "MM/dd/yyyy hh:mm:ss tt"
        ' becomes "MM/dd/yyyy hh:mm:ss.fff tt".
        Assert.Equal("MM/dd/yyyy hh:mm:ss.fff tt", mApp.Logger.DateTimeFormat)
        Assert.Equal(1, mApp.Setting.DateTimeFormat.Index)
    End Sub

    <Fact>
    Public Sub WindowChoicesAreSavedOnCloseAndComeBackFromTheSettingsFile()
        Dim file = mApp.FileImpostazioni
        ' This is the application's real settings file, so its bytes, or its absence, are kept
        ' here and put back in Finally.
        Dim before = If(IO.File.Exists(file), IO.File.ReadAllBytes(file), Nothing)
        Try
            With mMain
                ' Start on launch needs the last project; dropping the last project drops start on launch.
                .msStrumentiAvvio.PerformClick()
                Assert.True(.msStrumentiUltimoProgetto.Checked)
                .msStrumentiUltimoProgetto.PerformClick()
                Assert.False(.msStrumentiAvvio.Checked)
                ' Only the last project is checked again, so start on launch stays off. That is
                ' the False expected first when the file is read back.
                .msStrumentiUltimoProgetto.PerformClick()
                ' Start reduced is set only after the last project is back, because it is dropped
                ' without it.
                .msStrumentiRidotto.PerformClick()
                .msStrumentiTopMost.PerformClick()
                Assert.True(.TopMost)
            End With
            ' OnFormClosing is invoked through reflection so the window's closing handlers save
            ' the settings while the form stays alive for Dispose.
            GetType(Form).GetMethod("OnFormClosing", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mMain, {New FormClosingEventArgs(CloseReason.UserClosing, False)})
            Dim s = Settings.Restore(file)
            Assert.Equal({False, True, True, True}, {s.Avviato, s.CaricaUltimaConf, s.AvviaRidotto, s.TopMost})
        Finally
            If before Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllBytes(file, before)
        End Try
    End Sub

    <Fact>
    Public Sub StartReducedIsKeptOnlyWithTheLastProject()
        ' AvviaRidotto is set in the initializer while CaricaUltimaConf is still False, so it is
        ' dropped, as the next assertion shows.
        Dim s As New Settings With {.AvviaRidotto = True, .Language = Languages.Inglese}
        s.DateTimeFormat.Index = 2
        Assert.False(s.AvviaRidotto)
        ' The order matters here: the last project first, then start reduced.
        s.CaricaUltimaConf = True
        s.AvviaRidotto = True
        s.Save(mFile)
        Dim r = Settings.Restore(mFile)
        Assert.Equal({True, True}, {r.CaricaUltimaConf, r.AvviaRidotto})
        Assert.Equal(Languages.Inglese, r.Language)
        Assert.Equal(2, r.DateTimeFormat.Index)
        ' A broken file gives the defaults.
        IO.File.WriteAllText(mFile, "<Settings><TopMost>")
        r = Settings.RestoreOrEmpty(mFile)
        Assert.Equal({False, False}, {r.TopMost, r.CaricaUltimaConf})
        Assert.Equal(Languages.Italiano, r.Language)
    End Sub

End Class
