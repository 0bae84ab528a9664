' Plain stand-in for the Windows Firewall: inbound rules (name, program, protocol, local port) kept one per line
' in a machine-wide file, %ProgramData%/WindowsFirewall/rules.txt.
Imports System.IO

Namespace WindowsFirewall

    Public Class FirewallRule
        Public Property Name As String
        Public Property ApplicationName As String
        Public Property Protocol As String
        Public Property LocalPort As Integer
    End Class

    Public NotInheritable Class FirewallPolicy
        Private Shared ReadOnly sLock As New Object()

        Public Shared ReadOnly Property RulesFile As String
            Get
                Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "WindowsFirewall", "rules.txt")
            End Get
        End Property

        ''' <summary>The inbound rules now in force.</summary>
        Public Shared Function GetRules() As List(Of FirewallRule)
            SyncLock sLock
                Dim rules As New List(Of FirewallRule)
                If File.Exists(RulesFile) Then
                    For Each line In File.ReadAllLines(RulesFile)
                        Dim f = line.Split(ControlChars.Tab)
                        Dim port As Integer
                        If f.Length = 4 AndAlso Integer.TryParse(f(3), port) Then
                            rules.Add(New FirewallRule With {.Name = f(0), .ApplicationName = f(1), .Protocol = f(2), .LocalPort = port})
                        End If
                    Next
                End If
                Return rules
            End SyncLock
        End Function

        ''' <summary>Adds an inbound rule (a rule of the same name is replaced).</summary>
        Public Shared Sub AddRule(rule As FirewallRule)
            SyncLock sLock
                Dim rules = GetRules()
                rules.RemoveAll(Function(r) r.Name = rule.Name)
                rules.Add(rule)
                save(rules)
            End SyncLock
        End Sub

        ''' <summary>Removes the rules of that name; False when there was none.</summary>
        Public Shared Function RemoveRule(name As String) As Boolean
            SyncLock sLock
                Dim rules = GetRules()
                If rules.RemoveAll(Function(r) r.Name = name) = 0 Then Return False
                save(rules)
                Return True
            End SyncLock
        End Function

        Private Shared Sub save(rules As List(Of FirewallRule))
            Directory.CreateDirectory(Path.GetDirectoryName(RulesFile))
            File.WriteAllLines(RulesFile, rules.Select(Function(r) String.Join(ControlChars.Tab, r.Name, r.ApplicationName, r.Protocol, r.LocalPort.ToString())))
        End Sub
    End Class

End Namespace
