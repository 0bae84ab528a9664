' Decides whether the application is licensed, using either a software licence tied to the
' installation code or a hardware licence, and switches to the other kind when the active one
' fails and the application allows it. Init must run first: it loads the licence settings,
' registers the stored registration code and loads the verification records. CheckIfLicenseIsValid
' refreshes those records online, and LicenzaOK also requires them to be OK. A one-minute timer
' started by LicenseControl re-checks and stops the application after repeated failures.
Option Explicit On
Imports System.Timers
Imports Landador.Utils
Imports Landador.Win32
Imports Landador.Risorse
Imports Landador.Configurazione
Imports Landador.Enumerators
Imports Landador.Extensions
Imports Landador.ModbusSlave


Class License
    Private mLicenseSetting As LicenseSettings
    Private mAppSettings As AppSettings
    Private ReadOnly mLicMx As LicenzaMx
    Private ReadOnly mLicSW As LicenzaSW
    Private ReadOnly mLandadorApplication As LandadorApplication

    ''' <summary>
    ''' How many days a positive online check stays valid before CheckIfLicenseIsValid asks the
    ''' server again.
    ''' </summary>
    Private Const DAYS_TO_CHECK_LICENSE As Integer = 5

    Public Sub New(ByVal ma As LandadorApplication)
        mLandadorApplication = ma
        mLicMx = New LicenzaMx(eApplication.MODBUS_SLAVE_UA, mLandadorApplication.Logger)
        mLicSW = New LicenzaSW
    End Sub

    Friend Overridable Sub Init()
        Try
            If System.IO.File.Exists(App.FileLicenza) Then
                mLicenseSetting = LicenseSettings.Restore(App.FileLicenza)
            Else
                mLicenseSetting = New LicenseSettings()
                mLicenseSetting.InstallationCode = mLicSW.InstallationCode
            End If
        Catch ex As Exception
            mLicenseSetting = New LicenseSettings()
            mLicenseSetting.InstallationCode = mLicSW.InstallationCode
        End Try
        ' The application's allowed licence kinds override the stored choice; if it allows
        ' neither, the second line wins and software is selected.
        If mLandadorApplication.IsSoftwareLicense = False Then mLicenseSetting.SoftwareLicense = False
        If mLandadorApplication.IsHardwareLicense = False Then mLicenseSetting.SoftwareLicense = True

        With mLicenseSetting
            mLicSW.InstallationCode = .InstallationCode
            mLicSW.Register(.RegistrationCode)
        End With

        ' The verification records are kept in a separate file from the licence settings.
        mAppSettings = AppSettings.RestoreOrEmpty(
            appSettingsFile())
        mAppSettings.BackupFile = False
    End Sub

#Region "Proprietà"
    Public Property LicenseSetting() As LicenseSettings
        Get
            Return mLicenseSetting
        End Get
        Set(ByVal value As LicenseSettings)
            mLicenseSetting = value
        End Set
    End Property

    Public ReadOnly Property LicMx() As LicenzaMx
        Get
            Return mLicMx
        End Get
    End Property
    Public ReadOnly Property LSW() As LicenzaSW
        Get
            Return mLicSW
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Checks the active kind against the application's points value, and on success also requires
    ''' the stored verification record for that kind to be OK. If the check fails and the other kind
    ''' is allowed, that kind is tried; if it passes, it becomes the active kind in the settings, so
    ''' later calls start from it.
    ''' </summary>
    Public Overridable Function LicenzaOK() As Boolean
        Dim appId As Integer = mLandadorApplication.PuntiApp
        If (mLicenseSetting.SoftwareLicense) Then
            'siamo sulla licenza software
            LicenzaOK = mLicSW.CheckLicense(appId)
            If (LicenzaOK) Then
                LicenzaOK = mAppSettings.GetAppSetting(eApplication.MODBUS_SLAVE_UA, True).IsOK
            ElseIf mLandadorApplication.IsHardwareLicense Then
                LicenzaOK = mLicMx.CheckLicense(appId)
                If (LicenzaOK) Then
                    SyncLock mLicenseSetting
                        mLicenseSetting.SoftwareLicense = False
                    End SyncLock
                End If
            End If
        Else
            'Siamo sulla licenza hardware
            LicenzaOK = mLicMx.CheckLicense(appId)
            If LicenzaOK Then
                LicenzaOK = mAppSettings.GetAppSetting(eApplication.MODBUS_SLAVE_UA, False).IsOK
            ElseIf mLandadorApplication.IsSoftwareLicense Then
                ' Re-registers with its current registration code before checking, as Init does
                ' with the stored one.
                mLicSW.Register(mLicSW.RegistrationCode)
                LicenzaOK = mLicSW.CheckLicense(appId)
                If (LicenzaOK) Then

                    SyncLock mLicenseSetting
                        mLicenseSetting.SoftwareLicense = True
                    End SyncLock

                End If
            End If

        End If

    End Function
    ''' <summary>
    ''' A full licence is one that is licensed with zero points. The software path re-registers
    ''' first, and the hardware path calls CheckLicense(0), ignoring its result, before IsLicenced
    ''' and Punti are read.
    ''' </summary>
    Public Overridable Function IsLicenzaFull() As Boolean
        If (mLicenseSetting.SoftwareLicense) Then
            'siamo sulla licenza software
            mLicSW.Register(mLicSW.RegistrationCode)
            IsLicenzaFull = (mLicSW.IsLicenced AndAlso mLicSW.Punti = 0)
            If (Not IsLicenzaFull AndAlso mLandadorApplication.IsHardwareLicense) Then
                mLicMx.CheckLicense(0)
                IsLicenzaFull = (mLicMx.IsLicenced AndAlso mLicMx.Punti = 0)
                If (IsLicenzaFull = True) Then


                    SyncLock mLicenseSetting
                        mLicenseSetting.SoftwareLicense = False
                    End SyncLock

                End If
            End If
        Else
            'Siamo sulla licenza hardware
            mLicMx.CheckLicense(0)
            IsLicenzaFull = (mLicMx.IsLicenced AndAlso mLicMx.Punti = 0)
            If (Not IsLicenzaFull AndAlso mLandadorApplication.IsSoftwareLicense) Then
                mLicSW.Register(mLicSW.RegistrationCode)
                IsLicenzaFull = (mLicMx.IsLicenced AndAlso mLicMx.Punti = 0)
                If (IsLicenzaFull = True) Then
                    SyncLock mLicenseSetting
                        mLicenseSetting.SoftwareLicense = True
                    End SyncLock


                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' Whether the registration reminder is to be shown; the registration dialog clears it.
    ''' </summary>
    Public Property ShowNag As Boolean = True

    ''' <summary>
    ''' Each option check first calls LicenzaOK, which may switch the active kind, then reads the
    ''' given index from whichever licence object is active afterwards.
    ''' </summary>
    Public Function Option1LicenseIsOK() As Boolean
        If (LicenzaOK()) Then
            Option1LicenseIsOK = If(mLicenseSetting.SoftwareLicense, mLicSW(0), mLicMx(0))
        Else
            Option1LicenseIsOK = False
        End If
    End Function

    Public Function Option2LicenseIsOK() As Boolean
        If (LicenzaOK()) Then
            Option2LicenseIsOK = If(mLicenseSetting.SoftwareLicense, mLicSW(1), mLicMx(1))
        Else
            Option2LicenseIsOK = False
        End If
    End Function

    Public Function Option3LicenseIsOK() As Boolean
        If (LicenzaOK()) Then
            Option3LicenseIsOK = If(mLicenseSetting.SoftwareLicense, mLicSW(2), mLicMx(2))
        Else
            Option3LicenseIsOK = False
        End If
    End Function

    ''' <summary>
    ''' The Windows service licence is the same check as option 2.
    ''' </summary>
    Public Function LicenzaWindowsServiceOK() As Boolean
        LicenzaWindowsServiceOK = Option2LicenseIsOK()
    End Function

#Region " mTimerLicenza "
    ''' <summary>
    ''' The 60 000 ms interval gives one tick per minute; LicenseControl starts and stops the timer.
    ''' </summary>
    Protected WithEvents mTimerLicenza As New Timers.Timer(60D * 1000)
#End Region

#Region " mTimerLicenza_Elapsed "
    ''' <summary>
    ''' Counts ticks against the application; reset by a plain valid tick or by LicenseControl, and
    ''' compared with retry below.
    ''' </summary>
    Private mNoLicenseCount As Integer = 0
    Private Sub mTimerLicenza_Elapsed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mTimerLicenza.Elapsed


        ' Static locals persist across ticks: count triggers memory cleanup every 61 ticks, and
        ' sCurrLog holds the last OK message that was logged.
        Static count As Integer = 0
        Static sCurrLog As String = String.Empty

        count += 1
        If (count > 60) Then
            'Pulisce la memoria di lavoro ogni tanto
            count = 0
            ProcessUtils.CleanMemoryOfCurrentProcess()
        End If

        mLandadorApplication.UpdateVariableTags()


        ' By default the application stops after more than 30 counted ticks, which is about half
        ' an hour.
        Dim retry As Integer = 30
        Dim test As Boolean
        Dim cMess As String
        'Ogni minuto facciamo un test di licenza
        If (mLandadorApplication.IsService) Then
            test = LicenzaWindowsServiceOK()
            cMess = TestiCommon.LicenzaService
        Else
            test = LicenzaOK()
            cMess = TestiCommon.Licenza & ": "
        End If

        If (test) Then
            ' A temporary software licence with running hours counts every tick, even a valid one,
            ' against a limit of hours × 60. For example, with 2 hours the application stops on
            ' the 121st counted tick.
            If mLicenseSetting.SoftwareLicense AndAlso
                mLicSW.LicenceType = LicenzaSW.LicenceTypeEnum.Temporary AndAlso
                mLicSW.OreFunzionamento > 0 Then

                mNoLicenseCount += 1
                retry = mLicSW.OreFunzionamento * 60
            Else
                mNoLicenseCount = 0
            End If

            cMess &= "OK"
            ' An OK message is logged only when it differs from the last one logged, or on every
            ' tenth tick, when mCounter is 0.
            If (cMess <> sCurrLog) OrElse mCounter = 0 Then
                mLandadorApplication.Logger.WriteInfo(cMess, True)
                sCurrLog = cMess
            End If
        Else
            mNoLicenseCount += 1
            cMess &= "NOT OK"
            ' Clearing the last message makes the next OK tick log again.
            sCurrLog = String.Empty
            mLandadorApplication.Logger.WriteInfo(cMess, True)
            'Riprova ogni mezz'ora se chiudere l'applicazione 
        End If
        If mNoLicenseCount > retry Then
            mLandadorApplication.StopRunning()
        End If
        mLandadorApplication.Logger.Flush()
        ' mCounter cycles through 0 to 9.
        If (mCounter >= 9) Then
            mCounter = 0
        Else
            mCounter += 1
        End If

    End Sub
#End Region

    Private mCounter As Integer
    ''' <summary>
    ''' Outside a service, the main form is the SynchronizingObject, so Elapsed runs on the UI
    ''' thread. Each start resets the failure count.
    ''' </summary>
    Friend Sub LicenseControl(ByVal val As Boolean)
        If val Then
            ' Attiva il timer
            If Not mLandadorApplication.IsService Then
                mTimerLicenza.SynchronizingObject = mLandadorApplication.FormMain
            End If
            mNoLicenseCount = 0
            mTimerLicenza.Start()
        Else
            'Disattiva il timer
            mTimerLicenza.Stop()
        End If
    End Sub

#Region "Finestra di registrazione"

    Public Sub ShowLicenceForm(parent As Form)
        internalLicenceForm(parent, True)
    End Sub

    ''' <summary>
    ''' Runs LicenzaOK first so the dialog matches the kind it may have switched to. On Cancel the
    ''' method calls itself without re-checking, so the dialog for the active kind reopens until it
    ''' closes some other way.
    ''' </summary>
    Private Sub internalLicenceForm(parent As Form, checkLicense As Boolean)
        If checkLicense Then LicenzaOK()
        If mLicenseSetting.SoftwareLicense Then

            Dim frmReg As New Finestre.frmRegistrazione(mLandadorApplication, False)
            If (frmReg.ShowDialog(parent) = DialogResult.Cancel) Then
                internalLicenceForm(parent, False)
            End If
        Else

            Dim frmRegMx As New Finestre.frmRegMx(mLandadorApplication, False)
            If (frmRegMx.ShowDialog(parent) = DialogResult.Cancel) Then
                internalLicenceForm(parent, False)
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The records file is named mcxml and sits in Microsoft\Mmc under the roaming application-data
    ''' folder; the folder is created if missing.
    ''' </summary>
    Private Function appSettingsFile() As String
        Dim _mcxmlFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) &
            IO.Path.DirectorySeparatorChar & "Microsoft\Mmc"
        If Not IO.Directory.Exists(_mcxmlFolder) Then IO.Directory.CreateDirectory(_mcxmlFolder)
        Return _mcxmlFolder & IO.Path.DirectorySeparatorChar & "mcxml"
    End Function

    ''' <summary>
    ''' When nothing is registered (an empty registration code, or hardware serial 0), the result is
    ''' never disabled; otherwise it is disabled when the stored verification for the active kind
    ''' failed.
    ''' </summary>
    Public Function IsDisabled() As Boolean
        If mLicenseSetting.SoftwareLicense Then
            If mLicSW.RegistrationCode.IsEmptyOrWhiteSpace() Then
                Return False
            Else
                Return Not mAppSettings.GetAppSetting(eApplication.MODBUS_SLAVE_UA, True).IsOK
            End If
        Else
            If mLicMx.SerialNumber = 0 Then
                Return False
            Else
                Return Not mAppSettings.GetAppSetting(eApplication.MODBUS_SLAVE_UA, False).IsOK
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns early, without saving, when nothing is registered for the active kind or its record
    ''' is still fresh. Otherwise it asks the update server with a password built from the hardware
    ''' ID or the serial number, stores the call time and outcome, and saves the records. An
    ''' exception is logged and skips the save.
    ''' </summary>
    Public Async Function CheckIfLicenseIsValid() As Task
        Try
            If mLicenseSetting.SoftwareLicense Then
                If mLicSW.RegistrationCode.IsEmptyOrWhiteSpace() Then
                    Return

                Else
                    ' The hardware ID is parsed from the stored installation code string, not
                    ' recomputed from this machine.
                    With New InstallationCode(mLicSW.InstallationCode)
                        Dim Pwd As String = .HardwareID & "_" & eApplication.MODBUS_SLAVE_UA
                        Dim appSett As AppSetting = mAppSettings.GetAppSetting(eApplication.MODBUS_SLAVE_UA, True)
                        ' For example, a record checked OK three days ago skips the call, while a
                        ' failed record (negative ID) is rechecked on every call whatever its age.
                        If appSett.IsOK AndAlso Now <= appSett.TimeLastCall.AddDays(DAYS_TO_CHECK_LICENSE) Then Return
                        Dim tCall As Boolean = Await Update.CheckUpdate.Check(eApplication.MODBUS_SLAVE_UA, Pwd)
                        appSett.TimeLastCall = Now
                        appSett.SetValue(tCall)
                    End With

                End If
            Else
                If mLicMx.SerialNumber = 0 Then
                    Return
                Else
                    Dim Pwd As String = mLicMx.SerialNumber.ToString
                    Dim appSett As AppSetting = mAppSettings.GetAppSetting(eApplication.MODBUS_SLAVE_UA, False)
                    If appSett.IsOK AndAlso Now <= appSett.TimeLastCall.AddDays(DAYS_TO_CHECK_LICENSE) Then Return
                    Dim tCall As Boolean = Await Update.CheckUpdate.Check(eApplication.MODBUS_SLAVE_UA, Pwd)
                    appSett.TimeLastCall = Now
                    appSett.SetValue(tCall)
                End If
            End If
            mAppSettings.Save(appSettingsFile())
        Catch ex As Exception
            mLandadorApplication.Logger.WriteException(ex.ToString, True)
        End Try

    End Function

End Class
