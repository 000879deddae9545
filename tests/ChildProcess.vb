Imports xgAF3_3

''' <summary>
''' Jobs that end the whole process through the program's End statement, run in a child process
''' ("mono Tests.exe access"), with what they send written to standard output.
''' </summary>
Public Module ChildProcess

    Public Sub Main(ByVal args As String())
        If args.Length = 1 AndAlso args(0) = "access" Then ChooseForAccess()
        Environment.Exit(3)
    End Sub

    ''' <summary>Called by Access: the chosen address is served over DDE, then the finder ends.</summary>
    Private Sub ChooseForAccess()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start("Access")
        ddeFunctions.initDDE()
        Finder.Search(form, "14 HIGH", "ADDRESS")
        form.lstDBResults.SelectedIndex = 0

        ' Access asks for Text3 until an address is there, then pokes an empty value to clear it.
        Dim access As New NDde.Client.DdeClient("XG_ADD", "AddressFrm")
        access.TryConnect()
        Console.WriteLine("before:" & access.Request("Text3", 1000))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim text As String = access.Request("Text3", 1000)
                                   If text <> "" Then
                                       Console.WriteLine("chosen:" & text)
                                       access.Poke("Text3", "", 1000)
                                   End If
                               End Sub
        timer.Start()
        Finder.Raise(form, "lstDBResults_DoubleClick", EventArgs.Empty)
    End Sub

End Module
