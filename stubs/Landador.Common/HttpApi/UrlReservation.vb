' Plain stand-in for Windows HTTP.sys URL reservations (netsh http urlacl): reservations are kept in a file,
' CommonApplicationData/Landador/urlacl.txt, one line per URL: url TAB user1,user2...
Imports System.IO

Namespace HttpApi

    Public Class UrlReservation

        Private Shared ReadOnly StoreFile As String =
            Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Landador", "urlacl.txt")

        Public Sub New(url As String)
            Me.Url = url
        End Sub

        Public ReadOnly Property Url As String

        ''' <summary>Accounts the reservation is granted to.</summary>
        Public ReadOnly Property Users As New List(Of String)

        ''' <summary>Grants the reservation to an account or group; an empty name is refused.</summary>
        Public Sub AddUser(accountName As String)
            If String.IsNullOrWhiteSpace(accountName) Then Throw New ArgumentException("No account name.", NameOf(accountName))
            If Not Users.Contains(accountName) Then Users.Add(accountName)
        End Sub

        ''' <summary>Stores the reservation, replacing one with the same URL.</summary>
        Public Sub Create()
            Dim all As List(Of UrlReservation) = GetAll().Where(Function(r) r.Url <> Url).ToList()
            all.Add(Me)
            WriteAll(all)
        End Sub

        Public Sub Delete()
            WriteAll(GetAll().Where(Function(r) r.Url <> Url).ToList())
        End Sub

        Public Shared Function GetAll() As IEnumerable(Of UrlReservation)
            Dim list As New List(Of UrlReservation)
            If Not File.Exists(StoreFile) Then Return list
            For Each line As String In File.ReadAllLines(StoreFile)
                Dim p As String() = line.Split(ControlChars.Tab)
                If p(0).Length = 0 Then Continue For
                Dim r As New UrlReservation(p(0))
                If p.Length > 1 Then r.Users.AddRange(p(1).Split({","c}, StringSplitOptions.RemoveEmptyEntries))
                list.Add(r)
            Next
            Return list
        End Function

        Private Shared Sub WriteAll(list As List(Of UrlReservation))
            Directory.CreateDirectory(Path.GetDirectoryName(StoreFile))
            File.WriteAllLines(StoreFile, list.Select(Function(r) r.Url & ControlChars.Tab & String.Join(",", r.Users)))
        End Sub

    End Class

End Namespace
