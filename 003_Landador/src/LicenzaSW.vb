Imports Landador.Configurazione
Imports System.Security.Cryptography
Imports System.Text
Imports Microsoft.Win32
Imports Landador.Utils
Imports Landador.Extensions

''' <summary>
''' Gestione delle licenze software
''' </summary>
Friend Class LicenzaSW
    ''' <summary>
    ''' Tipi di licenza di un'applicazione
    ''' </summary>
    Friend Enum LicenceTypeEnum
        ''' <summary>
        ''' Nessuna licenza
        ''' </summary>
        None = 0

        ''' <summary>
        ''' Licenza monouso
        ''' </summary>
        [Single] = 1

        ''' <summary>
        ''' Licenza aziendale
        ''' </summary>
        Corporate = 2

        ''' <summary>
        ''' Licenza con tempo limite
        ''' </summary>
        Temporary = 3
    End Enum

    Private Const NUM_OPTIONS As Integer = 8

    ' Informazioni sulla versione massima supportata da questa applicazione
    Private mMajorVersionMax As Integer
    Private mMinorVersionMax As Integer

    ' Numero di punti
    Private mPunti As Integer = Integer.MaxValue

    ' Opzioni (attive o no)
    Private ReadOnly mOptions(NUM_OPTIONS - 1) As Boolean

    ' Tipo di licenza
    Private mLicenceType As LicenceTypeEnum = LicenceTypeEnum.None

    ' Massimo numero di ore di funzionamento
    Private mOreFunzionamento As Integer = -1

    ' Data di scadenza impostata
    Private mScadenza As New DateTime(2000, 1, 1)

    ' Codice di registrazione ottenuto alla registrazione
    Private mRegistrationCode As String = String.Empty

    ' Mi dà una sua stringa di installazione specifica per questa
    ' configurazione
    Private mInstallationCode As String = String.Empty

    Public ReadOnly Property IsLicenced As Boolean
        Get
            Return mLicenceType <> LicenceTypeEnum.None
        End Get
    End Property

    Public ReadOnly Property MajorVersionMax As Integer
        Get
            Return mMajorVersionMax
        End Get
    End Property

    Public ReadOnly Property MinorVersionMax As Integer
        Get
            Return mMinorVersionMax
        End Get
    End Property

    Public ReadOnly Property Punti As Integer
        Get
            Return Math.Abs(mPunti)
        End Get
    End Property

    Default Public ReadOnly Property Options(ByVal i As Integer) As Boolean
        Get
            If i < 0 Then i = 0
            If i > NUM_OPTIONS - 1 Then i = NUM_OPTIONS - 1
            Return mOptions(i)
        End Get
    End Property

    Public ReadOnly Property LicenzaTemporanea As Boolean
        Get
            Return mPunti < 0
        End Get
    End Property
    Public ReadOnly Property OreFunzionamento As Integer
        Get
            Return mOreFunzionamento
        End Get
    End Property
    Public ReadOnly Property Scadenza As DateTime
        Get
            Return mScadenza
        End Get
    End Property
    ''' <summary>
    ''' Restituisce il tipo di licenza della versione
    ''' </summary>
    Public Property LicenceType As LicenceTypeEnum
        Get
            Return mLicenceType
        End Get
        Set(ByVal value As LicenceTypeEnum)
            mLicenceType = value
        End Set
    End Property


    Public Property InstallationCode As String
        Get
            ' Verifica che il codice a barre sia aggiornato
            ' alla versione corrente del software
            Dim icCurrent As InstallationCode
            Dim icBarCode As InstallationCode
            icBarCode = New InstallationCode(mInstallationCode)
            icCurrent = New InstallationCode("ModSlaUA", VersioneMaggiore, VersioneMinore)
            If icBarCode <> icCurrent Then
                mInstallationCode = icCurrent.InstallationCodeString
            End If
            ' Restituisce il codice di installazione
            Return mInstallationCode
        End Get
        Set(ByVal value As String)
            mInstallationCode = value
        End Set
    End Property

    ''' <summary>
    ''' Restituisce il codice a barre alfanumerico
    ''' di registrazione del programma ottenuto dopo
    ''' la registrazione
    ''' </summary>
    Public ReadOnly Property RegistrationCode As String
        Get
            Return mRegistrationCode
        End Get
    End Property

    ''' <summary>
    ''' Ritorna l'elenco degli ID usb
    ''' </summary>
    Private Function getUSBStorID() As String()
        Dim USBKey As RegistryKey
        Dim numUSB As Integer
        Dim arrStr() As String
        USBKey = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\USBSTOR\Enum")
        If USBKey Is Nothing Then
            Return Nothing
        End If
        numUSB = CInt(USBKey.GetValue("Count", 0))
        If numUSB = 0 Then
            Return Nothing
        End If
        ReDim arrStr(numUSB - 1)
        For i As Integer = 0 To numUSB - 1
            arrStr(i) = USBKey.GetValue(i.ToString).ToString
        Next
        Return arrStr
    End Function

    ''' <summary>
    ''' Registra il programma con l'USBStorID
    ''' </summary>
    Private Function registerUSB(ByVal regCode As String) As Boolean
        Dim arrStr() As String = getUSBStorID()
        Dim i As Integer
        Dim key As String

        key = Left(Base32.TogliSeparatore(regCode), 16)
        If arrStr IsNot Nothing Then
            For i = 0 To arrStr.Length - 1
                If IsKeyOK(key, arrStr(i), App.GUID.ToString) Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Registra il programma e ne determina il tipo di licenza (Singola o aziendale)
    ''' </summary>
    Public Sub Register(ByVal regCode As String)
        Dim cpuID As String
        Dim key As String
        Dim valueArr() As Byte
        Dim validity As Boolean

        mRegistrationCode = regCode
        key = Left(Base32.TogliSeparatore(regCode), 16)
        validity = IsKeyOK(key, "GHILMNOP", App.GUID.ToString.ToLower)
        If validity Then
            mLicenceType = LicenceTypeEnum.Corporate
        Else
            If HardwareInfo.GetComputerType = HardwareInfo.Platforms.PC Then
                cpuID = HardwareInfo.GetHDSerialNumber2().Trim
            Else
                cpuID = HardwareInfo.GetCpuID().Trim
            End If
            If String.IsNullOrEmpty(cpuID) Then
                mLicenceType = LicenceTypeEnum.None
                Return
            End If
            Dim crcObj As New CRC32
            crcObj.ComputeHash(Encoding.ASCII.GetBytes(cpuID))
            Dim crcCode As String = crcObj.CRC32.ToString("X8")
            validity = IsKeyOK(key, crcCode, App.GUID.ToString.ToLower)
            If validity Then
                mLicenceType = LicenceTypeEnum.Single
            Else
                mLicenceType = LicenceTypeEnum.None
                Return
            End If
        End If
        key = Right(Base32.TogliSeparatore(regCode), 16)
        valueArr = Base32.Base32ToBytes(key)
        If valueArr IsNot Nothing Then
            mMajorVersionMax = valueArr(0)
            mMinorVersionMax = valueArr(1)
            mPunti = BitConverter.ToInt16(valueArr, 2)
            ' Legge le opzioni
            For i As Integer = 0 To NUM_OPTIONS - 1
                mOptions(i) = GetBit(valueArr(4), i)
            Next
            ' Se il numero di punti è negativo, la licenza prevede
            ' il tempo come (ore di funzionamento o scadenza)
            If mPunti < 0 Then
                mLicenceType = LicenceTypeEnum.Temporary
                If valueArr(5) = 0 Then
                    ' Ore di funzionamento
                    mOreFunzionamento = valueArr(7)
                    mScadenza = New DateTime(2000, 1, 1)
                Else
                    ' Data di scadenza
                    mOreFunzionamento = 0
                    mScadenza = New DateTime(2000 + valueArr(5), valueArr(6), valueArr(7))
                End If
            End If
        Else
            mLicenceType = LicenceTypeEnum.None
        End If

    End Sub

    ''' <summary>
    ''' Verifica se la versione ha i requisiti per il numero
    ''' di punti
    ''' </summary>
    Public Function CheckLicense(ByVal puntiRichiesti As Integer) As Boolean
        Dim puntiOK As Boolean

        If Not IsLicenced Then
            Return False
        End If

        If mPunti = 0 Then
            puntiOK = True
        ElseIf mPunti > 0 Then
            ' Licenza normale, basta il controllo del numero di punti
            puntiOK = puntiRichiesti <= Punti
        ElseIf mOreFunzionamento > 0 Then
            ' Licenza temporanea in ore di funzionamento
            puntiOK = True
        Else
            ' Licenza temporanea a scadenza, basta che non sia scaduta
            puntiOK = (Now < mScadenza.AddDays(1))
        End If
        puntiOK = puntiOK AndAlso Not (mMajorVersionMax * 1000 + mMinorVersionMax <
              VersioneMaggiore * 1000 + VersioneMinore)
        Return puntiOK

    End Function
End Class
