' Stand-in for NDde (a DDE library that no registry serves). DDE is a Windows message protocol;
' this stand-in joins the clients and servers of one process by service name, so a client's
' conversation really reaches the registered server's OnExecute, OnPoke and OnRequest.
' Text travels as ASCII with a closing NUL, as DDE's CF_TEXT does.
Imports System.Text

Namespace Global.NDde

    Public Class DdeException
        Inherits Exception
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace

Namespace Global.NDde.Server

    Public Class DdeConversation
        Public ReadOnly Property Topic As String
        Friend Sub New(ByVal topicName As String)
            Topic = topicName
        End Sub
    End Class

    Public MustInherit Class DdeServer

        Private Shared ReadOnly Registered As New Dictionary(Of String, DdeServer)(StringComparer.OrdinalIgnoreCase)

        Public ReadOnly Property Service As String
        Public ReadOnly Property IsRegistered As Boolean

        Protected Sub New(ByVal serviceName As String)
            Service = serviceName
        End Sub

        Public Overridable Sub Register()
            If IsRegistered Then Throw New InvalidOperationException("The server is already registered.")
            SyncLock Registered
                Registered(Service) = Me
            End SyncLock
            _IsRegistered = True
        End Sub

        Public Overridable Sub Unregister()
            If Not IsRegistered Then Throw New InvalidOperationException("The server is not registered.")
            SyncLock Registered
                If Registered.ContainsKey(Service) AndAlso Registered(Service) Is Me Then Registered.Remove(Service)
            End SyncLock
            _IsRegistered = False
        End Sub

        Friend Shared Function Find(ByVal serviceName As String) As DdeServer
            SyncLock Registered
                Dim found As DdeServer = Nothing
                Registered.TryGetValue(serviceName, found)
                Return found
            End SyncLock
        End Function

        Protected Overridable Function OnExecute(ByVal conversation As DdeConversation, ByVal command As String) As ExecuteResult
            Return ExecuteResult.NotProcessed
        End Function

        Protected Overridable Function OnPoke(ByVal conversation As DdeConversation, ByVal item As String, ByVal data As Byte(), ByVal format As Integer) As PokeResult
            Return PokeResult.NotProcessed
        End Function

        Protected Overridable Function OnRequest(ByVal conversation As DdeConversation, ByVal item As String, ByVal format As Integer) As RequestResult
            Return RequestResult.NotProcessed
        End Function

        Friend Function Execute(ByVal conversation As DdeConversation, ByVal command As String) As ExecuteResult
            Return OnExecute(conversation, command)
        End Function

        Friend Function Poke(ByVal conversation As DdeConversation, ByVal item As String, ByVal data As Byte()) As PokeResult
            Return OnPoke(conversation, item, data, 1)
        End Function

        Friend Function Request(ByVal conversation As DdeConversation, ByVal item As String) As RequestResult
            Return OnRequest(conversation, item, 1)
        End Function

        Public Class ExecuteResult
            Public Shared ReadOnly Processed As New ExecuteResult()
            Public Shared ReadOnly NotProcessed As New ExecuteResult()
        End Class

        Public Class PokeResult
            Public Shared ReadOnly Processed As New PokeResult()
            Public Shared ReadOnly NotProcessed As New PokeResult()
        End Class

        Public Class RequestResult
            Public Shared ReadOnly NotProcessed As New RequestResult(Nothing)
            Friend ReadOnly Data As Byte()
            Public Sub New(ByVal data As Byte())
                Me.Data = data
            End Sub
        End Class

    End Class

End Namespace

Namespace Global.NDde.Client

    Public Class DdeClient

        Private ReadOnly _service As String
        Private ReadOnly _topic As String
        Private _server As Server.DdeServer
        Private _conversation As Server.DdeConversation

        Public Sub New(ByVal service As String, ByVal topic As String)
            _service = service
            _topic = topic
        End Sub

        Private ReadOnly Property IsConnected As Boolean
            Get
                Return _server IsNot Nothing AndAlso _server.IsRegistered
            End Get
        End Property

        ''' <summary>0 when a server registered under the service answered; a negative code otherwise.</summary>
        Public Function TryConnect() As Integer
            _server = Server.DdeServer.Find(_service)
            If _server Is Nothing Then Return -1
            _conversation = New Server.DdeConversation(_topic)
            Return 0
        End Function

        Public Sub Disconnect()
            If _server Is Nothing Then Throw New DdeException("The client is not connected.")
            _server = Nothing
            _conversation = Nothing
        End Sub

        ''' <summary>
        ''' Unlike NDde, where a conversation call fails once the server has not answered within the
        ''' timeout, this stub ignores every timeout argument and calls the registered server's
        ''' handler at once.
        ''' </summary>
        Public Function TryExecute(ByVal command As String, ByVal timeout As Integer) As Integer
            If Not IsConnected Then Return -1
            If _server.Execute(_conversation, command) Is Server.DdeServer.ExecuteResult.Processed Then Return 0
            Return -2
        End Function

        Public Sub Execute(ByVal command As String, ByVal timeout As Integer)
            If TryExecute(command, timeout) <> 0 Then Throw New DdeException("The server did not process the command " & command & ".")
        End Sub

        Public Sub Poke(ByVal item As String, ByVal data As String, ByVal timeout As Integer)
            If Not IsConnected Then Throw New DdeException("The client is not connected.")
            If _server.Poke(_conversation, item, Encoding.ASCII.GetBytes(data & ChrW(0))) IsNot Server.DdeServer.PokeResult.Processed Then
                Throw New DdeException("The server did not process the poke of " & item & ".")
            End If
        End Sub

        Public Function Request(ByVal item As String, ByVal timeout As Integer) As String
            If Not IsConnected Then Throw New DdeException("The client is not connected.")
            Dim result As Server.DdeServer.RequestResult = _server.Request(_conversation, item)
            If result.Data Is Nothing Then Throw New DdeException("The server did not process the request for " & item & ".")
            Dim text As String = Encoding.ASCII.GetString(result.Data)
            Dim nul As Integer = text.IndexOf(ChrW(0))
            If nul >= 0 Then text = text.Substring(0, nul)
            Return text
        End Function

    End Class

End Namespace
