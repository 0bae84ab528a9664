Namespace OPCUA.Utility
    ''' <summary>
    ''' Definisce gli utenti SID noti
    ''' </summary>
    Friend Module WellKnownSids
        ''' <summary>
        ''' Logon di sessione interattiva.
        ''' </summary>
        ''' <remarks>Attenzione La lista dei gruppi di questo utente non è inclusa nelle risposte per questo gruppo, l'accesso concesso a due "Logon" interattivi non implica che gli utenti siano gli stessi.</remarks>
        Public Const Interactive As String = "S-1-5-4"
        ''' <summary>
        ''' Tutti quelli che hanno fatto il log-in in qualche modo. Gruppo implicito in AuthenticationID.
        ''' </summary>
        Public Const AuthenticatedUser As String = "S-1-5-11"
        ''' <summary>
        ''' Quasi tutti quelli che hanno fatto il log-in in qualche modo. Gruppo implicito.
        ''' </summary>
        ''' <remarks>L'uso di system, anonymous hanno la loro identità. Un logon anonimo (NULL Session) non crea una identità di accesso. Un token di accesso creato in un logon di tipo "Anonymous" ritorna SID "Anonymous". Il gruppo "Anonymous" non è incluso in tutto (Everyone/Anonymous). Per concedere in maniera specifica l'accesso "Anonymous", il controllo degli accessi deve specificare il gruppo "Anonymous".</remarks>
        Public Const AnonymousLogon As String = "S-1-5-7"
        ''' <summary>
        ''' Local System Account
        ''' </summary>
        ''' <remarks>
        ''' Il processo startato come un servizio inizia con il LocalSystem come account. LocalSystem ha molti privilegi, ideale per un servizio autonomo che richiede i suoi privilegi. Un servizio che deve accedere ad oggetti di sistema può usare questa account. Quando il LocalSystem accede al controllo degli accessi ButinRes sarà AuthenticationID e Everyone-Gruppo. Se LocalSystem accede alle risorse in rete, i suoi crediti accedono a "null session".
        ''' </remarks>
        Public Const LocalSystem As String = "S-1-5-18"
        ''' <summary>
        ''' Local Service Account
        ''' </summary>
        ''' <remarks>
        ''' Il processo startato come un servizio inizia con il LocalSystem come account. LocalService account non ha privilegi in più nel Local Computer con il SID di "Authenticated User". Quando accede a risorse locali utilizza "l'anonymous access token", e quando accede in rete utilizza le crediali senza autenticazione (null session).
        ''' </remarks>
        Public Const LocalService As String = "S-1-5-19"
        ''' <summary>
        ''' Network Service Account
        ''' </summary>
        ''' <remarks>
        ''' Questo account viene utilizzato dai servizi che necessitano di un range di accesso più ampio. Utilizza un "local unique identifier" ma con SID di "Authenticated User", qui può avere più privilegi rispetto al "LocalService".
        ''' </remarks>
        Public Const NetworkService As String = "S-1-5-20"
        ''' <summary>
        ''' Gruppo Administrators
        ''' </summary>
        ''' <remarks>
        ''' Il gruppo Administrator ha pieno privilegi nel computer. L'amministratore può accedere a qualsiasi informazione sul computer e ha permesso di fare blockSecurity. Per accedere agli oggetti di sistema, il SID di Administrator deve avere uno dei seguenti diritti: (1) possesso dell'oggetto, da cui lo presiede, abbia l'accesso di "WriteOwner", oppure è abilitato al bypass alle investigazioni incrociate del token Groups nella ACL.
        ''' </remarks>
        Public Const Administrators As String = "S-1-5-32-544"
        ''' <summary>
        ''' Utenti
        ''' </summary>
        Public Const Users As String = "S-1-5-32-545"
        ''' <summary>
        ''' Ospiti
        ''' </summary>
        Public Const Guests As String = "S-1-5-32-546"

    End Module

End Namespace
