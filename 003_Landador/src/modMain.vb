' Program entry point that chooses between three runs, all using the single LandadorApplication
' held by the module. A non-interactive start runs the application as a service. An interactive
' start with arguments by an administrator performs OPC UA install or uninstall steps in a
' console. Any other interactive start opens the windowed application.
Option Explicit On
Option Infer Off

Imports System.ServiceProcess
Imports Landador.Win32
#If Not FREE Then
Imports Landador.Modbus
Imports Landador.MCLog
Imports Landador.Utils
Imports Landador.Driver

#End If

Module modMain

    Private ReadOnly mLandadorApplication As New LandadorApplication()

    Public ReadOnly Property LandadorApplication() As LandadorApplication
        Get
            Return mLandadorApplication
        End Get
    End Property


    ''' <summary>
    ''' Element 0 of GetCommandLineArgs is the program path, so the switch is element 1, compared
    ''' case-insensitively. Returns True whenever an administrator passed an argument, even an
    ''' unknown one or with a bad configuration, which keeps Main from opening the window. A
    ''' non-administrator falls through to the window.
    ''' </summary>
    Private Function isProcessCommandLine() As Boolean
        Dim CommandLinesArgs() As String = System.Environment.GetCommandLineArgs()

        If CommandLinesArgs.Length >= 2 Then

            If Utils.UserUtils.IsAdministrator Then
                Kernel32.AllocConsole()
                With LandadorApplication
                    .Init(True, True)
                    Try
                        ' Wait blocks until the asynchronous load ends, because the steps below
                        ' need the loaded server configuration for reservations, firewall ports
                        ' and the certificate.
                        .ServerOPC.LoadConfiguration(.Logger, .SettingUA).Wait()
                        If .ServerOPC.IsConfigurationOK Then
                            If CommandLinesArgs(1).ToUpper = "-I" Then
                                Console.WriteLine("Installazione in corso...")
                                Driver.ServerConfigFunctions.UpdateReservation(.Logger, .SettingUA.ServerConfig)
                                Driver.ServerConfigFunctions.SetFirewallAccessPorts(.SettingUA.ServerConfig)
                                ' The old certificate is deleted before a new one is made with the
                                ' library's default key size and lifetime, so installing again
                                ' replaces it.
                                OPCUA.Configuration.ApplicationInstance.DeleteApplicationInstanceCertificate(.ServerOPC.Configuration)
                                OPCUA.Configuration.ApplicationInstance.CreateApplicationInstanceCertificate(.ServerOPC.Configuration, Opc.Ua.CertificateFactory.DefaultKeySize, Opc.Ua.CertificateFactory.DefaultLifeTime)
                                Console.WriteLine("Installazione compleatata.")
                                Console.WriteLine()
                            End If

                            If CommandLinesArgs(1).ToUpper = "-U" Then
                                Console.WriteLine("Disinstallazione in corso...")
                                Driver.ServerConfigFunctions.DeleteReservation()
                                Driver.ServerConfigFunctions.RemoveFirewallAccessPorts()
                                OPCUA.Configuration.ApplicationInstance.DeleteApplicationInstanceCertificate(.ServerOPC.Configuration)
                                Console.WriteLine("Disinstallazione compleatata.")
                                Console.WriteLine()
                            End If
                        End If
                    Catch ex As Exception
                        .Logger.WriteException(ex.Message, True)
                    End Try

                End With
                Kernel32.FreeConsole()
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Environment.UserInteractive, except on Mono, where that is always False: there mono-service
    ''' runs the program in an AppDomain of its own, and any other start runs in the default one.
    ''' </summary>
    Friend Function IsUserInteractive() As Boolean
        If Type.GetType("Mono.Runtime") Is Nothing Then Return System.Environment.UserInteractive
        Return AppDomain.CurrentDomain.IsDefaultAppDomain()
    End Function

    Public Sub Main()
        If IsUserInteractive() Then

            If Not isProcessCommandLine() Then
                ' Errors escaping the windowed run are always shown in a message box. They are
                ' written to the log only when a logger exists, since a failure may come before
                ' one is created.
                Try
                    Application.SetCompatibleTextRenderingDefault(False)
                    Call (New My.MyApp).Run(Environment.GetCommandLineArgs)

                Catch ex As Exception
                    If mLandadorApplication.Logger IsNot Nothing Then
                        mLandadorApplication.Logger.WriteException(ex.ToString, True)
                    End If
                    MsgBox(ex.ToString)
                End Try
            End If
        Else
            mLandadorApplication.InitService(True, True)

        End If
    End Sub

End Module

Public Interface ILandadorFormMain

    Sub StopRunning()

    Sub SetText()

    Sub UpdateDateTimeFormat()

End Interface
