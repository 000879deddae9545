Imports xgAF3_3

''' <summary>Address Finder's jobs behind the licence gate (F2-F5, F9-F14).</summary>
Public Class FinderTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Address.addressFrm.IsDisposed Then Address.addressFrm.Dispose()
    End Sub

    <Fact>
    Public Sub StartsWithTheDataTypesAndSettingsOfTheIni()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()

        Assert.Equal({"ALL DATATYPES", "ADDRESS"}, form.cboDataType.Items.Cast(Of String)())
        Assert.Equal("Search ALL records", form.SearchType_Label.Text)
        Assert.Equal(1000, Address.gvMinHits)
        Assert.True(form.mnuMarkLocation.Checked)
        Assert.Equal(3L, Address.intDBRecords)
    End Sub

    <Fact>
    Public Sub SearchesByIndexWords()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()

        Assert.Empty(Finder.Search(form, "12 high", "ADDRESS"))

        Assert.Equal({"12, HIGH STREET, LONDON, SW1A 1AA"}, Finder.Results(form))
        Assert.Equal("Matches =1", form.statusMatches.Text)
    End Sub

    <Fact>
    Public Sub SearchesCommonWordsAcrossAllDataTypes()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()
        Address.gvMinHits = 2

        Dim messages As List(Of String) = Finder.Search(form, "LONDON", "ALL DATATYPES", AddressOf Finder.NotMoreSpecific)

        Assert.Equal({"This query may take a while - can you be more specific?"}, messages)
        Assert.Equal({"ADDRESS, 12, HIGH STREET, LONDON, SW1A 1AA", "ADDRESS, 14, HIGH STREET, LONDON, SW1A 1AB"}, Finder.Results(form))
    End Sub

    <Fact>
    Public Sub SearchesAStreetNameWithItsStreetType()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()
        Address.gvMinHits = 2

        Assert.Empty(Finder.Search(form, "high street", "ADDRESS"))

        Assert.Equal({"12, HIGH STREET, LONDON, SW1A 1AA", "14, HIGH STREET, LONDON, SW1A 1AB"}, Finder.Results(form))
    End Sub

    <Fact>
    Public Sub SearchesWithATrailingWildcard()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()

        Assert.Empty(Finder.Search(form, "MIL*", "ADDRESS"))

        Assert.Equal({"MILL LANE, LEEDS, LS1 2AB"}, Finder.Results(form))
    End Sub

    <Fact>
    Public Sub SearchesOnlyTheChosenDataType()
        IndexedDatabase.Fresh()
        TestDatabase.Execute("INSERT INTO CustomDBsDefinition (DataType, TableName) VALUES (?, ?)", "PARKS", "Parks")
        TestDatabase.AddImported("PARKS", Nothing, "HIGH PARK", "LONDON", Nothing)
        Assert.True(xgAFSetup3_3.Import.copyTo("EmptyAddressPoint", "AddressPoint", "", "", "DataType = ""PARKS"""))
        Assert.Empty(New Modal().Run(Sub() xgAFSetup3_3.AddressSetup.CreateAddressIndex()))
        Dim form As frmFindAddress = Finder.Start()

        Finder.Search(form, "HIGH", "PARKS")
        Assert.Equal({"HIGH PARK, LONDON"}, Finder.Results(form))

        Finder.Search(form, "HIGH", "ALL DATATYPES")
        Assert.Equal(3, Finder.Results(form).Count)
    End Sub

    <Fact>
    Public Sub SaysWhenTheSearchCannotBeRun()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()

        Assert.Equal({"You must enter at least part of an address !"}, Finder.Search(form, "  ", "ADDRESS"))
        Assert.Equal({"No records match the search criteria - please try again"}, Finder.Search(form, "NOWHERE", "ADDRESS"))
        Assert.Equal("No Matches", form.statusMatches.Text)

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

        form.lstDBResults.SelectedIndex = 0
        Finder.Raise(form, "lstDBResults_Click", EventArgs.Empty)
        Assert.Equal("Win.Width = 500 m", form.statusZoom.Text)

        Finder.Search(form, "MILL", "ADDRESS")
        form.lstDBResults.SelectedIndex = 0
        Finder.Raise(form, "lstDBResults_Click", EventArgs.Empty)
        Assert.Equal("Win.Width = 1250 m", form.statusZoom.Text)
    End Sub

    <Fact>
    Public Sub ChoosingAResultWhenAlonePutsItOnTheClipboard()
        IndexedDatabase.Fresh()
        Dim form As frmFindAddress = Finder.Start()
        Finder.Search(form, "14 HIGH", "ADDRESS")
        form.lstDBResults.SelectedIndex = 0

        Dim messages As List(Of String) = New Modal().Run(Sub() Finder.Raise(form, "lstDBResults_DoubleClick", EventArgs.Empty))

        Assert.Equal("ADDRESS, 14, HIGH STREET, LONDON, SW1A 1AB", Clipboard.GetText())
        Assert.Equal({"The following address has been placed on the clipboard: " & vbCrLf & vbCrLf & "OS1411" & vbCrLf & vbCrLf & "ADDRESS, 14, HIGH STREET, LONDON, SW1A 1AB"}, messages)
    End Sub

End Class
