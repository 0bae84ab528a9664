Imports Landador.Extensions
Imports Landador.ModbusSlave
Imports Landador.OPCUA
Imports Landador.OPCUA.Configuration
Imports Landador.OPCUA.Utility
Imports Opc.Ua
Imports Opc.Ua.Server

Namespace Driver
''' <summary>
''' ServerOPC connects driver IVariable items to an OPC UA server. LoadConfiguration builds the
''' application configuration. Initialize checks the certificate, starts LandadorServer and calls
''' initTags. AddTag, UpdateTag and RemoveTag then keep the node manager's address space in step
''' with the items, and node-manager callbacks send client writes and dynamic item requests back to
''' the driver.
''' </summary>
Public Class ServerOPC : Implements IDisposable

    ''' <summary>
    ''' Stays Nothing until LoadConfiguration succeeds. Initialize reads it with no null check, so
    ''' LoadConfiguration must be called and must succeed first.
    ''' </summary>
    Private mConfiguration As ApplicationConfiguration
    Private ReadOnly mServer As New OPCUA.Server.LandadorServer("Landador", "OPC Server UA Modbus Slave", "http://www.vendor.example", "."c)
    Private mLogger As McLog.Log
    Private mSetting As SettingsUA

    ''' <summary>
    ''' Declared WithEvents so mTimer_Elapsed is attached through Handles. initTags creates it only
    ''' when the node manager exists, and Dispose uses its presence to decide whether to stop the
    ''' server.
    ''' </summary>
    Private WithEvents mTimer As System.Timers.Timer
    Private mVariableClientConnected As VarInternal
    ''' <summary>
    ''' Lets OnWriteVariable and OnRemoveNode find the IVariable from the NodeState the node manager
    ''' passes. AddTag fills it together with mOPCItemsID, and RemoveTag empties both.
    ''' </summary>
    Private ReadOnly mOPCItemsNode As New Dictionary(Of Opc.Ua.NodeState, IVariable)
    Private ReadOnly mOPCItemsID As New Dictionary(Of Integer, IVariable)
    ''' <summary>
    ''' Set by Initialize. While these are Nothing, OnUnknownNodeId answers False and OnRemoveNode
    ''' does nothing.
    ''' </summary>
    Private mOnAddDynamicItem As AddDynamicItemDelegate
    Private mOnRemoveDynamicItem As RemoveDynamicItemDelegate

#Region " IDisposable Support "

    Private disposedValue As Boolean

    ''' <summary>
    ''' disposedValue makes repeated calls no-ops. With disposing False nothing is released and only
    ''' the flag is set.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If mTimer IsNot Nothing Then
                    mTimer.Stop()
                    mTimer.Dispose()
                    ' The timer exists only once Initialize has started the server.
                    mServer.Stop()
                End If
                ' Detaches the handler that Initialize attaches only when auto-accept is on.
                ' Removing a handler that was never added leaves the event unchanged.
                If mConfiguration IsNot Nothing Then RemoveHandler mConfiguration.CertificateValidator.CertificateValidation, AddressOf certificateValidator_CertificateValidation
            End If
            Me.disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    Public ReadOnly Property Server As OPCUA.Server.LandadorServer
        Get
            Return mServer
        End Get
    End Property

    Public ReadOnly Property Configuration As Opc.Ua.ApplicationConfiguration
        Get
            Return mConfiguration
        End Get
    End Property
    ''' <summary>
    ''' True only means LoadConfiguration produced a configuration. It says nothing about whether
    ''' Initialize started the server.
    ''' </summary>
    Public ReadOnly Property IsConfigurationOK() As Boolean
        Get
            Return mConfiguration IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property VariableClientConnected As VarInternal
        Get
            Return mVariableClientConnected
        End Get
    End Property
    Public Property Logger As McLog.Log
        Get
            Return mLogger
        End Get
        Private Set(value As McLog.Log)
            mLogger = value
            ' Also passes the log to ClientUtils.Logger, which the certificate callback writes to.
            ClientUtils.Logger.SetMcLog(mLogger)
        End Set
    End Property

    ''' <summary>
    ''' Returns the session count that the timer stores, or 0 before initTags has created the
    ''' variable.
    ''' </summary>
    Public ReadOnly Property ClientConnections() As Integer
        Get
            If mVariableClientConnected IsNot Nothing Then
                Return CInt(mVariableClientConnected.Value)
            Else
                Return 0
            End If
        End Get
    End Property
    ''' <summary>
    ''' Runs for certificate validation failures once Initialize has attached it. Only a
    ''' BadCertificateUntrusted error is accepted; any other error is left unaccepted and logged.
    ''' </summary>
    Private Sub certificateValidator_CertificateValidation(validator As CertificateValidator, e As CertificateValidationEventArgs)
        If e.Error IsNot Nothing AndAlso e.Error.Code = StatusCodes.BadCertificateUntrusted Then
            e.Accept = True
            ClientUtils.Logger.Trace(McLog.TipoLog.Informazioni, Risorse.TestiOpcUa.CertificateAutomaticallyAccepted, e.Certificate.Subject)
        Else
            ClientUtils.Logger.Trace(New ServiceResultException(e.Error), Risorse.TestiOpcUa.ErrorAcceptingCertificate)
        End If
    End Sub

    ''' <summary>
    ''' The Static counter persists between calls and skips handles still in use. Handles start at
    ''' 1, so 0 can keep meaning "not registered" in AddTag and RemoveTag. Example: with handles 1
    ''' and 2 registered, the next call returns 3.
    ''' </summary>
    Private Function getHandle() As Integer
        Static h As Integer = 0
        h += 1
        While mOPCItemsID.ContainsKey(h)
            h += 1
        End While
        Return h
    End Function

    ''' <summary>
    ''' Does nothing unless the item has a non-blank ItemID, is not yet registered (Handle 0) and
    ''' the node manager exists. The node kind follows the value: a VarInternal becomes a property,
    ''' an array becomes a variable with the array's rank, and anything else becomes a scalar
    ''' variable. Example: an Int16() value gives a rank-1 variable, while Byte() maps to ByteString
    ''' and takes the scalar path.
    ''' </summary>
    Public Sub AddTag(ByVal item As IVariable, ByVal quality As Quality)
        With item
            If .ItemID.IsNotEmptyOrWhiteSpace AndAlso .Handle = 0 AndAlso mServer.LandadorNodeManager IsNot Nothing Then


                Dim ar As AccessRights = AccessRights.CurrentReadOrWrite

                ' Only writable items get write access, so only they can reach OnWriteVariable.
                If Not .IsWritable Then
                    ar = AccessRights.CurrentRead
                End If

                ' .Value must not be Nothing, because both the CLR type and the OPC UA built-in
                ' type are read from it.
                Dim itemType As Type = .Value.GetType
                Dim buitype As BuiltInType = TypeInfo.GetBuiltInType(TypeInfo.GetDataTypeId(.Value))
                Dim nd As NodeState
                If TypeOf item Is VarInternal Then
                    nd = mServer.LandadorNodeManager.AddProperty(.ItemID, buitype, Driver.ServerOPC.QualityToStatusCode(quality), Date.UtcNow, ar, .Description)
                ElseIf itemType.IsArray AndAlso buitype <> BuiltInType.ByteString Then
                    nd = mServer.LandadorNodeManager.AddVariable(.ItemID, buitype, itemType.GetArrayRank, Driver.ServerOPC.QualityToStatusCode(quality), Date.UtcNow, ar, .Description)
                Else
                    nd = mServer.LandadorNodeManager.AddVariable(.ItemID, buitype, Driver.ServerOPC.QualityToStatusCode(quality), Date.UtcNow, ar, .Description)
                End If

                ' When no node is created, Handle stays 0 so a later AddTag call can try again.
                If nd IsNot Nothing Then
                    item.Handle = getHandle()
                    mOPCItemsNode.Add(nd, item)
                    mOPCItemsID.Add(item.Handle, item)
                Else
                    item.Handle = 0
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Only acts on items that AddTag registered (Handle &gt; 0). Resetting Handle to 0 afterwards
    ''' lets the item be added again.
    ''' </summary>
    Public Sub RemoveTag(ByVal item As IVariable, ByVal quality As Quality)
        With item
            If .Handle > 0 Then
                ' When no NodeState is found for the ItemID, only the entry in the handle map is
                ' dropped.
                Dim nd As NodeState = mServer.LandadorNodeManager.Find(.ItemID)
                If nd IsNot Nothing Then
                    mOPCItemsNode.Remove(nd)
                End If
                mOPCItemsID.Remove(.Handle)
                mServer.LandadorNodeManager.RemoveTag(.ItemID)
                .Handle = 0
            End If
        End With
    End Sub

    ''' <summary>
    ''' Stamps the update with the current UTC time.
    ''' </summary>
    Public Sub UpdateTag(ByVal item As IVariable, ByVal quality As Quality)
        UpdateTagWithTimeStamp(item, quality, Date.UtcNow)
    End Sub
    ''' <summary>
    ''' Pushes the item's value and mapped status to the node found by ItemID. Unlike AddTag, which
    ''' returns quietly, this throws when the server or node manager is Nothing.
    ''' </summary>
    Public Sub UpdateTagWithTimeStamp(ByVal item As IVariable, ByVal quality As Quality, ByVal timestamp As Date)
        With item
            If mServer Is Nothing Then
                Throw New Exception("Me.mServer Is Nothing!!!!!")
            End If
            If Me.mServer.LandadorNodeManager Is Nothing Then
                Throw New Exception("Me.mServer.LandadorNodeManager Is Nothing!!!!!")
            End If

            Me.mServer.LandadorNodeManager.UpdateTag(.ItemID, .Value, Driver.ServerOPC.QualityToStatusCode(quality), timestamp)
        End With
    End Sub

    ''' <summary>
    ''' Maps driver quality to OPC UA status codes, with LastKnownValue reported as Uncertain. A
    ''' Quality that is not listed leaves the Select and returns the default StatusCode value.
    ''' </summary>
    Public Shared Function QualityToStatusCode(ByVal quality As Quality) As StatusCode
        Select Case quality
            Case Quality.Bad
                Return StatusCodes.Bad

            Case Quality.CommFailure
                Return StatusCodes.BadCommunicationError

            Case Quality.ConfigurationError
                Return StatusCodes.BadConfigurationError

            Case Quality.DeviceFailure
                Return StatusCodes.BadDeviceFailure

            Case Quality.NotConnected
                Return StatusCodes.BadNotConnected

            Case Quality.OutOfService
                Return StatusCodes.BadOutOfService

            Case Quality.SensorFailure
                Return StatusCodes.BadSensorFailure

            Case Quality.LastKnownValue
                Return StatusCodes.UncertainLastUsableValue

            Case Quality.Uncertain
                Return StatusCodes.Uncertain

            Case Quality.Good
                Return StatusCodes.Good

        End Select
    End Function

    ''' <summary>
    ''' Must run after StartAsync, because AddTag needs the node manager. ClientConnected is a
    ''' VarInternal, so AddTag publishes it as a property.
    ''' </summary>
    Private Sub initTags()
        mVariableClientConnected = New VarInternal("ClientConnected", String.Empty, False, 0, Nothing, True)
        AddTag(mVariableClientConnected, Quality.Good)

        If mServer.LandadorNodeManager IsNot Nothing Then
            ' Set delegates for OPC Item value write and item removal.
            mServer.LandadorNodeManager.OnWriteVariable = AddressOf Me.OnWriteVariable

            ' Set the delegates for dynamic item handling.
            mServer.LandadorNodeManager.OnUnknownNodeId = AddressOf Me.OnUnknownNodeId
            mServer.LandadorNodeManager.OnRemoveNode = AddressOf Me.OnRemoveNode

            ' The interval is 1000 ms, so the published connection count can lag real sessions by
            ' up to about a second.
            mTimer = New System.Timers.Timer(1000)
            mTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Runs on a timer thread. Value is assigned only when the server's session count differs from
    ''' the stored one.
    ''' </summary>
    Private Sub mTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles mTimer.Elapsed
        Dim sessionCount As Integer = Me.mServer.CurrentInstance.SessionManager.GetSessions.Count
        If sessionCount <> CInt(mVariableClientConnected.Value) Then
            mVariableClientConnected.Value = sessionCount
        End If
    End Sub

    ''' <summary>
    ''' The node manager calls this for client writes. First the value is checked against the node's
    ''' DataType and ValueRank, and BadTypeMismatch is returned on failure. Next an indexed write to
    ''' an array is merged into the current array. Finally the value goes to the matching IVariable.
    ''' Example: writing {9} with index range 1 to current {1,2,3} gives {1,9,3}, which is what
    ''' WriteValue receives.
    ''' </summary>
    Private Function OnWriteVariable(context As ISystemContext, node As NodeState,
                                     indexRange As NumericRange, dataEncoding As QualifiedName, ByRef value As Object,
                                     ByRef statusCode As StatusCode, ByRef timestamp As Date) As Opc.Ua.ServiceResult

        Dim sItemName As String = "Write OPC Item <<{0}>>: ".FormatWith(node.DisplayName)
        Dim variable As BaseVariableState = TryCast(node, BaseVariableState)
        Dim valueTypeInfo As TypeInfo = Opc.Ua.TypeInfo.IsInstanceOfDataType(
        value,
        variable.DataType,
        variable.ValueRank,
        context.NamespaceUris,
        context.TypeTable)

        If valueTypeInfo Is Nothing OrElse valueTypeInfo Is TypeInfo.Unknown Then
            Return StatusCodes.BadTypeMismatch
        End If

        ' A ValueRank of 0 or more marks an array node. For scalars (ValueRank -1) any index range
        ' is ignored.
        If variable.ValueRank >= 0 AndAlso indexRange <> NumericRange.Empty Then
            Dim target As Object = variable.Value
            Dim rvt As Opc.Ua.ServiceResult = indexRange.UpdateRange(
            target,
            value)
            If Opc.Ua.ServiceResult.IsBad(rvt) Then
                Return rvt
            End If
            value = target
        End If

        ' The dictionary indexer throws if the node was not registered through AddTag.
        Dim item As IVariable = mOPCItemsNode(node)
        mLogger.WriteTrace(sItemName & Utils.Converter.AllToString(value), True)
        ' The value is logged before the write. WriteValue's Boolean result alone chooses Good or
        ' Bad.
        If item.WriteValue(value) Then
            Return Opc.Ua.ServiceResult.Good
        Else
            Return StatusCodes.Bad
        End If

    End Function

    ''' <summary>
    ''' Only dynamic items are passed to the removal delegate. The indexer throws for unknown nodes,
    ''' and the empty Catch makes those removals silent.
    ''' </summary>
    Private Sub OnRemoveNode(ByVal node As NodeState)
        If mOnRemoveDynamicItem IsNot Nothing Then
            Try
                Dim item As IVariable = mOPCItemsNode.Item(node)
                If item IsNot Nothing AndAlso item.Dynamic Then
                    mOnRemoveDynamicItem(item)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Called for NodeIds the node manager does not know. Only identifiers in namespace index 1 are
    ''' offered to the add delegate, and True means the delegate returned an item.
    ''' </summary>
    Private Function OnUnknownNodeId(ByVal nodeID As NodeId) As Boolean
        If Me.mOnAddDynamicItem IsNot Nothing AndAlso nodeID.NamespaceIndex = 1 Then
            Return mOnAddDynamicItem(nodeID.Identifier.ToString) IsNot Nothing
        End If
        Return False
    End Function

    ''' <summary>
    ''' mConfiguration is cleared first, so a failed load leaves it Nothing and IsConfigurationOK
    ''' False. The configuration is built in code, saved to FileConfigUA, then read back through
    ''' LoadAsync and FixupAppConfig.
    ''' </summary>
    Public Async Function LoadConfiguration(logger As McLog.Log, setting As SettingsUA) As Task
        Me.Logger = logger
        mConfiguration = Nothing
        mSetting = setting

        Dim config As New ApplicationConfiguration()
        Dim ApplicationName As String = "Landador OPC Server UA Modbus Slave"

        config.ApplicationType = ApplicationType.Server
        config.ApplicationName = ApplicationName
        ' The host name is part of the URI, with special characters removed from the application
        ' name, so the URI differs from machine to machine.
        config.ApplicationUri = "urn:{0}:{1}".FormatWith(Opc.Ua.Utils.GetHostName(), ApplicationName.RemoveAllSpecialCharacters)
        config.ProductUri = "uri:{0}:{1}".FormatWith("http://www.vendor.example", ApplicationName.RemoveAllSpecialCharacters)
        config.TransportQuotas = setting.TransportQuotas
        config.ServerConfiguration = ServerConfigFunctions.GetServerConfiguration(setting.ServerConfig)

        ' configurazione certificati
        config.SecurityConfiguration = New SecurityConfiguration()
        With config.SecurityConfiguration
            .ApplicationCertificate = New CertificateIdentifier()
            With .ApplicationCertificate
                .StoreType = CertificateStoreType.Directory
                .StorePath = "%ProgramData%\{0}\CertificateStores\PrivateKeys".FormatWith("Landador")
                ' The subject name also contains the host name, so each machine needs its own
                ' application certificate.
                .SubjectName = "CN={0}, C=IT, S=Italy, O={1}, DC={2}".FormatWith(ApplicationName, "Landador", Opc.Ua.Utils.GetHostName())
            End With

            With .TrustedIssuerCertificates
                .StoreType = CertificateStoreType.Directory
                .StorePath = "%ProgramData%\{0}\CertificateStores\CertificateAuthorities".FormatWith("Landador")
            End With

            With .TrustedPeerCertificates
                .StoreType = CertificateStoreType.Directory
                .StorePath = "%ProgramData%\{0}\CertificateStores\TrustList".FormatWith("Landador")
            End With

            .RejectedCertificateStore = New CertificateStoreIdentifier()
            With .RejectedCertificateStore
                .StoreType = CertificateStoreType.Directory
                .StorePath = "%ProgramData%\{0}\CertificateStores\RejectedCertificates".FormatWith("Landador")
            End With

            ' Initialize reads this same flag to decide whether to attach the certificate handler.
            .AutoAcceptUntrustedCertificates = setting.ServerConfig.AutoAcceptUntrustedCertificates
        End With

        ' configurazione file di trace
        config.TraceConfiguration = New TraceConfiguration
        With config.TraceConfiguration
            .OutputFilePath = modMain.LandadorApplication.FileLogUA
            .DeleteOnLoad = setting.ServerConfig.DeleteTraceOnLoad
            .TraceMasks = setting.ServerConfig.TraceMasks
        End With

        ' The configuration the server uses is the one reloaded from this file, not the object
        ' built above.
        config.SaveToFile(modMain.LandadorApplication.FileConfigUA)

        Dim applicazioneConfig As Opc.Ua.ApplicationConfiguration = Nothing
        Try
            ' Load errors are logged and swallowed, which leaves applicazioneConfig Nothing.
            applicazioneConfig = Await Opc.Ua.ApplicationConfiguration.LoadAsync(New IO.FileInfo(modMain.LandadorApplication.FileConfigUA), ApplicationType.Server, Nothing, True, Nothing, Nothing).ConfigureAwait(False)
            Landador.OPCUA.Configuration.ApplicationInstance.FixupAppConfig(applicazioneConfig)
        Catch ex As Exception
            logger.WriteError("Could not load configuration file: " & ex.Message, True)
        End Try

        mConfiguration = applicazioneConfig
    End Function

    Public Async Function Initialize() As Task(Of Boolean)
        ' Overload without dynamic items, so unknown NodeIds are refused and node removals are not
        ' forwarded.
        Return Await Initialize(Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Runs in order: store the delegates, check the certificate, attach the handler, start the
    ''' server, then initTags. Each failure returns False before initTags, so no timer exists and
    ''' Dispose does not stop the server.
    ''' </summary>
    Public Async Function Initialize(onAddDynamicItem As AddDynamicItemDelegate, onRemoveDynamicItem As RemoveDynamicItemDelegate) As Task(Of Boolean)
        mOnAddDynamicItem = onAddDynamicItem
        mOnRemoveDynamicItem = onRemoveDynamicItem

        'check certificati
        Try
            ' Any exception is logged together with the certificate installation hint and ends
            ' Initialize before the server starts.
            Await Landador.OPCUA.Configuration.ApplicationInstance.CheckApplicationInstanceCertificate(mConfiguration, False, 0, 360)
        Catch ex As Exception
            mLogger.WriteError(ex.Message & vbNewLine & Risorse.TestiOpcUa.CertificateInstall, True)
            Return False
        End Try

        If mConfiguration.SecurityConfiguration IsNot Nothing AndAlso
             mConfiguration.SecurityConfiguration.AutoAcceptUntrustedCertificates Then
            AddHandler mConfiguration.CertificateValidator.CertificateValidation, AddressOf certificateValidator_CertificateValidation
        End If

        Try
            ' ServerConfig is assigned before StartAsync so the server starts with the current
            ' settings.
            mServer.ServerConfig = mSetting.ServerConfig
            Await mServer.StartAsync(mConfiguration)
        Catch ex As Exception
            mLogger.WriteError(ex.ToString, True)
            Return False
        End Try

        initTags()

        Return True
    End Function

End Class
End Namespace
