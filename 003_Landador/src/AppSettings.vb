' Keeps a saved list of per-application verification records, each keyed by an ID and a
' software/hardware flag, where the sign of the ID holds the last verification outcome.
' AppSettings loads through UserSettingsBase. GetAppSetting finds or creates a record. SetValue
' sets the sign so that IsOK reflects a result without losing the ID.
Imports Landador.Configurazione

Public Class AppSetting
    Private mID As Integer
    Private mTimeLastCall As DateTime
    Private mIsSoftware As Boolean

    ''' <summary>
    ''' L'id univoco del prodotto
    ''' </summary>
    Public Property ID() As Integer
        Get
            Return mID
        End Get
        Set(ByVal value As Integer)
            mID = value
        End Set
    End Property

    Public Property TimeLastCall() As DateTime
        Get
            Return mTimeLastCall
        End Get
        Set(ByVal value As DateTime)
            mTimeLastCall = value
        End Set
    End Property

    Public Property IsSoftware() As Boolean
        Get
            Return mIsSoftware
        End Get
        Set(ByVal value As Boolean)
            mIsSoftware = value
        End Set
    End Property

    ''' <summary>
    ''' True only for a positive ID, so a record marked failed by SetValue (negative ID) or one with
    ''' ID 0 reads as not OK.
    ''' </summary>
    Public ReadOnly Property IsOK() As Boolean
        Get
            Return mID > 0
        End Get
    End Property

    ''' <summary>
    ''' Takes the absolute value first, so calls set the sign rather than toggle it: ID 7 with isOK
    ''' False becomes -7, and a later call with True turns -7 back into 7.
    ''' </summary>
    Public Sub SetValue(isOK As Boolean)
        mID = Math.Abs(mID)
        If isOK = False Then
            mID = -mID
        End If
    End Sub
End Class

Public Class AppSettings
    Inherits UserSettingsBase

    Private ReadOnly mApplication As New List(Of AppSetting)
    Public ReadOnly Property Application() As List(Of AppSetting)
        Get
            Return mApplication
        End Get
    End Property

    Public Shared Shadows Function Restore(ByVal [file] As String) As AppSettings
        Return UserSettingsBase.Restore(Of AppSettings)([file])
    End Function

    ''' <summary>
    ''' Returns an empty instance both when the file is absent and when loading throws, so an
    ''' unreadable file resets every record.
    ''' </summary>
    Public Shared Shadows Function RestoreOrEmpty(ByVal [file] As String) As AppSettings
        If IO.File.Exists([file]) Then
            Try
                Return UserSettingsBase.Restore(Of AppSettings)([file])
            Catch ex As System.Exception
                Return New AppSettings()
            End Try
        Else
            Return New AppSettings()
        End If
    End Function

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal [file] As String)
        MyBase.New([file])
    End Sub
    Public Function GetAppSetting(id As Integer, isSoftware As Boolean) As AppSetting
        ' Matches on the absolute ID because failed records are stored negated: a lookup for 7
        ' finds 7 or -7. A new record gets the positive ID, so it starts as OK, and is added to
        ' the list; saving is left to the caller.
        Dim fnd As AppSetting = Application.Find(
            Function(x) Math.Abs(x.ID) = id AndAlso x.IsSoftware = isSoftware)
        If (fnd Is Nothing) Then
            fnd = New AppSetting With {.ID = id, .IsSoftware = isSoftware}
            Application.Add(fnd)
        End If
        Return fnd
    End Function
End Class
