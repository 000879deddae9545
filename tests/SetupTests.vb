Imports xgAFSetup3_3

''' <summary>Address Finder Setup: form load, indexing, deleting, points and about.</summary>
Public Class SetupTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test and disposes it afterwards. Closing the form and
    ''' clearing the licence data here means no test sees another test's window or licensee.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Setup.Close()
        valdeRio.LicFunctions.xgLicData = Nothing
    End Sub

    <Fact>
    Public Sub LoadShowsTheCountAddsCoordinateFieldsAndListsDataTypes()
        IndexedDatabase.Fresh()
        ' Two of the four coordinate columns are dropped from EmptyAddressPoint, so frmSetup_Load
        ' has to append them again.
        TestDatabase.Execute("ALTER TABLE EmptyAddressPoint DROP COLUMN End_Northing")
        TestDatabase.Execute("ALTER TABLE EmptyAddressPoint DROP COLUMN Start_Easting")

        Dim form As frmSetup = Setup.Start()

        ' IndexedDatabase imported three addresses, so the count label reads 3.
        Assert.Equal("3", form.noDBRecords.Text)
        ' No custom definitions exist. getFilteredList inserts ADDRESS because it has records,
        ' then puts "" first because allAsText is False.
        Assert.Equal({"", "ADDRESS"}, form.cboCustomDB.Items.Cast(Of String)())
        Assert.True(form.cmdCreatePoints.Enabled)
        ' The update touches all three rows only if Load re-added both dropped columns; otherwise
        ' it fails.
        Assert.Equal(3, TestDatabase.Execute("UPDATE EmptyAddressPoint SET Start_Easting = 1, End_Northing = 2"))
    End Sub

    <Fact>
    Public Sub MapInfoPointsAreOfferedOnlyWhenCalledByMapInfo()
        TestDatabase.Fresh()
        Dim ini As String = Setup.IniCopy()
        valdeRio.INIFunctions.setSysINILocation(ini)
        Assert.True(valdeRio.INIFunctions.setPrivateINIValue("Setup", "CalledBy", "ArcMap"))
        ' "ArcMap" uppercases to "ARCMAP", which has no MAPINFO in it, so Load disables the points
        ' button.
        Assert.False(Setup.Start(ini).cmdCreatePoints.Enabled)
        Setup.Close()

        ' "MapInfo Pro" becomes "MAPINFO PRO" and IndexOf finds MAPINFO, so the button stays
        ' enabled.
        Assert.True(valdeRio.INIFunctions.setPrivateINIValue("Setup", "CalledBy", "MapInfo Pro"))
        Assert.True(Setup.Start(ini).cmdCreatePoints.Enabled)
    End Sub

    <Fact>
    Public Sub IndexingBuildsWordsAddressTextAndStreetPairs()
        IndexedDatabase.Fresh()

        Dim rows As New DataTable
        ' Ordering by Key keeps IndexedDatabase's insertion order: row 0 is 12 HIGH STREET and row
        ' 2 is MILL LANE.
        Dim cmd As New OleDb.OleDbCommand("SELECT AllFields, Display, StreetNameInd, StreetTypeInd FROM AddressPoint ORDER BY [Key]", valdeRio.AFFunctions.dbCon)
        valdeRio.AFFunctions.dbCon.Open()
        rows.Load(cmd.ExecuteReader())
        valdeRio.AFFunctions.dbCon.Close()

        ' AllFields is expected to begin with the data type and Display not to. STREET is in the
        ' gvStreetTypeList set by TestDatabase.Fresh, so the street is expected to split into name
        ' HIGH and type STREET.
        Assert.Equal({"ADDRESS, 12, HIGH STREET, LONDON, SW1A 1AA", "12, HIGH STREET, LONDON, SW1A 1AA", "HIGH", "STREET"}, rows.Rows(0).ItemArray.Select(Function(v) CStr(v)))
        ' MILL LANE was added with no house number, so neither text holds a number.
        Assert.Equal({"ADDRESS, MILL LANE, LEEDS, LS1 2AB", "MILL LANE, LEEDS, LS1 2AB", "MILL", "LANE"}, rows.Rows(2).ItemArray.Select(Function(v) CStr(v)))
        ' Postcodes are indexed as one word; the address text keeps the space.
        Assert.Equal(1L, CLng(TestDatabase.Scalar("SELECT [Number] FROM AddressTextFrequency WHERE [Text] = ?", "SW1A1AA")))
        ' Each of the three rows' AllFields contains ADDRESS once, so its frequency is 3.
        Assert.Equal(3L, CLng(TestDatabase.Scalar("SELECT [Number] FROM AddressTextFrequency WHERE [Text] = ?", "ADDRESS")))
        Assert.Equal(4L, CLng(TestDatabase.Scalar("SELECT Count(*) FROM sqlite_master WHERE type = 'index' AND name IN ('AddressPointLUT_Text', 'AddressPoint_PostCode', 'AddressPoint_StreetNameInd', 'AddressPoint_StreetTypeInd')")))
    End Sub

    <Fact>
    Public Sub IndexingCutsLongAddressTextAndEndsCleanlyWithNoFieldToIndex()
        TestDatabase.Fresh()
        ' Twelve seven-letter words and eleven spaces make 95 characters. AllFields is then 9 +
        ' 3×95 + 4 = 298 characters and Display 289, both over the 255 cut.
        Dim words As String = String.Join(" ", Enumerable.Repeat("GRANARY", 12))
        ' The row goes straight into AddressPoint, not through copyTo.
        TestDatabase.Execute("INSERT INTO AddressPoint (OSAPR, DataType, Organisation, Department, BuildingName, Street) VALUES (?, ?, ?, ?, ?, ?)", "OS1", "ADDRESS", words, words, words, "WHARF ROAD")
        Dim form As frmSetup = Setup.Start()

        Assert.Empty(New Modal().Run(Sub() AddressSetup.CreateAddressIndex()))
        Assert.Equal(("ADDRESS, " & words & ", " & words & ", " & words).Substring(0, 255).Trim(), TestDatabase.Scalar("SELECT AllFields FROM AddressPoint"))
        Assert.Equal((words & ", " & words & ", " & words).Substring(0, 255).Trim(), TestDatabase.Scalar("SELECT Display FROM AddressPoint"))

        ' With no field flagged for indexing, nothing is indexed and the form and connection are released.
        TestDatabase.Execute("UPDATE AddressFieldsToIndex SET [Index] = No")
        Assert.Empty(New Modal().Run(Sub() AddressSetup.CreateAddressIndex()))
        Assert.False(form.UseWaitCursor)
        Assert.Equal(ConnectionState.Closed, valdeRio.AFFunctions.dbCon.State)
    End Sub

    <Fact>
    Public Sub IndexingAnEmptyDatabaseSaysSo()
        TestDatabase.Fresh()
        Dim form As frmSetup = Setup.Start()

        ' messages(0) is the confirmation that was answered Yes. The next two come from
        ' CreateAddressIndex and then cmdIndexData_Click.
        Dim messages As List(Of String) = New Modal(Modal.Reply("Do you want to index", "Yes")).Run(Sub() form.cmdIndexData.PerformClick())

        Assert.Equal("No data to index.", messages(1))
        ' The completion message carries the current time, so only its start is checked.
        Assert.StartsWith("Indexing completed at ", messages(2))
    End Sub

    <Fact>
    Public Sub DeletesAllDataOrOneDataType()
        IndexedDatabase.Fresh()
        TestDatabase.Execute("INSERT INTO CustomDBsDefinition (DataType, TableName) VALUES (?, ?)", "PARKS", "Parks")
        TestDatabase.AddImported("PARKS", Nothing, "HYDE PARK", "LONDON", Nothing)
        ' The filter copies only the PARKS row; the three ADDRESS rows are already in
        ' AddressPoint.
        Assert.True(xgAFSetup3_3.Import.copyTo("EmptyAddressPoint", "AddressPoint", "", "", "DataType = ""PARKS"""))
        Dim form As frmSetup = Setup.Start()
        ' A source opened in the configuration form does not change where Delete counts.
        Dim conf As frmCustomConf = Setup.Configure(form, Setup.ParksDatabase())
        ' Answering No to the unsaved-changes prompt closes the configuration form without saving
        ' it.
        Call New Modal(Modal.Reply("There are unsaved changes", "No")).Run(Sub() conf.cmdClose.PerformClick())
        ' Checking Custom runs enableCombo("Custom"), which enables cboCustomDB.
        form.optCustom.Checked = True

        form.cboCustomDB.SelectedItem = "PARKS"
        Assert.Equal("Delete <PARKS> data", form.cmdDelete.Text)
        Dim messages As List(Of String) = New Modal(Modal.Reply("This will delete", "Yes")).Run(Sub() form.cmdDelete.PerformClick())
        ' Only the one PARKS row is counted. After deleting it, both index tables are emptied and
        ' then rebuilt from the three rows left.
        Assert.Equal({"This will delete all <PARKS> data (1 records) that you have imported into: " & AddressSetup.gvDataBaseName, "Data was deleted successfully."}, messages)
        Assert.Equal("3", form.noDBRecords.Text)
        ' A frequency of 3 shows the rebuild ran after AddressTextFrequency was emptied.
        Assert.Equal(3L, valdeRio.AFFunctions.countHits("ADDRESS"))

        form.cboCustomDB.SelectedItem = "PARKS"
        ' PARKS stays in the list through its definition, but it now has 0 records, so nothing is
        ' asked.
        Assert.Equal({"There are no PARKS records to delete."}, New Modal().Run(Sub() form.cmdDelete.PerformClick()))

        form.cboCustomDB.SelectedItem = ""
        ' The "" entry counts every data type.
        Assert.Equal({"This will delete ALL data (3 records) that you have imported into: " & AddressSetup.gvDataBaseName, "No data was deleted - deletion was cancelled."},
                     New Modal(Modal.Reply("This will delete", "No")).Run(Sub() form.cmdDelete.PerformClick()))
        Assert.Equal("Data was deleted successfully.", New Modal(Modal.Reply("This will delete", "Yes")).Run(Sub() form.cmdDelete.PerformClick())(1))
        Assert.Equal("0", form.noDBRecords.Text)
        Assert.Equal(0L, CLng(TestDatabase.Scalar("SELECT Count(*) FROM AddressPointLUT")))

        ' With no data and no definitions the list keeps its entry for all data.
        Setup.Close()
        TestDatabase.Fresh()
        form = Setup.Start()
        ' With no ADDRESS records and no definitions, the list holds only "". The count is 0 and
        ' the message shows an empty type between two spaces.
        Assert.Equal({"There are no  records to delete."}, New Modal().Run(Sub() form.cmdDelete.PerformClick()))
    End Sub

    <Fact>
    Public Sub MapInfoPointsExportTheQueryAndCreateTheMap()
        IndexedDatabase.Fresh()
        Dim form As frmSetup = Setup.Start()
        ' A new folder for each run keeps files from earlier runs out of the checks.
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "points_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        ' Clearing the command log lets the count and positions below refer only to this export.
        MapInfo.MapInfoApplication.Commands.Clear()

        ' The chosen name addresses has nine characters, which raises the eight-character prompt.
        Dim messages As List(Of String) = New Modal(Modal.Either(Modal.Reply("This exports your address point data", "Yes"),
                                                                 Modal.Reply("Filename must be 8 characters or less", "Yes"),
                                                                 Modal.ChooseFile(IO.Path.Combine(folder, "addresses.dbf")))).Run(Sub() form.cmdCreatePoints.PerformClick())

        Assert.Equal("Map layer created!", messages.Last())
        ' The file that was written has an eight-character name, addresse.
        Dim dbf As Byte() = IO.File.ReadAllBytes(IO.Path.Combine(folder, "addresse.dbf"))
        ' Bytes 4 to 7 of a dBASE header hold the record count as a little-endian 32-bit integer.
        Assert.Equal(3, BitConverter.ToInt32(dbf, 4))
        Assert.Contains("SW1A 1AB", Text.Encoding.ASCII.GetString(dbf))
        Assert.Contains("             530010", Text.Encoding.ASCII.GetString(dbf))
        Assert.Equal(6, MapInfo.MapInfoApplication.Commands.Count)
        ' The second command registers the exported file as a table.
        Assert.Contains("Register Table """ & folder & "\addresse.dbf"" TYPE DBF", MapInfo.MapInfoApplication.Commands(1))
        ' The fifth command builds each point object from the E and N columns.
        Assert.Equal("Update addresse Set Obj = CreatePoint(E,N)", MapInfo.MapInfoApplication.Commands(4))
    End Sub

    <Fact>
    Public Sub AboutShowsTheSetupProductAndLicensee()
        TestDatabase.Fresh()
        Dim form As frmSetup = Setup.Start()
        ' The licensee is set after Start but before About opens, so the about form reads it.
        valdeRio.LicFunctions.xgLicData = New XGLicense.XGLicenceData With {.Company = "Test Company"}
        Dim shown As New List(Of String)

        Call New Modal(Function(f)
                           Dim about As xgAFSetup3_3.frmAbout = CType(f, xgAFSetup3_3.frmAbout)
                           shown.AddRange({about.Text, about.lblProductName.Text, about.lblRegistered.Text})
                           about.cmdClose.PerformClick()
                           Return True
                       End Function).Run(Sub() form.mnuAbout.PerformClick())

        Assert.Equal({"About Address Finder Setup", "Address Finder Setup", "Registered to: " & Environment.UserDomainName & "\" & Environment.UserName & "  Test Company"}, shown)
    End Sub

End Class
