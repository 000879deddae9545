' Stand-in for Microsoft.Deployment.WindowsInstaller (WiX DTF): the Session that the Windows
' Installer host hands to a custom action. A plain property bag with a log; unset properties read
' as "", as in an installer session.
Namespace Global.Microsoft.Deployment.WindowsInstaller

    Public Enum ActionResult
        Success
        Failure
    End Enum

    <AttributeUsage(AttributeTargets.Method)>
    Public NotInheritable Class CustomActionAttribute
        Inherits Attribute
    End Class

    Public Class Session

        Private ReadOnly _properties As New Dictionary(Of String, String)
        Public ReadOnly LogLines As New List(Of String)

        Default Public Property Item(ByVal name As String) As String
            Get
                Dim value As String = Nothing
                If _properties.TryGetValue(name, value) Then Return value
                Return ""
            End Get
            Set(ByVal value As String)
                _properties(name) = value
            End Set
        End Property

        Public Sub Log(ByVal msg As String)
            LogLines.Add(msg)
        End Sub

    End Class

End Namespace
