Imports System.Security.Cryptography


Module Registrazione

    Private Const VALID_CHARS As String = "0123456789ABCDEFGHJKLMNPQRTUVWXY"

    ''' <summary>
    ''' Genera un codice a barre partendo dal nome azienda con cui 
    ''' registrare l'applicazaione e della stringa contenente i caratteri
    ''' per il montaggio.
    ''' REGOLE PER LA GENERAZIONE DELLA CHIAVE:
    '''     CHIAVE = ALGORITMO(NOME + APPCHARS)
    ''' CONSIGLI PER LA BUONA GENERAZIONE DELLE CHIAVI:
    '''     Il nome da registrare deve essere minimo 5 caratteri e possibilmente senza spazi vuoti.
    '''     La stringa che definisce i caratteri di montaggio deve essere lunga minimo 8 caratteri e 
    '''     possibilmente con caratteri alfanumerici senza spazi vuoti.
    ''' </summary>
    ''' <param name="sRegisteredName">Nome dell'azienda da registrare.</param>
    ''' <returns>
    ''' Ritorna una stringa di 16 caratteri contenente il codice di attivazione dell'applicazione.
    ''' </returns>
    Public Function GenerateKey(ByVal sRegisteredName As String, ByVal sAppChars As String) As String
        Dim d5 As New MD5CryptoServiceProvider()
        Dim pos As Integer
        Dim item As Integer
        Dim FinalKey As String
        d5.ComputeHash(Base32.StringToBytes(sRegisteredName + sAppChars))
        FinalKey = String.Empty
        For pos = 0 To 15
            item = d5.Hash(pos) Mod 32
            FinalKey = (FinalKey & VALID_CHARS.Substring(item, 1))
        Next
        Return FinalKey
    End Function

    ''' <summary>
    ''' Verifica che la chiave per il nome registrato sia 
    ''' effettivamente valida secondo le regole definite nella
    ''' funzione "GenerateKey".
    ''' </summary>
    ''' <param name="sKey">Chiave attiva da verificare.</param>
    ''' <param name="sRegisteredName">Nome dell'azienda registrata.</param>
    ''' <returns>Ritorna solo lo stato delle chiave.</returns>
    Public Function IsKeyOK(ByVal sKey As String, ByVal sRegisteredName As String, ByVal sAppChars As String) As Boolean
        Dim d5 As New MD5CryptoServiceProvider()
        Dim pos As Integer
        Dim item As Integer
        Dim FinalKey As String
        'mangio la chiave
        d5.ComputeHash(Base32.StringToBytes(sRegisteredName + sAppChars))
        FinalKey = String.Empty
        For pos = 0 To 15
            'eseguo l'AND tra il byte 0 e 1F (31)
            item = d5.Hash(pos) Mod 32
            'accodo alla stringa il carattere corrispondente all'indice "item".
            FinalKey = (FinalKey & VALID_CHARS.Substring(item, 1))
        Next
        Return (FinalKey = sKey)
    End Function
End Module
