Namespace OPCUA
    '''<summary>
    '''Identifiers for the access level attribute.
    '''</summary>
    Public Enum AccessRights As Byte
        ''' <summary>
        ''' The node is not accessible.
        ''' </summary>
        None = 0

        ''' <summary>
        ''' The node is accessible for reading.
        ''' </summary>
        Read = Opc.Ua.AccessLevels.CurrentRead

        ''' <summary>
        ''' The node is accessible for writing.
        ''' </summary>
        Write = Opc.Ua.AccessLevels.CurrentWrite

        ''' <summary>
        ''' The node is accessible for reading and writing.
        ''' </summary>
        ReadOrWrite = Read Or Write

        ''' <summary>
        ''' Same as Read, under the SDK's access-level name.
        ''' </summary>
        CurrentRead = Opc.Ua.AccessLevels.CurrentRead

        ''' <summary>
        ''' Same as ReadOrWrite, under the SDK's access-level name.
        ''' </summary>
        CurrentReadOrWrite = Opc.Ua.AccessLevels.CurrentReadOrWrite
    End Enum
End Namespace
