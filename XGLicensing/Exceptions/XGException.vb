' Defines an exception type that is built only from a caller-supplied message string.
Namespace Exceptions
    Public Class XGException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
