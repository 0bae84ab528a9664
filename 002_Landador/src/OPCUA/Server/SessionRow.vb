' Wraps one OPC UA server session as a read-only display row whose values are read live from the
' session's diagnostics on every access, so nothing is cached. The owning server supplies only the
' date format used to turn the last contact time into text.
Imports Opc.Ua.Server

Namespace OPCUA.Server

   Friend Class SessionRow

#Region " Shared members "

#End Region

#Region " Private members "

      Private ReadOnly mSession As Session
      Private ReadOnly mID As String
      Private ReadOnly mServer As LandadorServer

#End Region

#Region " Public properties "

      Public ReadOnly Property Name As String
         Get
            Return mSession.SessionDiagnostics.SessionName
         End Get
      End Property

      Public ReadOnly Property ID As String
         Get
            Return mSession.Id.ToString()
         End Get
      End Property

      Public ReadOnly Property User As String
         Get
            ' An anonymous or not yet activated session may have no identity, so the user column
            ' shows an empty string instead of failing.
            With mSession
               Dim r As String
               If (.Identity IsNot Nothing) Then
                  r = .Identity.DisplayName
               Else
                  r = String.Empty
               End If
               Return r
            End With
         End Get
      End Property

      Public ReadOnly Property AppName As String
         Get
            Return mSession.SessionDiagnostics.ClientDescription.ApplicationName.Text
         End Get
      End Property

      Public ReadOnly Property LastContactTime As DateTime
         Get
            ' The diagnostics time is converted to local time so the row matches the machine's
            ' clock.
            Return mSession.SessionDiagnostics.ClientLastContactTime.ToLocalTime()
         End Get
      End Property

      Public ReadOnly Property LastContactTimeToString As String
         Get
            ' The format comes from the server on each read, so changing the server's format
            ' affects every row at once.
            Return Me.LastContactTime.ToString(mServer.DateTimeFormat)
         End Get
      End Property

#End Region

#Region " Constructors "

      ''' <summary>
      ''' Both references are kept and dereferenced by every property without checks, so neither may
      ''' be Nothing.
      ''' </summary>
      Public Sub New(server As LandadorServer, session As Session)
         mServer = server
         mSession = session
      End Sub

#End Region

#Region " Public methods "

#End Region

#Region "Private methods"

#End Region

   End Class

End Namespace
