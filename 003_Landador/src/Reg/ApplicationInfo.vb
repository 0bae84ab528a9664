' Carries a registration record (application name, installation code, registration code and host
' name) and converts it to and from XML with XmlSerializer. GetBytes serializes it to a memory
' buffer. GetFromBytes and GetFromString parse bytes or text back and turn any parse failure into
' Nothing. Clone makes an independent copy by serializing and then deserializing. Restore loads a
' saved instance through the generic UserSettingsBase.Restore.
Imports System.IO
Imports System.Xml.Serialization
Imports Landador.Configurazione

Namespace Reg

    ''' <summary>
    '''     Classe ApplicationInfo.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Class ApplicationInfo
        Inherits UserSettingsBase

        ''' <summary>
        ''' XmlSerializer needs a public parameterless constructor to create instances when
        ''' deserializing.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal application As String, _
                            ByVal installationCode As String, _
                            ByVal registrationCode As String, _
                            ByVal hostName As String)
            mApplication = application
            mInstallationCode = installationCode
            mRegistrationCode = registrationCode
            mHostName = hostName
        End Sub


        Private mApplication As String
        Private mInstallationCode As String
        Private mRegistrationCode As String
        Private mHostName As String

        ''' <summary>
        '''     Application Name.
        ''' </summary>
        Property Application As String
            Get
                Return mApplication
            End Get
            Set(Value As String)
                mApplication = Value
            End Set
        End Property

        ''' <summary>
        '''     Installation Code.
        ''' </summary>
        Property InstallationCode As String
            Get
                Return mInstallationCode
            End Get
            Set(Value As String)
                mInstallationCode = Value
            End Set
        End Property

        ''' <summary>
        '''     Registration Code.
        ''' </summary>
        Property RegistrationCode As String
            Get
                Return mRegistrationCode
            End Get
            Set(Value As String)
                mRegistrationCode = Value
            End Set
        End Property

        ''' <summary>
        '''     Host Name.
        ''' </summary>
        Property HostName As String
            Get
                Return mHostName
            End Get
            Set(Value As String)
                mHostName = Value
            End Set
        End Property

        ''' <summary>
        '''     Serialize Object to Bytes.
        ''' </summary>
        Public Function GetBytes() As Byte()
            Dim ms As MemoryStream = New MemoryStream()
            Dim serializer As XmlSerializer = New XmlSerializer(GetType(ApplicationInfo))
            serializer.Serialize(ms, Me)
            ms.Position = 0
            ' GetBuffer returns the stream's internal array, whose length is its capacity and can
            ' be larger than the number of bytes written, so the result may end with unused zero
            ' bytes.
            Return ms.GetBuffer()
        End Function

        ''' <summary>
        '''     Deserialize Bytes to Object.
        ''' </summary>
        Public Shared Function GetFromBytes(ByVal bytes As Byte()) As ApplicationInfo
            ' The stream is built outside the Try, so a Nothing array throws to the caller instead
            ' of returning Nothing.
            Dim ms As MemoryStream = New MemoryStream(bytes)
            Dim serializer As XmlSerializer = New XmlSerializer(GetType(ApplicationInfo))
            Try
                ms.Position = 0
                ' Malformed or mismatched XML makes Deserialize throw, and the Catch turns that
                ' into Nothing.
                Return DirectCast(serializer.Deserialize(ms), ApplicationInfo)

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        '''     Deserialize String to Object.
        ''' </summary>
        Public Shared Function GetFromString(ByVal s As String) As ApplicationInfo

            ' The reader is created outside the Try, so a Nothing string throws to the caller; the
            ' Finally closes the reader on both the success path and the failure path.
            Dim str As StringReader = New StringReader(s)

            Try
                Dim serializer As XmlSerializer = New XmlSerializer(GetType(ApplicationInfo))
                Return DirectCast(serializer.Deserialize(str), ApplicationInfo)
            Catch ex As Exception
                Return Nothing
            Finally
                str.Close()
                str.Dispose()
            End Try

        End Function

        ''' <summary>
        '''     Clona Oggetto.
        ''' </summary>
        Public Function Clone() As ApplicationInfo
            ' The copy carries only what XmlSerializer writes, which is the public read/write
            ' members; unlike GetFromBytes, any serialization error here propagates to the caller.
            Dim ms As MemoryStream = New MemoryStream()
            Dim serializer As XmlSerializer = New XmlSerializer(GetType(ApplicationInfo))
            serializer.Serialize(ms, Me)
            ms.Position = 0
            Return DirectCast(serializer.Deserialize(ms), ApplicationInfo)
        End Function

        ''' <summary>
        '''     Ripristina le impostazioni dell'utente.
        ''' </summary>
        Public Shared Shadows Function Restore(ByVal [file] As String) As ApplicationInfo
            ' Shadows the base Restore so that callers get a typed ApplicationInfo.
            Return UserSettingsBase.Restore(Of ApplicationInfo)([file])
        End Function

        ''' <summary>
        '''     Ripristina le impostazioni dell'utente.
        ''' </summary>
        Public Shared Shadows Function Restore() As ApplicationInfo
            ' Calls the generic overload with no file argument.
            Return UserSettingsBase.Restore(Of ApplicationInfo)()
        End Function

    End Class
End Namespace
