Namespace Security
    ''' <summary>
    ''' Tipi di SID.
    ''' </summary>
    Public Enum SidType As Byte
        ''' <summary>
        ''' These numbers match Win32_Account SIDType values, and GetLocalAccounts filters on them.
        ''' </summary>
        Internal = 0
        User = 1
        [Group] = 2
        Domain = 3
        [Alias] = 4
        KnownGroup = 5
        Account = 6
        Invalid = 7
        Unknown = 8
        Computer = 9
        ''' <summary>
        ''' Internal server user (same value as Internal).
        ''' </summary>
        None = 0
        ''' <summary>
        ''' Well-known group (same value as KnownGroup).
        ''' </summary>
        WellKnownGroup = 5
    End Enum
End Namespace
