' Stand-in for MapInfo Professional (a GIS host program reached through COM as
' "MapInfo.Application"). It does not map anything: it keeps the MapBasic commands it is given,
' so a caller's run can be checked.
Imports System.Runtime.InteropServices

Namespace Global.MapInfo

    <ProgId("MapInfo.Application"), ComVisible(True)>
    Public Class MapInfoApplication

        ''' <summary>Every command passed to Do, in order, for the whole process.</summary>
        Public Shared ReadOnly Commands As New List(Of String)

        ''' <summary>MapInfo reports its version times 100.</summary>
        Public ReadOnly Property version As Integer
            Get
                Return 1100
            End Get
        End Property

        Public Sub [Do](ByVal command As String)
            SyncLock Commands
                Commands.Add(command)
            End SyncLock
        End Sub

    End Class

End Namespace
