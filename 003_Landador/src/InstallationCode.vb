' Builds and parses the machine installation code. The code is the bytes of an 8-character
' application ID and an 8-hex-digit hardware hash, then one byte packing the platform (high
' nibble) with the major version (low nibble), then one byte for the minor version, all shown as
' Base32 with separators. One constructor derives the code from the current machine, and the other
' decodes a code string back into the same fields. The = operator compares the raw bytes.
Imports Landador.Utils
Imports Landador.Extensions

Class InstallationCode
    Private ReadOnly mInstallationCodeString As String
    Private ReadOnly mApplicationID As String
    Private ReadOnly mHardwareID As String
    Private ReadOnly mMajorVersion As Integer
    Private ReadOnly mMinorVersion As Integer
    Private ReadOnly mComputerType As HardwareInfo.Platforms = 0

    Public ReadOnly Property ComputerType() As HardwareInfo.Platforms
        Get
            Return mComputerType
        End Get
    End Property
    Public ReadOnly Property MajorVersion() As Integer
        Get
            Return mMajorVersion
        End Get
    End Property
    Public ReadOnly Property MinorVersion() As Integer
        Get
            Return mMinorVersion
        End Get
    End Property
    Public ReadOnly Property HardwareID() As String
        Get
            Return mHardwareID
        End Get
    End Property
    Public ReadOnly Property ApplicationID() As String
        Get
            Return mApplicationID
        End Get
    End Property
    Public ReadOnly Property InstallationCodeString() As String
        Get
            Return mInstallationCodeString
        End Get
    End Property

    ''' <summary>
    ''' The code of this machine for the application appId (8 characters) and version: application
    ''' ID, hardware ID (CRC32 of the disk serial on a PC, of the CPU ID elsewhere, as
    ''' LicenzaSW.Register checks it), platform with major version, minor version.
    ''' </summary>
    Public Sub New(ByVal appId As String, ByVal majorVersion As Integer, ByVal minorVersion As Integer)
        Dim crcObj As New CRC32
        mComputerType = HardwareInfo.GetComputerType
        ' The hardware text is trimmed before hashing, so surrounding spaces in the reported
        ' serial or CPU ID do not change the hash.
        crcObj.ComputeHash(Text.Encoding.ASCII.GetBytes(If(mComputerType = HardwareInfo.Platforms.PC,
                                                           HardwareInfo.GetHDSerialNumber2(), HardwareInfo.GetCpuID()).Trim))
        mApplicationID = appId
        ' X8 always yields exactly eight uppercase hex digits, which the parsing constructor
        ' relies on when it takes characters 9 to 16.
        mHardwareID = crcObj.CRC32.ToString("X8")
        mMajorVersion = majorVersion
        mMinorVersion = minorVersion
        ' majorVersion must be 0–15 so it stays in the low nibble, and minorVersion 0–255 for
        ' CByte. For example, platform 1 with major 3 gives &H13, while a major of 20 would alter
        ' the platform nibble.
        mCodice = Base32.StringToBytes(appId & mHardwareID).Concat({CByte((mComputerType << 4) Or majorVersion), CByte(minorVersion)}).ToArray()
        mInstallationCodeString = Base32.InserisciSeparatore(Base32.BytesToBase32(mCodice))
    End Sub

    ''' <summary>
    ''' An empty or whitespace string leaves every field at a sentinel: Nothing bytes, empty IDs,
    ''' versions -1 and platform 0.
    ''' </summary>
    Public Sub New(ByVal installationCodeString As String)
        mInstallationCodeString = installationCodeString
        Dim cdx() As Byte = Nothing
        If (StringExtensions.IsNotEmptyOrWhiteSpace(installationCodeString)) Then
            cdx = Base32.Base32ToBytes(Base32.TogliSeparatore(installationCodeString))
        End If

        If cdx IsNot Nothing Then
            mCodice = cdx
            ' The decoded text is split by fixed positions, mirroring the building constructor:
            ' characters 1–8 are the application ID and 9–16 the hardware hash.
            mApplicationID = Left(Base32.BytesToString(cdx), 8)
            mHardwareID = Mid(Base32.BytesToString(cdx), 9, 8)
            ' The last two bytes hold platform and version. For example, &H13 then &H05 decode to
            ' platform 1, major 3, minor 5.
            Dim tv As Byte = cdx(cdx.Length - 2)
            mMajorVersion = tv And &HF
            mMinorVersion = cdx(cdx.Length - 1)
            Dim Plat As Integer = CInt(tv >> 4)
            ' Platform values of 6 or more are mapped to 0.
            If Plat < 6 Then
                mComputerType = CType(Plat, HardwareInfo.Platforms)
            Else
                mComputerType = 0
            End If
        Else
            mCodice = Nothing
            mApplicationID = String.Empty
            mMajorVersion = -1
            mMinorVersion = -1
            mHardwareID = String.Empty
            mComputerType = 0
        End If
    End Sub

    Public Shared Operator <>(ByVal ic1 As InstallationCode, ByVal ic2 As InstallationCode) As Boolean
        Return Not ic1 = ic2
    End Operator

    ''' <summary>
    ''' Codes are equal when both have byte arrays of the same length and content, or both have
    ''' none. A parsed code and a built code therefore compare by bytes, not by their formatted
    ''' strings.
    ''' </summary>
    Public Shared Operator =(ByVal ic1 As InstallationCode, ByVal ic2 As InstallationCode) As Boolean
        If ic1.mCodice IsNot Nothing AndAlso ic2.mCodice IsNot Nothing Then
            Dim b As Boolean = False
            If ic1.mCodice.Length = ic2.mCodice.Length Then
                b = True
                For i As Integer = 0 To ic1.mCodice.Length - 1
                    b = b And (ic1.mCodice(i) = ic2.mCodice(i))
                Next
            End If
            Return b
        ElseIf ic1.mCodice Is Nothing AndAlso ic2.mCodice Is Nothing Then
            Return True
        Else
            Return False
        End If
    End Operator

#Region " Codice License "
    Friend mCodice() As Byte
#End Region
End Class
