' Persists the installation code, the registration code and which licence kind is active, loading
' through UserSettingsBase. Before loading, Restore and RestoreOrEmpty rewrite the file so that
' every "Licence" becomes "License", letting files that use that spelling load into these
' properties.
Imports Landador.Configurazione
Imports Landador.Utils

Public Class LicenseSettings
    Inherits UserSettingsBase

#Region " Costruttori "
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal [file] As String)
        MyBase.New([file])
    End Sub

#End Region

    Private mInstallationCode As String = String.Empty
    Private mRegistrationCode As String = String.Empty
    ''' <summary>
    ''' False by default, so fresh settings select the hardware licence until License.Init applies
    ''' the application's allowed kinds.
    ''' </summary>
    Private mSoftwareLicense As Boolean = False

    Public Property InstallationCode() As String
        Get
            Return mInstallationCode
        End Get
        Set(ByVal value As String)
            mInstallationCode = value
        End Set
    End Property
    Public Property RegistrationCode() As String
        Get
            Return mRegistrationCode
        End Get
        Set(ByVal value As String)
            mRegistrationCode = value
        End Set
    End Property
    Public Property SoftwareLicense() As Boolean
        Get
            Return mSoftwareLicense
        End Get

        Set(ByVal value As Boolean)
            mSoftwareLicense = value
        End Set
    End Property

    Public Shared Shadows Function Restore(ByVal [file] As String) As LicenseSettings
        checkFile([file])
        Return UserSettingsBase.Restore(Of LicenseSettings)([file])
    End Function

    ''' <summary>
    ''' Load errors are caught and replaced with empty settings, whereas Restore lets them
    ''' propagate.
    ''' </summary>
    Public Shared Shadows Function RestoreOrEmpty(ByVal [file] As String) As LicenseSettings
        If IO.File.Exists([file]) Then
            checkFile([file])
            Try
                Return UserSettingsBase.Restore(Of LicenseSettings)([file])
            Catch ex As System.Exception
                Return New LicenseSettings()
            End Try
        Else
            Return New LicenseSettings()
        End If
    End Function

    Private Shared Sub checkFile(ByVal [file] As String)
        If (IO.File.Exists([file])) Then
            Dim strDoc As String = FileUtils.ReadFromFile([file])
            ' The replacement covers the whole text, values included, and the file is written back
            ' only when it contains the word.
            If strDoc.Contains("Licence") Then
                strDoc = strDoc.Replace("Licence", "License")
                FileUtils.WriteToFile(strDoc, [file], True)
            End If
        End If
    End Sub


End Class
