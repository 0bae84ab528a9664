Imports System.Runtime.InteropServices
Imports Landador.Configurazione
Imports Landador.Extensions
Imports Landador.Utils
Friend Class LicenzaMx
    Implements IDisposable

#Region "Membri"

    ''' <summary>
    ''' Number of licence slots on the dongle; each slot takes two consecutive words, so slot i
    ''' starts at word i * 2 of the data read.
    ''' </summary>
    Private Const NUM_LIC_MAX As Integer = 3
    Private Const NUM_OPT_MAX As Integer = 4
    ''' <summary>
    ''' The options are bits 16 to 23 of a slot's Punti word, one flag per bit.
    ''' </summary>
    Private Const NUM_OPTIONS As Integer = 8

    Private ReadOnly mAppID As Short
    ''' <summary>
    ''' The fields from here to mOptions are filled only by findLicence and are reset to defaults
    ''' when no dongle is found.
    ''' </summary>
    Private mSerialNumber As Integer
    Private mMajorVersionMax As Integer
    Private mMinorVersionMax As Integer
    Private mPunti As Integer
    Private mUser As String
    Private mIsLicenced As Boolean

    Private ReadOnly mOptions(NUM_OPTIONS - 1) As Boolean
    Private ReadOnly mLogger As McLog.Log

#End Region

#Region "Inizializzazione"
    ''' <summary>
    ''' Crea un nuovo gestore di licenze
    ''' </summary>
    ''' <param name="appId">ID dell'applicazione per cui controllare la licenza</param>
    ''' <param name="logger">Oggetto logger dove scrivere gli errori. Se NULL, gli errori vengono ignorati</param>
    Public Sub New(ByVal appId As Short, Optional ByVal logger As McLog.Log = Nothing)
        mAppID = appId
        mLogger = logger
    End Sub

#End Region

#Region "Property"
    Public ReadOnly Property IsLicenced As Boolean
        Get
            Return mIsLicenced
        End Get
    End Property

    Public ReadOnly Property AppID As Short
        Get
            Return mAppID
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
            Return mPunti
        End Get
    End Property
    ''' <summary>
    ''' The index is clamped, so it never throws: -3 reads option 0 and 10 reads option 7.
    ''' </summary>
    Default Public ReadOnly Property Options(ByVal i As Integer) As Boolean
        Get
            If i < 0 Then i = 0
            If i > NUM_OPTIONS - 1 Then i = NUM_OPTIONS - 1
            Return mOptions(i)
        End Get
    End Property
    Public ReadOnly Property User As String
        Get
            Return mUser
        End Get
    End Property
    Public ReadOnly Property SerialNumber As Integer
        Get
            Return mSerialNumber
        End Get
    End Property

#End Region

#Region "Private"
    ''' <summary>
    ''' The process bitness picks the native library, because a process can only load a DLL with the
    ''' same bitness as itself.
    ''' </summary>
    Private Shared Function is64Bit() As Boolean
        Return IntPtr.Size = 8
    End Function
    Private Shared Function NumberOfDongles() As Short
        If is64Bit() Then
            Return McMxLib64.NumberOfDongles()
        Else
            Return McMxLib32.NumberOfDongles()
        End If
    End Function
    Private Shared Function FindDongle(appID As Short, ByRef number As Short, ByRef port As Short) As Short
        If is64Bit() Then
            Return McMxLib64.FindDongle(appID, number, port)
        Else
            Return McMxLib32.FindDongle(appID, number, port)
        End If

    End Function

    Private Shared Function ReadData(dataIn() As Integer, DNG_Number As Short, DNG_Port As Short) As Short
        If is64Bit() Then
            Return McMxLib64.ReadData(dataIn, DNG_Number, DNG_Port)
        Else
            Return McMxLib32.ReadData(dataIn, DNG_Number, DNG_Port)
        End If

    End Function
    Private Shared Function GetIntData(dataIn() As Integer) As Short
        If is64Bit() Then
            Return McMxLib64.GetIntData(dataIn)
        Else
            Return McMxLib32.GetIntData(dataIn)
        End If
    End Function
    Private Shared Function ReadSerialNumber(DNG_Number As Short, DNG_Port As Short) As Integer
        If is64Bit() Then
            Return McMxLib64.ReadSerialNumber(DNG_Number, DNG_Port)
        Else
            Return McMxLib32.ReadSerialNumber(DNG_Number, DNG_Port)
        End If

    End Function
    ''' <summary>
    ''' Returns True only when the native GetIntData reports a positive result; dataIn is filled by
    ''' the library.
    ''' </summary>
    Public Shared Function FindDongleAndGetData(dataIn() As Integer) As Boolean
        Return GetIntData(dataIn) > 0
    End Function
#End Region

#Region "Pubblic"
    ''' <summary>
    ''' Finds the dongle for mAppID, reads its 15 data words and serial number, and decodes the user
    ''' name, version limits, points and options of the slot whose low short equals mAppID.
    ''' </summary>
    Private Sub findLicence()
        ' A Static local in an instance method is kept per instance; it skips a nested call while
        ' a read is already in progress.
        Static running As Boolean
        If Not running Then
            running = True
            Dim number, port As Short
            ' Fifteen words, indices 0 to 14, cover the three slots (words 0 to 5) and the user
            ' name (words 12 to 14).
            Dim dataIn(14) As Integer
            Dim ok As Boolean
            ' Only the dongle search is inside the Try; an exception there is logged when a logger
            ' was given and is treated as no dongle.
            Try
                ok = FindDongle(mAppID, number, port) > 0
            Catch ex As Exception
                If mLogger IsNot Nothing Then
                    mLogger.WriteException("Find Dongle error: " & vbCrLf & ex.ToString(), True)
                End If
                ok = False
            End Try
            If ok Then
                ReadData(dataIn, number, port)
                mSerialNumber = ReadSerialNumber(number, port)
                Dim w As Integer = dataIn(offsetWord.Utente)
                ' Each 32-bit word gives four characters, low byte of the low short first, so the
                ' three user words make a 12-character name.
                Dim str As String = CStr(Chr(LoByte(LoShort(w)))) & CStr(Chr(HiByte(LoShort(w)))) & CStr(Chr(LoByte(HiShort(w)))) & CStr(Chr(HiByte(HiShort(w))))
                w = dataIn(offsetWord.Utente + 1)
                str += CStr(Chr(LoByte(LoShort(w)))) & CStr(Chr(HiByte(LoShort(w)))) & CStr(Chr(LoByte(HiShort(w)))) & CStr(Chr(HiByte(HiShort(w))))
                w = dataIn(offsetWord.Utente + 2)
                str += CStr(Chr(LoByte(LoShort(w)))) & CStr(Chr(HiByte(LoShort(w)))) & CStr(Chr(LoByte(HiShort(w)))) & CStr(Chr(HiByte(HiShort(w))))
                mUser = str
                Dim offset As Integer
                ' The last matching slot wins; if no slot matches, offset stays 0 and slot 0 is
                ' decoded.
                For i = 0 To NUM_LIC_MAX - 1
                    If LoShort(dataIn(offsetWord.AppID + i * 2)) = mAppID Then
                        offset = i * 2
                    End If
                Next
                ' In the version word the high short holds the major version in its low byte and
                ' the minor version in its high byte.
                mMajorVersionMax = LoByte(HiShort(dataIn(offsetWord.Version + offset)))
                mMinorVersionMax = HiByte(HiShort(dataIn(offsetWord.Version + offset)))
                ' The low short of the Punti word is the point count; its high short carries the
                ' option bits read below.
                mPunti = LoShort(dataIn(offsetWord.Punti + offset))
                For i = 0 To NUM_OPTIONS - 1
                    mOptions(i) = GetBit(dataIn(offsetWord.Punti + offset), 16 + i)
                Next
                mIsLicenced = True
            Else
                ' Without a dongle, the numbers become 0, the user becomes empty and every option
                ' reads True; IsLicenced is False, so CheckLicense returns False whatever else is
                ' set.
                mIsLicenced = False
                mSerialNumber = Nothing
                mMajorVersionMax = Nothing
                mMinorVersionMax = Nothing
                mPunti = Nothing
                mUser = String.Empty
                For i = 0 To NUM_OPTIONS - 1
                    mOptions(i) = True
                Next
            End If
            running = False
        End If
    End Sub
#Region "Dispose"
    ''' <summary>
    ''' Re-reads the dongle at most every 50 seconds and between reads uses the cached fields; it
    ''' passes only when the licence allows the requested points and covers the application version.
    ''' </summary>
    Public Function CheckLicense(ByVal puntiRichiesti As Integer) As Boolean
        Static lastUpdate As Date
        ' lastUpdate starts at Date.MinValue, so the first call always reads the dongle.
        If (Now - lastUpdate).TotalSeconds > 50 Then
            findLicence()
            lastUpdate = Now
        End If
        If Not mIsLicenced Then Return False
        ' A point count of 0 means no limit: any request passes. With Punti = 10, a request of 8
        ' passes and a request of 12 fails.
        Dim ok As Boolean = If(Punti = 0, True, puntiRichiesti <= Punti)
        ' Versions are compared as major * 1000 + minor. A licence for 2.5 gives 2005 and an
        ' application at 2.7 gives 2007; since 2005 < 2007 the check fails. A licence for 3.0
        ' (3000) passes.
        ok = ok AndAlso Not (mMajorVersionMax * 1000 + mMinorVersionMax < VersioneMaggiore * 1000 + VersioneMinore)
        Return ok
    End Function
    ''' <summary>
    ''' No resources are held, so disposing only records that it has happened.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            ' Rilasciare qui le risorse gestite
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Il codice seguente è aggiunto da Visual Basic per implementare in modo corretto 
    ' il modello Disposable.
    Private disposedValue As Boolean    ' Per rilevare chiamate ridondanti di Dispose

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in 
        ' Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region
#End Region

    ''' <summary>
    ''' Bindings into the 32-bit native library; McMxLib64 declares the same entry points for 64-bit
    ''' processes.
    ''' </summary>
    Private Class McMxLib32
        Private Const MCMXLIB_DLL As String = ".\McMxLib32.dll"

        <DllImport(MCMXLIB_DLL, EntryPoint:="NumberOfDongles")>
        Public Shared Function NumberOfDongles() As Short
        End Function

        ''' <summary>
        ''' FindDongle is declared Cdecl, while the other entry points use the default calling
        ''' convention.
        ''' </summary>
        <DllImport(MCMXLIB_DLL, EntryPoint:="FindDongle", CallingConvention:=CallingConvention.Cdecl)>
        Public Shared Function FindDongle(ByVal appID As Short, ByRef number As Short, ByRef port As Short) As Short
        End Function

        <DllImport(MCMXLIB_DLL, EntryPoint:="ReadData")>
        Public Shared Function ReadData(ByVal DataIn() As Integer, ByVal DNG_Number As Short, ByVal DNG_Port As Short) As Short
        End Function

        <DllImport(MCMXLIB_DLL, EntryPoint:="GetIntData")>
        Public Shared Function GetIntData(ByVal DataIn() As Integer) As Short
        End Function

        <DllImport(MCMXLIB_DLL, EntryPoint:="ReadSerialNumber")>
        Public Shared Function ReadSerialNumber(ByVal DNG_Number As Short, ByVal DNG_Port As Short) As Integer
        End Function
    End Class

    Private Class McMxLib64
        Private Const MCMXLIB_DLL As String = ".\McMxLib64.dll"

        <DllImport(MCMXLIB_DLL, EntryPoint:="NumberOfDongles")>
        Public Shared Function NumberOfDongles() As Short
        End Function

        <DllImport(MCMXLIB_DLL, EntryPoint:="FindDongle", CallingConvention:=CallingConvention.Cdecl)>
        Public Shared Function FindDongle(ByVal appID As Short, ByRef number As Short, ByRef port As Short) As Short
        End Function

        <DllImport(MCMXLIB_DLL, EntryPoint:="ReadData")>
        Public Shared Function ReadData(ByVal DataIn() As Integer, ByVal DNG_Number As Short, ByVal DNG_Port As Short) As Short
        End Function

        <DllImport(MCMXLIB_DLL, EntryPoint:="GetIntData")>
        Public Shared Function GetIntData(ByVal dataIn() As Integer) As Short
        End Function

        <DllImport(MCMXLIB_DLL, EntryPoint:="ReadSerialNumber")>
        Public Shared Function ReadSerialNumber(ByVal DNG_Number As Short, ByVal DNG_Port As Short) As Integer
        End Function
    End Class

    ''' <summary>
    ''' Word indices within a slot: AppID and Version share word 0 (low and high short), and Punti
    ''' and Modem share word 1; Utente is absolute, at words 12 to 14.
    ''' </summary>
    Private Enum offsetWord As Integer
        AppID = 0
        Version = 0
        Punti = 1
        Modem = 1
        DataMax = 2
        SlotMxNET = 3
        Libero1_1 = 4
        Libero1_2 = 5
        Utente = 12
    End Enum

End Class
