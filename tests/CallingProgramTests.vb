Imports xgAF3_3
Imports NDde.Server

''' <summary>A stand-in for the calling GIS program's DDE server: records what the finder sends.</summary>
Public Class CallerServer
    Inherits DdeServer

    ''' <summary>
    ''' Each entry is prefixed with the conversation topic and the call kind, in the order the calls
    ''' arrive.
    ''' </summary>
    Public ReadOnly Received As New List(Of String)

    Public Sub New(ByVal service As String)
        MyBase.New(service)
        ' Registering in the constructor lets the finder's DDE client find this server by service
        ' name as soon as the test object exists.
        Register()
    End Sub

    Protected Overrides Function OnExecute(ByVal conversation As DdeConversation, ByVal command As String) As ExecuteResult
        Received.Add(conversation.Topic & " execute " & command)
        Return ExecuteResult.Processed
    End Function

    Protected Overrides Function OnPoke(ByVal conversation As DdeConversation, ByVal item As String, ByVal data As Byte(), ByVal format As Integer) As PokeResult
        ' Trailing NULs are trimmed because the client sends poked text with a closing NUL.
        Received.Add(conversation.Topic & " poke " & item & "=" & Text.Encoding.ASCII.GetString(data).TrimEnd(ChrW(0)))
        Return PokeResult.Processed
    End Function

End Class

''' <summary>Address Finder called by MapInfo and ArcMap and closing them.</summary>
Public Class CallingProgramTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new test object for each test, so each test gets its own server. Dispose
    ''' unregisters it so that a later test cannot reach it.
    ''' </summary>
    Private ReadOnly _mapInfo As New CallerServer("MapInfo")

    Public Sub Dispose() Implements IDisposable.Dispose
        _mapInfo.Unregister()
        ' The finder form is disposed so that the next test starts its own.
        If Not Address.addressFrm.IsDisposed Then Address.addressFrm.Dispose()
    End Sub

    Private Shared Function Choose(ByVal form As frmFindAddress, ByVal criteria As String) As List(Of String)
        Finder.Search(form, criteria, "ADDRESS")
        form.lstDBResults.SelectedIndex = 0
        Finder.Raise(form, "lstDBResults_Click", EventArgs.Empty)
        ' The double-click runs inside Modal, whose Run returns the texts of the messages shown
        ' meanwhile. Those texts are this function's result.
        Return New Modal().Run(Sub() Finder.Raise(form, "lstDBResults_DoubleClick", EventArgs.Empty))
    End Function

    <Fact>
    Public Sub MapInfoGetsTheChosenAddressAndTheCloseNotice()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start("MapInfo")
        Dim key As Object = Nothing

        ' AppActivate("MapInfo") then looks for MapInfo's window, which is not on this machine: the
        ' finder's own Catch reports it.
        Assert.Equal({"Process 'MapInfo' was not found."}, Choose(form, "14 HIGH"))
        ' The key is read only after the choice, from the row that was double-clicked.
        key = form.lstDBResults.SelectedValue
        Assert.Equal({"XG_ADD.MBX execute No", "XG_ADD.MBX execute 5300100#1800100#" & key & "#1#500#34,16711680,12"}, _mapInfo.Received)

        _mapInfo.Received.Clear()
        ' Closing the finder pokes the last answer to MapInfo and then sends "No" again. The form
        ' must end up disposed.
        Call New Modal().Run(Sub() form.cmdClose.PerformClick())
        Assert.Equal({"XG_ADD.MBX poke Ans=5300100#1800100#" & key & "#1#500#34,16711680,12", "XG_ADD.MBX execute No"}, _mapInfo.Received)
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub ArcMapIsStartedWithTheChosenAddress()
        IndexedDatabase.Fresh()
        Dim log As String = IO.Path.Combine(TestDatabase.BinFolder, "XG_ADD_CALL_ARCMAP.log")
        ' The old log is removed so that the wait below sees only this run's start.
        If IO.File.Exists(log) Then IO.File.Delete(log)
        Dim form As frmFindAddress = Finder.Start("ArcMap")
        ' This is set before the choice because the command line is built at the double-click.
        form.mnuMarkLocation.Checked = False

        Assert.Empty(Choose(form, "MILL"))

        Dim waited As Integer = 0
        ' The stub program runs as a separate process, so the log is polled every 100 ms for up to
        ' 200 tries (20 seconds).
        While Not IO.File.Exists(log) AndAlso waited < 200
            Threading.Thread.Sleep(100)
            waited += 1
        End While
        ' The stub writes its arguments joined by spaces and then a newline; Trim drops the
        ' newline.
        Assert.Equal("ADDRESSFINDER:4300000#4300000#" & form.lstDBResults.SelectedValue & "#0#1250#34,16711680,12", IO.File.ReadAllText(log).Trim())
    End Sub

    <Fact>
    Public Sub ArcMapIsNotStartedForAnAddressWithoutCoordinates()
        IndexedDatabase.Fresh()
        ' House 12 loses its coordinates, so choosing it must give the warning and start nothing.
        TestDatabase.Execute("UPDATE AddressPoint SET Easting = Null, Northing = Null WHERE HouseNumber = ?", "12")
        Dim form As frmFindAddress = Finder.Start("ArcMap")

        Dim messages As List(Of String) = Choose(form, "12 HIGH")

        Assert.Equal({"Incorrect coordinates on " & form.lstDBResults.SelectedValue & ". Please check before retrying."}, messages)
    End Sub

End Class

''' <summary>Address Finder called by Access; the job ends its process, so it runs in a child.</summary>
Public Class AccessTests

    <Fact>
    Public Sub AccessGetsTheChosenAddressOverDde()
        ' The test assembly is run under mono with the argument "access", so ChildProcess.Main
        ' runs ChooseForAccess in a process of its own.
        Dim start As New ProcessStartInfo("mono", """" & GetType(AccessTests).Assembly.Location & """ access") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = TestDatabase.BinFolder}
        Using child As Process = Process.Start(start)
            ' Standard output is read to the end before waiting, so a full pipe cannot block the
            ' child.
            Dim output As String = child.StandardOutput.ReadToEnd()
            Assert.True(child.WaitForExit(60000))
            ' ChildProcess.Main exits with 3 if ChooseForAccess ever returns, so exit code 0 shows
            ' that the finder itself ended the process.
            Assert.Equal(0, child.ExitCode)
            ' Lines are split on LF and stripped of CR, so either line ending passes.
            Assert.Equal({"before:", "chosen:OS1411##ADDRESS, 14, HIGH STREET, LONDON, SW1A 1AB##5300100##1800100##1##0##34,16711680,12"},
                         output.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.TrimEnd(ChrW(13))))
        End Using
    End Sub

End Class
