' Holds one user account for XML persistence. The plain password lives only in memory and is
' excluded from the XML. A companion property writes it under the element "Password" in encrypted
' form and decrypts it again on load, using a fixed key. The account kind decides whether the
' account counts as internal, which label describes it, and whether its display name comes from
' Name or Caption.
Imports System.Xml.Serialization
Imports Landador.Extensions.StringExtensions
Imports Landador.Security

Namespace OPCUA.Server

   ''' <summary>
   ''' User account. <br></br>
   ''' The password is stored encrypted.
   ''' </summary>
   Public Class User

#Region " Shared members "

      ''' <summary>
      ''' Key for the string encryption extensions; saved passwords can only be read back with the
      ''' same key that wrote them.
      ''' </summary>
      Private Const EncriptPassword As String = "ENCRYPTION_KEY_PLACEHOLDER"

#End Region

#Region " Private members "
      Private mCaption As String
      Private mName As String
      Private mSidType As SidType
      Private mDescription As String
      Private mIsReadonly As Boolean
      Private mPassword As String

#End Region

#Region " Public properties "

      Public Property Caption As String
         Get
            Return mCaption
         End Get
         Set(value As String)
            mCaption = value
         End Set
      End Property

      Public Property Description As String
         Get
            Return mDescription
         End Get
         Set(value As String)
            mDescription = value
         End Set
      End Property

      Public Property Name As String
         Get
            Return mName
         End Get
         Set(value As String)
            mName = value
         End Set
      End Property

      Public Property SidType As SidType
         Get
            Return mSidType
         End Get
         Set(value As SidType)
            mSidType = value
         End Set
      End Property
      Public Property IsReadonly As Boolean
         Get
            Return mIsReadonly
         End Get
         Set(value As Boolean)
            mIsReadonly = value
         End Set
      End Property

      ''' <summary>
      ''' Kept out of the XML so the clear text is never written to disk; PasswordEncripted carries
      ''' the value instead.
      ''' </summary>
      <XmlIgnore>
      Public Property Password As String
         Get
            Return mPassword
         End Get
         Set(value As String)
            mPassword = value
         End Set
      End Property
      ''' <summary>
      ''' Serialized under the element name "Password", so the file holds only the encrypted form.
      ''' </summary>
      <XmlElement(ElementName:="Password")>
      Public Property PasswordEncripted As String
         Get
            ' Encrypted again on each read, so serialization always reflects the current password.
            Return mPassword.EncryptToString(EncriptPassword)
         End Get
         Set(value As String)
            ' If the stored value cannot be decrypted, for example because it was written with
            ' another key, the password becomes empty and loading the rest of the account still
            ' succeeds.
            Try
               mPassword = value.DecryptFromString(EncriptPassword)
            Catch ex As Exception
               mPassword = String.Empty
            End Try
         End Set
      End Property

      Public ReadOnly Property IsInternal As Boolean
         Get
            Return mSidType = SidType.Internal
         End Get
      End Property

      Public ReadOnly Property UserType As String
         Get
            If mSidType = SidType.Internal Then
               Return "OPC UA Server"
            End If
            Return "Windows"
         End Get
      End Property

      Public ReadOnly Property FullName As String
         Get
            ' Internal accounts are shown by their login name, and other accounts by their
            ' caption.
            If mSidType = SidType.Internal Then
               Return mName
            End If
            Return mCaption
         End Get
      End Property

#End Region

#Region " Constructors "

      ''' <summary>
      ''' XmlSerializer calls this constructor, so an account loaded without a SidType element stays
      ''' internal.
      ''' </summary>
      Public Sub New()
         mSidType = SidType.Internal
      End Sub

#End Region

#Region " Public methods "

#End Region

#Region "Private methods"

#End Region

   End Class

End Namespace
