Imports System.Threading.Tasks
Imports Opc.Ua
Imports Opc.Ua.Server

Namespace OPCUA.Server
    ''' <summary>
    ''' The OPC UA server of a Landador program: one LandadorNodeManager whose root folder is named after the company
    ''' and whose tag paths are split by the separator given here.
    ''' </summary>
    Public Class LandadorServer
        Inherits StandardServer

        Private ReadOnly mCompany As String
        Private ReadOnly mSeparator As Char
        Private mCreatedNodeManager As LandadorNodeManager
        Private mLandadorNodeManager As LandadorNodeManager
        Private mServerConfig As New ServerConfig()

        ''' <summary>productName and productUri describe the product to clients; the SDK stand-in has no server
        ''' description to hold them.</summary>
        Public Sub New(company As String, productName As String, productUri As String, separator As Char)
            mCompany = company
            mSeparator = separator
        End Sub

        ''' <summary>Name of the root folder of the address space.</summary>
        Public ReadOnly Property Company As String
            Get
                Return mCompany
            End Get
        End Property

        ''' <summary>Nothing until StartAsync has built the address space.</summary>
        Public ReadOnly Property LandadorNodeManager As LandadorNodeManager
            Get
                Return mLandadorNodeManager
            End Get
        End Property

        Public Property ServerConfig As ServerConfig
            Get
                Return mServerConfig
            End Get
            Set(value As ServerConfig)
                mServerConfig = value
            End Set
        End Property

        ''' <summary>Format of the dates shown for the sessions (e.g. the last contact time).</summary>
        Public Property DateTimeFormat As String

        ''' <summary>
        ''' Starts the server on the configuration; the node manager is published only once its address space exists.
        ''' A failure is returned as a faulted task.
        ''' </summary>
        Public Function StartAsync(configuration As ApplicationConfiguration) As Task
            Try
                Start(configuration)
                mLandadorNodeManager = mCreatedNodeManager
                Return Task.FromResult(True)
            Catch ex As Exception
                Return Task.FromException(ex)
            End Try
        End Function

        Protected Overrides Function CreateMasterNodeManager(server As IServerInternal, configuration As ApplicationConfiguration) As MasterNodeManager
            mCreatedNodeManager = New LandadorNodeManager(server, configuration, Me, mSeparator)
            Return New MasterNodeManager(server, configuration, Nothing, mCreatedNodeManager)
        End Function
    End Class
End Namespace
