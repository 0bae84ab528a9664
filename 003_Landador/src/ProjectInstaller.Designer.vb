Imports System.ServiceProcess
Imports System.Configuration.Install

<System.ComponentModel.RunInstaller(True)> _
Public Class ProjectInstaller
  Inherits System.Configuration.Install.Installer

  Friend WithEvents TestServiceProcessInstaller As ServiceProcessInstaller
  Friend WithEvents TestServiceInstaller As ServiceInstaller

  Public Sub New()
    MyBase.New()

    TestServiceProcessInstaller = New ServiceProcessInstaller
    TestServiceInstaller = New ServiceInstaller

    'TestServiceProcessInstaller
    With TestServiceProcessInstaller
      .Account = ServiceAccount.LocalSystem
      .Password = Nothing
      .Username = Nothing

    End With

    With TestServiceInstaller
      .Description = "Landador Modbus Slave UA Service"
      .DisplayName = .Description
      .ServiceName = "ModbusSlaveUAService"
      .StartType = ServiceStartMode.Automatic
    End With


    Me.Installers.AddRange(New Installer() {TestServiceProcessInstaller, TestServiceInstaller})

  End Sub

  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try

    Finally
      MyBase.Dispose(disposing)
    End Try

  End Sub

End Class 'ProjectInstaller
