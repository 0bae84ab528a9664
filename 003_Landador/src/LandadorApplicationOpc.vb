Imports Landador.Configurazione
Imports Landador.Driver
Imports Landador.OPCUA.Server
Imports Landador.Utility
''' <summary>
''' Adds an OPC server to LandadorAppBase. It routes the shared tag add, remove and update calls to
''' that server and publishes four internal variables: the running state, the project name, the
''' licensed tag count and the used tag count.
''' </summary>
Friend MustInherit Class LandadorApplicationOpc
  Inherits LandadorAppBase

  ''' <summary>
  ''' These four variables are Nothing until InitTags runs. The DriverAvviato setter,
  ''' startApplication and stopApplication all write mVariableIsRunning, so InitTags must run before
  ''' any of them.
  ''' </summary>
  Private mVariableIsRunning As VarInternal
  Private mVariableProjectName As VarInternal
  Private mVariableLicenseTags As VarInternal
  Private mVariableUsedTags As VarInternal

#Region "Server"

  ''' <summary>
  ''' Created on first access through the ServerOPC property, and never recreated afterwards.
  ''' </summary>
  Private WithEvents mServerOPC As ServerOPC
  Public ReadOnly Property ServerOPC As ServerOPC
    Get
      ' Lazy creation with no lock; initOPC is the first code here to read the property.
      If mServerOPC Is Nothing Then mServerOPC = New ServerOPC
      Return mServerOPC
    End Get
  End Property

  Private mSettingUA As SettingsUA
  Public Property SettingUA As SettingsUA
    Get
      Return mSettingUA
    End Get
    Set(value As SettingsUA)
      mSettingUA = value
    End Set
  End Property

  ''' <summary>
  ''' Lives in the global settings folder, while the log and config files below use the
  ''' per-application settings folder.
  ''' </summary>
  Public ReadOnly Property FileImpostazioniUA As String
    Get
      Return String.Concat(App.CartellaImpostazioniGlobali,
                           App.Assembly, "_Common.ini")
    End Get
  End Property

  '''<summary>Impostazioni di Log lato applicazione (logger definito solo nella classe LandadorApplication)</summary>
  Public ReadOnly Property FileLogUA As String
    Get
      Return String.Concat(App.CartellaImpostazioni,
                           App.Assembly, ".UA.log")
    End Get
  End Property

  Public ReadOnly Property FileConfigUA As String
    Get
      Return String.Concat(App.CartellaImpostazioni,
                           App.Assembly, ".config.xml")
    End Get
  End Property

#End Region

  ''' <summary>
  ''' Binds the shared tag delegates to this instance's server (creating it if needed) and loads the
  ''' UA settings. Init and InitService both call it before their base call, so the delegates are
  ''' already bound when base initialisation runs.
  ''' </summary>
  Private Sub initOPC()
    'Add VarInternal to OPC Server
    mAddTagDelegate = AddressOf ServerOPC.AddTag
    mRemoveTagDelegate = AddressOf ServerOPC.RemoveTag
    mUpdateTagDelegate = AddressOf ServerOPC.UpdateTag
    mUpdateWithTimestampTagDelegate = AddressOf ServerOPC.UpdateTagWithTimeStamp

    ' A missing or unreadable file yields default settings rather than an exception.
    mSettingUA = SettingsUA.RestoreOrEmpty(FileImpostazioniUA)

  End Sub


  ''' <summary>
  ''' Shared fields, so the static AddTag, RemoveTag and UpdateTag calls work without an instance.
  ''' There is one binding per process, and the most recent initOPC call wins.
  ''' </summary>
  Private Shared mAddTagDelegate As TagDelegate = Nothing, _
                 mRemoveTagDelegate As TagDelegate = Nothing, _
                 mUpdateTagDelegate As TagDelegate = Nothing, _
                 mUpdateWithTimestampTagDelegate As TagWithTimestampDelegate = Nothing

  Public Shared Property AddTagDelegate() As TagDelegate
    Get
      Return mAddTagDelegate
    End Get
    Set(ByVal value As TagDelegate)
      mAddTagDelegate = value
    End Set
  End Property

  Public Shared Property RemoveTagDelegate() As TagDelegate
    Get
      Return mRemoveTagDelegate
    End Get
    Set(ByVal value As TagDelegate)
      mRemoveTagDelegate = value
    End Set
  End Property

  Public Shared Property UpdateTagDelegate() As TagDelegate
    Get
      Return mUpdateTagDelegate
    End Get
    Set(ByVal value As TagDelegate)
      mUpdateTagDelegate = value
    End Set
  End Property

  Public Shared Property UpdateWithTimestampTagDelegate() As TagWithTimestampDelegate
    Get
      Return mUpdateWithTimestampTagDelegate
    End Get
    Set(ByVal value As TagWithTimestampDelegate)
      mUpdateWithTimestampTagDelegate = value
    End Set
  End Property

  ''' <summary>
  ''' Does nothing until initOPC has bound the delegate; the same holds for the three methods below.
  ''' </summary>
  Public Shared Sub AddTag(ByVal item As IVariable, ByVal quality As Quality)
    If mAddTagDelegate IsNot Nothing Then mAddTagDelegate(item, quality)
  End Sub

  Public Shared Sub RemoveTag(ByVal item As IVariable, ByVal quality As Quality)
    If mRemoveTagDelegate IsNot Nothing Then mRemoveTagDelegate(item, quality)
  End Sub

  Public Shared Sub UpdateTag(ByVal item As IVariable, ByVal quality As Quality)
    If mUpdateTagDelegate IsNot Nothing Then mUpdateTagDelegate(item, quality)
  End Sub

  Public Shared Sub UpdateTagWithTimestamp(ByVal item As IVariable, ByVal quality As Quality, ByVal timestamp As DateTime)
    If mUpdateWithTimestampTagDelegate IsNot Nothing Then mUpdateWithTimestampTagDelegate(item, quality, timestamp)
  End Sub

  Friend Overrides Sub Init(ByVal isSoftwareLicense As Boolean, ByVal isHardwareLicense As Boolean)
    initOPC()

    MyBase.Init(isSoftwareLicense, isHardwareLicense)
  End Sub

#Region "TAG interni"

  ''' <summary>
  ''' Registers the variables directly on the server, not through the shared delegates. Their
  ''' initial values are False, an empty string, -1 and -1.
  ''' </summary>
  Public Sub InitTags()
    'Init Tags

    mVariableIsRunning = New VarInternal("IsRunning", String.Empty, False, False, Nothing, True)
    mVariableProjectName = New VarInternal("ProjectName", String.Empty, False, String.Empty, Nothing, True)
    mVariableLicenseTags = New VarInternal("LicenseTags", String.Empty, False, -1, Nothing, True)
    mVariableUsedTags = New VarInternal("UsedTags", String.Empty, False, -1, Nothing, True)

    With ServerOPC
      .AddTag(mVariableIsRunning, Quality.Good)
      .AddTag(mVariableProjectName, Quality.Good)
      .AddTag(mVariableLicenseTags, Quality.Good)
      .AddTag(mVariableUsedTags, Quality.Good)
    End With
  End Sub

  ''' <summary>
  ''' Does nothing at all before InitTags. Each value is written only when it differs from the
  ''' current one, which avoids redundant updates to the published variables.
  ''' </summary>
  Public Overrides Sub UpdateVariableTags()
    'Used Tags
    If (mVariableUsedTags IsNot Nothing) Then
      ' The same local first holds the used count and is then reused for the licensed count.
      Dim usedTags As Integer = Me.PuntiApp

      If (usedTags <> CInt(mVariableUsedTags.Value)) Then
        mVariableUsedTags.Value = usedTags
      End If

      'GESTIONE ESPLICITA DELLE LICENZE SOFTWARE/HARDWARE
      With Me.License
        'Licence Tags
        If (.LicenseSetting.SoftwareLicense) Then
          If (.LSW.IsLicenced) Then
            usedTags = .LSW.Punti
          Else
            usedTags = -1
          End If
        Else
          If (.LicMx.IsLicenced) Then
            usedTags = .LicMx.Punti
          Else
            usedTags = -1
          End If
        End If
      End With

      ' Order matters here: 0 (unlimited) becomes Int32.MaxValue before -1 is turned into 0. For
      ' example, Punti 0 publishes 2147483647, Punti 500 publishes 500, and an unlicensed source
      ' publishes 0. Swapping the two checks would publish an unlicensed source as unlimited.
      If (usedTags = 0) Then
        usedTags = Int32.MaxValue
      End If
      If (usedTags = -1) Then
        usedTags = 0
      End If

      If (usedTags <> CInt(mVariableLicenseTags.Value)) Then
        mVariableLicenseTags.Value = usedTags
      End If
    End If
  End Sub

  ''' <summary>
  ''' Overloads hides the base property, so IsRunning is mirrored only when the property is set
  ''' through this type. The variable then takes the value read back from the base, not the value
  ''' that was passed in.
  ''' </summary>
  Public Overloads Property DriverAvviato() As Boolean
    Get
      Return MyBase.DriverAvviato
    End Get
    Set(ByVal value As Boolean)
      MyBase.DriverAvviato = value
      mVariableIsRunning.Value = MyBase.DriverAvviato
    End Set
  End Property

  Public ReadOnly Property VariableIsRunning() As VarInternal
    Get
      Return mVariableIsRunning
    End Get
  End Property

  ''' <summary>
  ''' Ritorna Variabile Interna contenente il nome di progetto corrente
  ''' </summary>
  Public ReadOnly Property VariableProjectName() As VarInternal
    Get
      Return mVariableProjectName
    End Get
  End Property

  ''' <summary>
  ''' Restituisce Variabile interna contenente il Numero di tag gestibili dalla licenza attuale (-1 in caso di licenza non valida)
  ''' </summary>
  Public ReadOnly Property VariableLicenseTags() As VarInternal
    Get
      Return mVariableLicenseTags
    End Get
  End Property
  ''' <summary>
  ''' Restituisce Variabile interna contenente il Numero di tag correntemente utilizzat
  ''' </summary>
  Public ReadOnly Property VariableUsedTags() As VarInternal
    Get
      Return mVariableUsedTags
    End Get
  End Property

#End Region

  ''' <summary>
  ''' After the base stop, the published IsRunning shows the actual driver state; startApplication
  ''' below does the same after a start.
  ''' </summary>
  Protected Overrides Sub stopApplication()
    MyBase.stopApplication()

    mVariableIsRunning.Value = MyBase.DriverAvviato
  End Sub

  Protected Overrides Sub startApplication()
    MyBase.startApplication()

    mVariableIsRunning.Value = MyBase.DriverAvviato
  End Sub

#Region "Servizio"

  ''' <summary>
  ''' The service-mode counterpart of Init, with the same ordering of initOPC before the base call.
  ''' </summary>
  Friend Sub InitService(ByVal isSoftwareLicense As Boolean, ByVal isHardwareLicense As Boolean)
    initOPC()
    MyBase.InitService(isSoftwareLicense, isHardwareLicense)
  End Sub

#End Region

#Region "Dynamic Items"


  ''' <summary>
  ''' The default has no dynamic items and returns Nothing; derived classes override it.
  ''' </summary>
  Public Overridable Function AddDynamicItem(ByVal item As String) As IVariable

    Return Nothing
  End Function

  Public Overridable Sub RemoveDynamicItem(ByVal variable As IVariable)

    'Nothing
  End Sub

#End Region

End Class
