Imports xgAF3_3

''' <summary>Address Finder's jobs behind the licence gate.</summary>
Public Class FinderTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so this runs after every test and
    ''' disposes the form that Finder.Start stored in Address.addressFrm. The next Start then
    ''' creates its own form instead of finding the old one still open.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Address.addressFrm.IsDisposed Then Address.addressFrm.Dispose()
    End Sub

    <Fact>
    Public Sub StartsWithTheDataTypesAndSettingsOfTheIni()
        ' The database must be fresh before Finder.Start, because Start counts the records and
        ' loads the data type list at that moment and does not read them again.
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()

        ' These items come from getFilteredList over the DataType column of CustomDBsDefinition.
        ' Start selects index 0 after Show, so "ALL DATATYPES" is the selection the test begins
        ' with.
        Assert.Equal({"ALL DATATYPES", "ADDRESS"}, form.cboDataType.Items.Cast(Of String)())
        Assert.Equal("Search ALL records", form.SearchType_Label.Text)
        ' The threshold and the mark-location tick come from the Setup section of XG_ADD.INI
        ' through Start. The settings dialog test shows the same 1000 as the threshold.
        Assert.Equal(1000, Address.gvMinHits)
        Assert.True(form.mnuMarkLocation.Checked)
        ' The three records are the two HIGH STREET addresses and MILL LANE, which the later
        ' searches return.
        Assert.Equal(3L, Address.intDBRecords)
    End Sub

    <Fact>
    Public Sub SearchesByIndexWords()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()

        ' Search returns the text of every dialog raised by the click, so an empty list means the
        ' search ran without any message box.
        Assert.Empty(Finder.Search(form, "12 high", "ADDRESS"))

        ' Results takes each item's display text, so this compares what the user sees. With one
        ' data type chosen, the lines carry no data type prefix.
        Assert.Equal({"12, HIGH STREET, LONDON, SW1A 1AA"}, Finder.Results(form))
        Assert.Equal("Matches =1", form.statusMatches.Text)

        ' Four and five index words join the word table four and five times.
        Assert.Empty(Finder.Search(form, "14 high street", "ADDRESS"))
        Assert.Equal({"14, HIGH STREET, LONDON, SW1A 1AB"}, Finder.Results(form))
        Assert.Empty(Finder.Search(form, "14 high street london", "ADDRESS"))
        Assert.Equal({"14, HIGH STREET, LONDON, SW1A 1AB"}, Finder.Results(form))
        ' The notice is raised, but the search still runs and lists the same single row.
        Assert.Equal({"Only the first 5 words you entered will be used."}, Finder.Search(form, "12 high street london sw1a1aa", "ADDRESS"))
        Assert.Equal({"12, HIGH STREET, LONDON, SW1A 1AA"}, Finder.Results(form))
    End Sub

    <Fact>
    Public Sub SearchesCommonWordsAcrossAllDataTypes()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()
        ' The INI threshold of 1000 is lowered here so that LONDON's two matches are enough to
        ' raise the slow-query question.
        Address.gvMinHits = 2

        ' NotMoreSpecific answers the question with No, and the search then goes ahead with the
        ' criteria as typed.
        Dim messages As List(Of String) = Finder.Search(form, "LONDON", "ALL DATATYPES", Finder.NotMoreSpecific)

        Assert.Equal({"This query may take a while - can you be more specific?"}, messages)
        ' Under ALL DATATYPES each line starts with its data type, unlike the single-type searches
        ' above.
        Assert.Equal({"ADDRESS, 12, HIGH STREET, LONDON, SW1A 1AA", "ADDRESS, 14, HIGH STREET, LONDON, SW1A 1AB"}, Finder.Results(form))
    End Sub

    <Fact>
    Public Sub SearchesAStreetNameWithItsStreetType()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()
        Address.gvMinHits = 2

        ' Both words must match, so the two HIGH STREET rows are returned and MILL LANE is left
        ' out.
        Assert.Empty(Finder.Search(form, "high street", "ADDRESS"))

        Assert.Equal({"12, HIGH STREET, LONDON, SW1A 1AA", "14, HIGH STREET, LONDON, SW1A 1AB"}, Finder.Results(form))
    End Sub

    <Fact>
    Public Sub SearchesWithATrailingWildcard()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()

        ' The trailing asterisk matches index words that begin with MIL, here MILL.
        Assert.Empty(Finder.Search(form, "MIL*", "ADDRESS"))

        Assert.Equal({"MILL LANE, LEEDS, LS1 2AB"}, Finder.Results(form))
    End Sub

    <Fact>
    Public Sub SearchesOnlyTheChosenDataType()
        IndexedDatabase.Fresh()
        ' A second data type needs its CustomDBsDefinition row, a data row, the copy into
        ' AddressPoint filtered to PARKS, and a rebuilt index. All of these must happen before
        ' Finder.Start, which reads the data types and record count only once.
        TestDatabase.Execute("INSERT INTO CustomDBsDefinition (DataType, TableName) VALUES (?, ?)", "PARKS", "Parks")
        TestDatabase.AddImported("PARKS", Nothing, "HIGH PARK", "LONDON", Nothing)
        Assert.True(xgAFSetup3_3.Import.copyTo("EmptyAddressPoint", "AddressPoint", "", "", "DataType = ""PARKS"""))
        ' A Modal with no answer is given nothing to reply with, and the empty result shows that
        ' indexing raised no message box.
        Assert.Empty(New Modal().Run(Sub() xgAFSetup3_3.AddressSetup.CreateAddressIndex()))
        Dim form As frmFindAddress = Finder.Start()

        ' HIGH also matches the two HIGH STREET addresses, so only the PARKS filter keeps the list
        ' down to the park.
        Finder.Search(form, "HIGH", "PARKS")
        Assert.Equal({"HIGH PARK, LONDON"}, Finder.Results(form))

        Finder.Search(form, "HIGH", "ALL DATATYPES")
        ' Three rows: the two HIGH STREET addresses plus HIGH PARK.
        Assert.Equal(3, Finder.Results(form).Count)
    End Sub

    <Fact>
    Public Sub SaysWhenTheSearchCannotBeRun()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()

        ' Criteria made only of spaces count as no criteria.
        Assert.Equal({"You must enter at least part of an address !"}, Finder.Search(form, "  ", "ADDRESS"))
        Assert.Equal({"No records match the search criteria - please try again"}, Finder.Search(form, "NOWHERE", "ADDRESS"))
        Assert.Equal("No Matches", form.statusMatches.Text)

        ' The limit of 1 is below HIGH's two matches, so the message reports found 2 against a
        ' limit of 1.
        Address.gvMaxHits = 1
        Dim messages As List(Of String) = Finder.Search(form, "HIGH", "ADDRESS")
        Assert.Equal({"The number of records found (2) exceeds the Record Display Limit (1) - please enter a more precise search string or increase the Record Display Limit"}, messages)
    End Sub

    <Fact>
    Public Sub ClickShowsTheZoomWidth()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()
        Finder.Search(form, "LEEDS", "ADDRESS")
        Finder.Search(form, "HIGH", "ADDRESS")

        ' Setting SelectedIndex raises SelectedIndexChanged but not Click, so Raise invokes the
        ' private lstDBResults_Click handler through reflection.
        form.lstDBResults.SelectedIndex = 0
        Finder.Raise(form, "lstDBResults_Click", EventArgs.Empty)
        Assert.Equal("Win.Width = 500 m", form.statusZoom.Text)

        Finder.Search(form, "MILL", "ADDRESS")
        form.lstDBResults.SelectedIndex = 0
        Finder.Raise(form, "lstDBResults_Click", EventArgs.Empty)
        ' The MILL LANE row yields a different zoom width from the HIGH STREET address row.
        Assert.Equal("Win.Width = 1250 m", form.statusZoom.Text)
    End Sub

    <Fact>
    Public Sub ChoosingAResultWhenAlonePutsItOnTheClipboard()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()
        Finder.Search(form, "14 HIGH", "ADDRESS")
        form.lstDBResults.SelectedIndex = 0

        ' The double-click handler shows a message box, so it runs inside Modal, which records the
        ' text and closes the box.
        Dim messages As List(Of String) = New Modal().Run(Sub() Finder.Raise(form, "lstDBResults_DoubleClick", EventArgs.Empty))

        Assert.Equal("ADDRESS, 14, HIGH STREET, LONDON, SW1A 1AB", Clipboard.GetText())
        Assert.Equal({"The following address has been placed on the clipboard: " & vbCrLf & vbCrLf & "OS1411" & vbCrLf & vbCrLf & "ADDRESS, 14, HIGH STREET, LONDON, SW1A 1AB"}, messages)
    End Sub

End Class

''' <summary>The finder's menus and dialogs.</summary>
Public Class FinderMenuTests
    Implements IDisposable

    ''' <summary>
    ''' This also clears the licence data, because AboutShowsProductVersionAndLicensee sets it and
    ''' it is shared state that would otherwise carry into later tests.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Address.addressFrm.IsDisposed Then Address.addressFrm.Dispose()
        valdeRio.LicFunctions.xgLicData = Nothing
    End Sub

    <Fact>
    Public Sub SaveAsWritesTheFoundRowsTabSeparated()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()
        Finder.Search(form, "HIGH", "ADDRESS")
        ' The name has no extension. The test types ".csv" into the dialog but expects to find the
        ' file under ".txt".
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "found_" & Guid.NewGuid().ToString("N"))

        Call New Modal(Function(f)
                           ' The file name box is taken to be the first ComboBox with empty text,
                           ' and the function returns True, as the other answer functions do when
                           ' they have handled the form.
                           Modal.AllControls(f).OfType(Of ComboBox)().First(Function(c) c.Text = "").Text = file & ".csv"
                           Modal.ClickButton(f, "Save")
                           Return True
                       End Function).Run(Sub() form.mnuSaveAs.PerformClick())

        Dim lines As String() = IO.File.ReadAllLines(file & ".txt")
        ' One header row plus one row for each of the two HIGH matches.
        Assert.Equal(3, lines.Length)
        Assert.StartsWith("OSAPR" & vbTab & "Key" & vbTab & "Department", lines(0))
        Assert.EndsWith(vbTab & "AllFields", lines(0))
        ' Column index 19 holds the same data-type-prefixed line that the clipboard test copies,
        ' and index 5 of the second row holds its house number.
        Assert.Equal("ADDRESS, 12, HIGH STREET, LONDON, SW1A 1AA", lines(1).Split(ChrW(9))(19))
        Assert.Equal("14", lines(2).Split(ChrW(9))(5))
    End Sub

    <Fact>
    Public Sub SettingsShowTheValuesAndChangeThem()
        ' Fresh returns the database path, which the settings dialog shows as the database name.
        Dim path As String = IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()
        Dim shown As New List(Of String)

        ' The six values are read before anything is changed, so they show what Start loaded from
        ' the INI. Pressing OK then has to write the three new numbers back.
        Call New Modal(Function(f)
                           Dim settings As frmSetupInformation = CType(f, frmSetupInformation)
                           shown.AddRange({settings.DBName.Text, settings.StreetTypes.Text, settings.NoRecords.Text, CStr(settings.Threshold.Value), CStr(settings.MaxHits.Value), CStr(settings.Zoom.Value)})
                           settings.Threshold.Value = 200
                           settings.MaxHits.Value = 2000
                           settings.Zoom.Value = 50
                           settings.cmdOK.PerformClick()
                           Return True
                       End Function).Run(Sub() form.mnuSettings.PerformClick())

        ' The database name is broken for two lines at its last "\" before position 43.
        Assert.Equal({path.Replace("\", "  "), " RD ROAD ST STREET LANE ", "3", "1000", "1000", "500"}, shown)
        ' OK copies the three spin values into the globals that Start filled from the INI.
        Assert.Equal({200, 2000, 50}, {Address.gvMinHits, Address.gvMaxHits, Address.intZoomScale})
    End Sub

    <Fact>
    Public Sub HintsShowTheLinesOfTheHintsFile()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()
        Dim lines As New List(Of String)

        Call New Modal(Function(f)
                           Dim hints As dlgHints = CType(f, dlgHints)
                           ' Each grid row's first cell is one line of the hints file, kept in
                           ' file order.
                           For Each row As DataGridViewRow In hints.dgvHints.Rows
                               lines.Add(CStr(row.Cells(0).Value))
                           Next
                           hints.cmdOK.PerformClick()
                           Return True
                       End Function).Run(Sub() form.mnuHintsTips.PerformClick())

        Assert.Equal(IO.File.ReadAllLines(IO.Path.Combine(TestDatabase.BinFolder, "XG_ADD_HINTS.TXT")), lines)
    End Sub

    <Fact>
    Public Sub AboutShowsProductVersionAndLicensee()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()
        ' This is set after Start, since the About box reads the licence data only when it opens.
        valdeRio.LicFunctions.xgLicData = New XGLicense.XGLicenceData With {.Company = "Test Company"}
        Dim shown As New List(Of String)

        Call New Modal(Function(f)
                           Dim about As frmAbout = CType(f, frmAbout)
                           shown.AddRange({about.lblProductName.Text, about.lblVersion.Text, about.lblRegistered.Text})
                           about.cmdClose.PerformClick()
                           Return True
                       End Function).Run(Sub() form.mnuAbout.PerformClick())

        Assert.Equal({"Address Finder", "Version 3.3.0.0", "Registered to: " & Environment.UserDomainName & "\" & Environment.UserName & "  Test Company"}, shown)
    End Sub

    <Fact>
    Public Sub StreetModeSearchesOnlyStreetsAndMarkLocationToggles()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()
        form.cboDataType.SelectedItem = "ADDRESS"
        ' The mode button is checked here only with ADDRESS selected.
        Assert.True(form.btnAddressMode.Visible And form.btnAddressMode.Enabled)
        Finder.Search(form, "L*", "ADDRESS")
        ' "L*" matches LONDON on both HIGH STREET rows and the LEEDS/LANE row, giving three lines.
        Assert.Equal(3, Finder.Results(form).Count)

        ' Switching to street mode refreshes the list without another Search call. It runs inside
        ' Modal in case the switch shows a dialog.
        Call New Modal().Run(Sub() form.btnAddressMode.PerformClick())

        Assert.True(form.mnuDisplayStreets.Checked)
        Assert.Equal("Search ONLY STREETS records", form.SearchType_Label.Text)
        Assert.Equal({"MILL LANE, LEEDS, LS1 2AB"}, Finder.Results(form))

        ' Each click flips Checked, so two clicks bring back the INI's starting value.
        form.mnuMarkLocation.PerformClick()
        Assert.False(form.mnuMarkLocation.Checked)
        form.mnuMarkLocation.PerformClick()
        Assert.True(form.mnuMarkLocation.Checked)
    End Sub

    <Fact>
    Public Sub ClosingTellsAccessToTidyUp()
        IndexedDatabase.Fresh()
        ' Passing "Access" sets gvCalledBy, and the test then acts as that caller by connecting as
        ' a DDE client to service XG_ADD, topic AddressFrm.
        Dim form As frmFindAddress = Finder.Start("Access")
        ddeFunctions.initDDE()
        Dim access As New NDde.Client.DdeClient("XG_ADD", "AddressFrm")
        Assert.Equal(0, access.TryConnect())
        Dim seen As String = Nothing
        ' A Windows Forms timer ticks on this thread, only while messages are processed. Each tick
        ' reads Text3 and clears it after a non-empty read, so a value is captured once.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim text As String = access.Request("Text3", 1000)
                                   If text <> "" Then
                                       seen = text
                                       access.Poke("Text3", "", 1000)
                                   End If
                               End Sub
        timer.Start()
        Try
            ' Text3 must be empty before closing, so that any later "End" can only come from
            ' cmdClose.
            Assert.Equal("", access.Request("Text3", 1000))
            form.cmdClose.PerformClick()
        Finally
            ' Stopping the timer and DDE in Finally keeps a failed assertion from leaving a server
            ' or polling timer running into other tests.
            timer.Stop()
            ddeFunctions.stopDDE()
        End Try

        Assert.Equal("End", seen)
        Assert.True(form.IsDisposed)
    End Sub

End Class
