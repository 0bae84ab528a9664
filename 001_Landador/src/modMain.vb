' Holds the program entry point and its global state. Main runs the My.MyApp application object.
' Init loads the settings, applies the UI culture, creates the main form and then the two loggers
' that write into its log controls. Order matters in Init: settings must exist before setLanguage
' reads Language, and the form must exist before the loggers bind to its controls. Settings and
' log files live in a per-user AppData folder that is built and created on first use.
Imports Landador.McLog
Imports Landador.Configurazione
Imports Landador.Extensions
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.IO
Imports System.Threading
Imports Landador.Risorse

Module modMain

    Public ReadOnly Property Setting As Settings
        Get
            Return mSetting
        End Get
    End Property
    Private mSetting As Settings

    Public ReadOnly Property FormMain As frmMain
        Get
            Return mFormMain
        End Get
    End Property
    Private mFormMain As frmMain

    Public ReadOnly Property ServiceLogger As Log
        Get
            Return mServiceLogger
        End Get
    End Property
    Private mServiceLogger As Log

    Public ReadOnly Property ApplicationLogger As Log
        Get
            Return mApplicationLogger
        End Get
    End Property
    Private mApplicationLogger As Log

    ''' <summary>
    ''' The setter refreshes the main form, so it must not be assigned before Init has created
    ''' FormMain.
    ''' </summary>
    Public Property ApplicationIsStarted As Boolean
        Set(value As Boolean)
            mApplicationIsStarted = value
            FormMain.UpdateUI()
        End Set
        Get
            Return mApplicationIsStarted
        End Get
    End Property
    Private mApplicationIsStarted As Boolean = False

    Public Sub Main()
        Try
            Dim myApp As New My.MyApp
            myApp.Run(Environment.GetCommandLineArgs())
        Catch ex As Exception
            ' The null-conditional call means an exception raised before Init created the logger
            ' is only shown in the message box.
            ServiceLogger?.WriteException(ex.ToString, True)
            MsgBox(ex.ToString)
        End Try
    End Sub

    Friend Sub Init()
        ' Inizializzo Setting
        mSetting = Settings.RestoreOrEmpty(FileImpostazioni)
        ' Runs before the form is constructed, so the culture is already set while the form
        ' initializes.
        setLanguage()
        ' Init del form
        mFormMain = New frmMain
        mServiceLogger = New Log("Service Logger", FileLog, mFormMain.ctlLogServizio)
        ' MODIFY IN VERSIONS AFTER 2.13.115 SERVICE LOGGER SETTING WAS IN Settings
        If Setting.SettingsServiceLog IsNot Nothing Then mServiceLogger.Impostazioni = Setting.SettingsServiceLog
        mServiceLogger.OrderInverted = True
        ' Unlike the service logger, this one is given no file path, only the form control.
        mApplicationLogger = New Log("Communication Logger", mFormMain.ctlLogApp)
        mApplicationLogger.OrderInverted = True
    End Sub

    Private Sub setLanguage()
        If Setting.Language = Lingue.Inglese Then
            Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en")
        Else
            Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("it-IT")
        End If
    End Sub

    Private mCartellaImpostazioni As String = String.Empty
    ''' <summary>
    ''' The path is computed once and cached. The trailing backslash lets file names be appended,
    ''' e.g. "&lt;AppData&gt;\Landador\Modbus Slave UA Service Manager\". The folder is created if
    ''' missing.
    ''' </summary>
    Public ReadOnly Property CartellaImpostazioni() As String
        Get
            ' Built once. Later reads return the cached string without checking the folder again,
            ' so a folder deleted at run time is not recreated.
            If mCartellaImpostazioni.IsEmptyOrWhiteSpace Then
                mCartellaImpostazioni = Environment.GetFolderPath(
                                Environment.SpecialFolder.ApplicationData) _
                                & "\" _
                                & AssemblyVersion.Company _
                                & "\" _
                                & AssemblyVersion.ApplicationName _
                                & "\"

                If Not Directory.Exists(mCartellaImpostazioni) Then Directory.CreateDirectory(mCartellaImpostazioni)
            End If
            Return mCartellaImpostazioni
        End Get
    End Property

    Public ReadOnly Property FileImpostazioni() As String
        Get
            ' Both file names share the folder and the App.Assembly stem and differ only in
            ' extension: ".ini" here, ".log" in FileLog.
            Return CartellaImpostazioni & App.Assembly & ".ini"
        End Get
    End Property

    Public ReadOnly Property FileLog() As String
        Get
            Return CartellaImpostazioni & App.Assembly & ".log"
        End Get
    End Property

End Module
