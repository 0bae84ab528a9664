''' <summary>
''' Informazioni sulla versione dell'applicazione.
''' </summary>
''' <remarks>Aggiornare la versione tramite il modulo "_Launcher" della soluzione "MLauncher\Sviluppo".</remarks>
Friend Module AssemblyVersion
    ''' <summary>
    ''' Nome della compagnia produttrice.
    ''' </summary>
    Public Const Company As String = "Landador"
    ''' <summary>
    ''' Nome completo della compagnia produttrice.
    ''' </summary>
    Public Const CompanyFull As String = "Landador S.r.l."
    ''' <summary>
    ''' Copyright della compagnia produttrice.
    ''' </summary>
    Public Const Copyright As String = "Copyright © 2002-2026 Landador S.r.l."
    ''' <summary>
    ''' Sito WEB della compagnia produttrice.
    ''' </summary>
    Public Const CompanyWEB As String = "http://www.vendor.example"
    ''' <summary>
    ''' E-mail principale del progettista.
    ''' </summary>
    Public Const CompanyEmail As String = "info@vendor.example"
    ''' <summary>
    ''' Numero opzioni possibili nella release.
    ''' </summary>
    ''' <remarks>Aumentare il valore di 1 tutte le volte in cui si aggiunge una procedura. In tal modo, è possibile assegnare la stessa versione a due procedure aventi parti comuni. Es.: notifyMTO release x.y.0 e notifyMtoV2 release x.y.1.</remarks>
    Public Const OPTION_NUMBER As Integer = 4
    ''' <summary>
    ''' Opzione in AssemblyVersion "OPTION_NUMBER"
    ''' </summary>
    Private Const WINDOWS_SERVICE_OPTION As String = "Windows Service"
    ''' <summary>
    ''' Opzione in AssemblyVersion "OPTION_NUMBER"
    ''' </summary>
    Private Const DATABASE_OPTION As String = "Database"

    ''' <summary>
    ''' Uses the same four dot-separated parts as Version below. A leading zero in a part
    ''' survives only as text. When parsed with System.Version, each part becomes an integer, so
    ''' a part written 0042 reads as 42. Parts are then compared numerically one by one, not as
    ''' strings. Each part must fit in Int32 for that parse to succeed, and if the value feeds
    ''' an assembly version attribute, the compiler accepts at most 65534 per part. Because it
    ''' is Private, this constant is visible only inside the module. Version, which is Public in
    ''' a Friend module, can be read anywhere in the assembly.
    ''' </summary>
    Private Const UTILITY_VERSION As String = "3.36.2026.0309"
    ''' <summary>
    ''' Versione "Major", "Minor", "Revision", "Build".
    ''' </summary>
    ''' <remarks>
    ''' Major   Indica la vendita della "release" a clienti. Coincide con l'anno della release.
    ''' Minor   Indica un rilascio di una nuova versione da vendere ad un cliente o da installare in sviluppo o assistenza. Si differenzia dal "revision" e dal "build" perchè richiede una sottoscrizione o se non in sottoscrizione contiene nuove funzionalità/caratteristiche che possono essere utili ai clienti.
    ''' Revision  Nella pratica qualsiasi modifica che non sia una "Major", "Minor" o "Build". Le revisioni come le "Build" non hanno alcun valore particolare cioè non indicano se contengono correzioni o altro, perchè una revisione può contenere solo correzioni ma anche solo nuove funzionalità/caratteristiche. In genere una revisione del software viene fatta in preparazione o per chiudere una "Minor" e in questo caso il cliente che stà usando la "Build" lo facciamo aggiornare alla "Minor" per sicurezza.
    ''' Build      Una "Build" è rilasciata quando si effettuano delle modifiche al software senza altro scopo che quello di correggere degli errori o problemi e il rilascio di una "Build" a un cliente può tranquillamente saltare le "Minor" e semplicemente aggiornare alla "Build" rilasciata.
    ''' </remarks>
    Public Const Version As String = "1.35.2026.0915"
    ''' <summary>
    ''' Codice univoco dell'applicazione. Il codice unico viene gestito tramite SVN.
    ''' </summary>
    ''' <remarks>Usato per la gestione dei "Messages".</remarks>
    Public Const GUID As String = "506D578A-9A1C-44AB-AB04-87A0F6F38ADE"
    ''' <summary>
    ''' Nome del programma.
    ''' </summary>
    Public Const ApplicationName As String = "OPC.UA"
End Module
