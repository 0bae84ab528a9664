Imports WindowsFirewall

Namespace OPCUA.Utility
    ''' <summary>
    ''' Windows Firewall access for the program's OPC UA ports: one inbound TCP rule per port, named
    ''' "Landador OPC UA TCP &lt;port&gt;" and bound to the program's path.
    ''' </summary>
    Public NotInheritable Class ConfigUtils
        Private Const RulePrefix As String = "Landador OPC UA TCP "

        Private Sub New()
        End Sub

        ''' <summary>The TCP ports (ascending, never Nothing) that the firewall opens to the program at applicationPath.</summary>
        Public Shared Function GetFirewallAccess(applicationPath As String) As List(Of Integer)
            Return FirewallPolicy.GetRules().
                Where(Function(r) r.Name.StartsWith(RulePrefix) AndAlso String.Equals(r.ApplicationName, applicationPath, StringComparison.OrdinalIgnoreCase)).
                Select(Function(r) r.LocalPort).Distinct().OrderBy(Function(p) p).ToList()
        End Function

        ''' <summary>Opens the ports to the program at applicationPath (an existing rule for a port is replaced).</summary>
        Public Shared Sub SetFirewallAccess(applicationPath As String, ports As List(Of Integer))
            For Each port In ports
                FirewallPolicy.AddRule(New FirewallRule With {.Name = RulePrefix & port, .ApplicationName = applicationPath, .Protocol = "TCP", .LocalPort = port})
            Next
        End Sub

        ''' <summary>Removes the program's rules for the ports.</summary>
        Public Shared Sub RemoveFirewallAccess(ports As List(Of Integer))
            For Each port In ports
                FirewallPolicy.RemoveRule(RulePrefix & port)
            Next
        End Sub
    End Class
End Namespace
