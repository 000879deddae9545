''' <summary>
''' Runs a DDE server under the service name XG_ADD so other programs can read a value from this
''' application. Main calls initDDE first and stopDDE at exit; in between the server answers
''' requests and pokes on topic AddressFrm, item Text3, using the shared retVal string.
''' </summary>
Module ddeFunctions

  ' dynamic data exchange definitions
  Public myDDEClient As NDde.Client.DdeClient
  Public ddeCmd As String
  Public server As NDde.Server.DdeServer = Nothing
  ''' <summary>
  ''' Value returned to DDE requests; while it is empty, requests get the fixed blank array instead.
  ''' </summary>
  Public retVal As String = ""

  Dim blank() As Byte = {0, &H4A}
  Dim zero As Byte = &H0

  Private Class myDDEServer
    Inherits NDde.Server.DdeServer
    Public Sub New(ByVal service As String)
      MyBase.New(service)
    End Sub

    Public Overrides Sub Register()
      MyBase.Register()
    End Sub

    Public Overrides Sub Unregister()
      MyBase.Unregister()
    End Sub

    ''' <summary>
    ''' A poke whose first byte is zero clears retVal; any other poke is still reported as processed
    ''' without changing anything.
    ''' </summary>
    Protected Overrides Function OnPoke(ByVal conversation As NDde.Server.DdeConversation, ByVal item As String, ByVal data As Byte(), ByVal format As Integer) As NDde.Server.DdeServer.PokeResult
      If conversation.Topic.Equals("AddressFrm") And item.Equals("Text3") Then
        If data(0) = zero Then
          retVal = ""
        End If
      End If
      Return NDde.Server.DdeServer.PokeResult.Processed
    End Function

    ''' <summary>
    ''' Returns retVal as ASCII bytes for AddressFrm/Text3 and declines every other topic or item.
    ''' </summary>
    Protected Overrides Function OnRequest(ByVal conversation As NDde.Server.DdeConversation, ByVal item As String, ByVal format As Integer) As NDde.Server.DdeServer.RequestResult
      If conversation.Topic.Equals("AddressFrm") And item.Equals("Text3") Then
        If retVal = "" Then
          Return New NDde.Server.DdeServer.RequestResult(blank)
        Else
          Return New NDde.Server.DdeServer.RequestResult(System.Text.Encoding.ASCII.GetBytes(retVal))
        End If
      End If
      Return NDde.Server.DdeServer.RequestResult.NotProcessed
    End Function
  End Class
    Public Sub initDDE()
    server = New myDDEServer("XG_ADD")
    server.Register()
    End Sub


    ''' <summary>
    ''' Assumes initDDE has run; Main guards the call with server.IsRegistered.
    ''' </summary>
    Public Sub stopDDE()
        server.Unregister()
    End Sub

End Module
