Imports System.Collections.ObjectModel
Imports System.Management
Imports System.Security.Principal

Namespace Security
    ''' <summary>
    ''' Classe quale rappresenta un account windows.
    ''' </summary>
    Public Class Account
        ''' <summary>
        ''' Breve descrizione dell'oggetto.
        ''' </summary>
        Private ReadOnly mCaption As String
        ''' <summary>
        ''' Descrive lo scopo o l'uso dell'oggetto.
        ''' </summary>
        Private ReadOnly mDescription As String
        ''' <summary>
        ''' Nome del dominio cui appartiene questo account.
        ''' </summary>
        Private ReadOnly mDomain As String
        ''' <summary>
        ''' True se l'account è locale, false se l'account è di dominio.
        ''' </summary>
        Private ReadOnly mLocalAccount As Boolean
        ''' <summary>
        ''' Nome dell'account.
        ''' </summary>
        Private ReadOnly mName As String
        ''' <summary>
        ''' Identificatore SID
        ''' </summary>
        Private ReadOnly mSid As String
        ''' <summary>
        ''' Tipo di Identificatore SID (Alias, Group, User, ...)
        ''' </summary>
        Private ReadOnly mSidType As SidType
        ''' <summary>
        ''' Stato attuale dell'oggetto.
        ''' </summary>
        Private ReadOnly mStatus As String

        ''' <summary>
        ''' Every value is copied out of the WMI object here, so the Account stays usable after that
        ''' object is disposed.
        ''' </summary>
        Friend Sub New(ByVal obj As ManagementBaseObject)
            mCaption = obj.GetPropertyValue("Caption").ToString
            mDescription = obj.GetPropertyValue("Description").ToString
            mDomain = obj.GetPropertyValue("Domain").ToString
            mLocalAccount = CBool(obj.GetPropertyValue("LocalAccount"))
            mName = obj.GetPropertyValue("Name").ToString
            mSid = obj.GetPropertyValue("SID").ToString
            ' SIDType goes through Byte to match the enum's underlying type. A number the enum
            ' does not list still converts, just without a name.
            mSidType = CType(CByte(obj.GetPropertyValue("SIDType")), SidType)
            mStatus = obj.GetPropertyValue("Status").ToString
        End Sub
        Public ReadOnly Property Caption As String
            Get
                Return mCaption
            End Get
        End Property
        Public ReadOnly Property Description As String
            Get
                Return mDescription
            End Get
        End Property
        Public ReadOnly Property Domain As String
            Get
                Return mDomain
            End Get
        End Property
        Public ReadOnly Property LocalAccount As Boolean
            Get
                Return mLocalAccount
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property
        Public ReadOnly Property SID As String
            Get
                Return mSid
            End Get
        End Property
        Public ReadOnly Property SidType As SidType
            Get
                Return mSidType
            End Get
        End Property
        Public ReadOnly Property Status As String
            Get
                Return mStatus
            End Get
        End Property
        ''' <summary>
        ''' Restituisce un account di tipo <see cref="NTAccount"/>.
        ''' </summary>
        Public ReadOnly Property NTAccount As NTAccount
            Get
                ' Built from the bare name only. The round trip through the SID gives back the
                ' name as Windows qualifies it, for example with its domain or machine prefix. A
                ' name that cannot be mapped makes Translate throw.
                Dim account As New NTAccount(mName)
                'Converte in sid
                Dim sid As SecurityIdentifier = CType(account.Translate(GetType(SecurityIdentifier)), SecurityIdentifier)
                'Ri-converte in NTAccount
                Return CType(sid.Translate(GetType(NTAccount)), NTAccount)
            End Get
        End Property
        ''' <summary>
        ''' Restituisce gli account locali.
        ''' </summary>
        ''' <param name="sidtype">Tipologia di account da ottenere.</param>
        Public Shared Function GetLocalAccounts(ByVal sidtype As SidType) As ReadOnlyCollection(Of Account)
            Dim collectionGroupsWMI As ManagementObjectCollection
            Dim list As List(Of Account)
            ' Example: SidType.Alias gives the filter "SIDType = 4". Only local accounts match.
            Dim searcher As New ManagementObjectSearcher("Select * from Win32_Account  Where LocalAccount = True AND SIDType = " & CByte(sidtype).ToString)
            collectionGroupsWMI = searcher.Get
            searcher.Dispose()
            list = New List(Of Account)(collectionGroupsWMI.Count)
            For Each group As ManagementBaseObject In collectionGroupsWMI
                list.Add(New Account(group))
                ' Disposed as soon as the constructor has copied its values.
                group.Dispose()
            Next
            collectionGroupsWMI.Dispose()
            ' The read-only wrapper stops callers from changing the returned list.
            Return New ReadOnlyCollection(Of Account)(list)
        End Function
        ''' <summary>
        ''' Restituisce tutti gli account locali (users, gruppi e gruppi di sistema).
        ''' </summary>
        Public Shared Function GetAllLocalAccounts() As ReadOnlyCollection(Of Account)
            ' Runs three WMI queries, and the results come in this order: users, then aliases,
            ' then well-known groups. Group, Domain and the other types are never included.
            Dim list As New List(Of Account)
            'Add user
            list.AddRange(GetLocalAccounts(Security.SidType.User))
            'Add group
            list.AddRange(GetLocalAccounts(Security.SidType.Alias))
            list.AddRange(GetLocalAccounts(Security.SidType.KnownGroup))
            Return New ReadOnlyCollection(Of Account)(list)
        End Function
        ''' <inheritdoc/>
        Public Overrides Function ToString() As String
            ' Returns the bare name, without any domain.
            Return mName
        End Function
    End Class
End Namespace
