Imports xgAFSetup3_3

''' <summary>Custom databases: configure, import a custom database and a MapInfo BS7666 database.</summary>
Public Class CustomDatabaseTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The finder form exists only in tests that open it, hence the Nothing check.
        Setup.Close()
        If xgAF3_3.Address.addressFrm IsNot Nothing AndAlso Not xgAF3_3.Address.addressFrm.IsDisposed Then xgAF3_3.Address.addressFrm.Dispose()
    End Sub

    ''' <summary>Fills a definition of the Parks table: NAME and TOWN searched, PARK_ID the key, X and Y the point.</summary>
    Private Shared Sub DefineParks(ByVal conf As frmCustomConf, ByVal name As String)
        ' The name is typed rather than chosen from the list. Each call refills every field, so a
        ' test can break one field after it.
        conf.cboCDBName.Text = name
        conf.cboTableName.SelectedItem = "Parks"
        conf.cboField1.SelectedItem = "NAME"
        conf.cboField2.SelectedItem = "PARK_ID"
        ' optK2 marks the second search field, PARK_ID, as the key (see the SearchField2 check and
        ' the key-field refusal).
        conf.optK2.Checked = True
        conf.cboField5.SelectedItem = "TOWN"
        conf.cboPEasting.SelectedItem = "X"
        conf.cboPNorthing.SelectedItem = "Y"
    End Sub

    Private Shared Function Save(ByVal conf As frmCustomConf) As List(Of String)
        ' Any message starting "The Data Type", such as the overwrite prompt, is answered Yes. The
        ' returned list holds every message shown during the save.
        Return New Modal(Modal.Reply("The Data Type", "Yes")).Run(Sub() conf.cmdSave.PerformClick())
    End Function

    <Fact>
    Public Sub ConfiguresSavesLoadsOverwritesAndDeletesADefinition()
        TestDatabase.Fresh()
        Dim source As String = Setup.ParksDatabase()
        Dim conf As frmCustomConf = Setup.Configure(Setup.Start(), source)

        Assert.Equal(source, conf.CDBLocation.Text)
        Assert.Equal({"Parks"}, conf.cboTableName.Items.Cast(Of String)())
        conf.cboTableName.SelectedItem = "Parks"
        Assert.Equal({"PARK_ID", "NAME", "TOWN", "X", "Y"}, conf.cboField1.Items.Cast(Of String)())
        ' Only three of the five columns are offered for the easting; NAME and TOWN are not.
        Assert.Equal({"PARK_ID", "X", "Y"}, conf.cboPEasting.Items.Cast(Of String)())

        DefineParks(conf, "city parks")
        conf.CDBDescription.Text = "Parks of the city"
        Assert.Empty(Save(conf))
        ' The typed name "city parks" is stored with the space removed and in capitals, as
        ' CITYPARKS.
        Assert.Equal({"CITYPARKS"}, conf.cboCDBName.Items.Cast(Of String)())
        Assert.Equal("PARK_ID", TestDatabase.Scalar("SELECT SearchField2 FROM CustomDBsDefinition WHERE DataType = ?", "CITYPARKS"))

        ' Choosing it in the list loads the stored definition back into the form.
        conf.ClearForm()
        conf.cboCDBName.SelectedIndex = 0
        conf.cboCDBName.Text = "CITYPARKS"
        ' The selection handler is raised by name so that the stored definition is loaded into the
        ' cleared form.
        Finder.Raise(conf, "cboCDBName_SelectedIndexChanged", EventArgs.Empty)
        Assert.Equal({"Parks of the city", source, "Parks", "NAME", "PARK_ID", "X", "Y"},
                     {conf.CDBDescription.Text, conf.CDBLocation.Text, conf.cboTableName.Text, conf.cboField1.Text, conf.cboField2.Text, conf.cboPEasting.Text, conf.cboPNorthing.Text})
        Assert.True(conf.optK2.Checked)

        conf.CDBDescription.Text = "All the parks"
        ' Saving under an existing name asks before overwriting. The Yes reply in Save lets the
        ' new description replace the old one.
        Assert.Equal({"The Data Type CITYPARKS already exists. Do you want overwrite?"}, Save(conf))
        Assert.Equal("All the parks", TestDatabase.Scalar("SELECT DataText FROM CustomDBsDefinition WHERE DataType = ?", "CITYPARKS"))

        conf.cboCDBName.SelectedIndex = 0
        ' The delete asks for confirmation. Answering Yes removes the only definition row.
        Assert.Equal({"Are you sure you want to permanently delete Data Type CITYPARKS?"},
                     New Modal(Modal.Reply("Are you sure", "Yes")).Run(Sub() conf.cmdDelete.PerformClick()))
        Assert.Equal(0L, CLng(TestDatabase.Scalar("SELECT Count(*) FROM CustomDBsDefinition")))
    End Sub

    <Fact>
    Public Sub RefusesDefinitionsThatCannotBeImported()
        ' The path is kept for the trigger added at the end of this test.
        Dim path As String = TestDatabase.Fresh()
        Dim conf As frmCustomConf = Setup.Configure(Setup.Start(), Setup.ParksDatabase())

        DefineParks(conf, "Address")
        ' The reserved name is matched regardless of case and reported in capitals.
        Assert.Equal({"ADDRESS is a reserved datatype name. Rename the data type definition name and re-save! Cannot save at this point."}, Save(conf))

        DefineParks(conf, "PARKS")
        conf.optK2.Checked = False
        Assert.Equal({"One or more key fields must be specified! Cannot save at this point."}, Save(conf))

        DefineParks(conf, "PARKS")
        conf.cboPNorthing.Text = ""
        Assert.Equal({"One or more spatial fields have not been specified! Cannot save at this point."}, Save(conf))

        DefineParks(conf, "PARKS")
        conf.cboField1.Text = ""
        conf.cboField2.Text = ""
        conf.cboField5.Text = ""
        Assert.Equal({"No data fields have been specified to import! Cannot save at this point."}, Save(conf))

        ' The field errors from the previous case are still present, yet the missing name is the
        ' one reported.
        conf.cboCDBName.Text = ""
        Assert.Equal({"The data type definition name has not been specified! Cannot save at this point."}, Save(conf))
        ' None of the refused saves wrote a row.
        Assert.Equal(0L, CLng(TestDatabase.Scalar("SELECT Count(*) FROM CustomDBsDefinition")))

        ' A save that the database refuses is reported.
        Setup.RunSqlite(path, "CREATE TRIGGER RefuseDefinitions BEFORE INSERT ON CustomDBsDefinition BEGIN SELECT RAISE(ABORT, 'definitions are locked'); END")
        Setup.Close()
        ' The setup is closed and reopened after the trigger is added, and a complete definition
        ' is saved against it.
        conf = Setup.Configure(Setup.Start(), Setup.ParksDatabase())
        DefineParks(conf, "PARKS")
        ' The refusal comes back as a single message: a number that may be negative, " - ", then
        ' the trigger's text, which may span lines.
        Assert.Matches("^-?\d+ - (?s).*definitions are locked", Assert.Single(Save(conf)))
        Assert.Equal(0L, CLng(TestDatabase.Scalar("SELECT Count(*) FROM CustomDBsDefinition")))
    End Sub

    ''' <summary>Defines "parks" over the parks source, saves it by closing the form and chooses it for import with indexing.</summary>
    Private Shared Function ChooseParksForImport() As frmSetup
        Dim conf As frmCustomConf = Setup.Configure(Setup.Start(), Setup.ParksDatabase())
        DefineParks(conf, "parks")
        ' Closing with unsaved changes and answering Yes saves as Save does, under the name PARKS.
        Assert.Equal({"There are unsaved changes. Do you want to save before closing the form?"},
                     New Modal(Modal.Reply("There are unsaved changes", "Yes")).Run(Sub() conf.cmdClose.PerformClick()))
        ' Closing the configuration form leaves the setup form in AddressSetup.setupFrm, where the
        ' saved PARKS definition can be chosen.
        Dim form As frmSetup = AddressSetup.setupFrm
        form.optCustom.Checked = True
        form.cboCustomDB.SelectedItem = "PARKS"
        form.chkIndex.Checked = True
        Return form
    End Function

    <Fact>
    Public Sub ImportsACustomDatabaseThatTheFinderThenFinds()
        TestDatabase.Fresh()
        Dim form As frmSetup = ChooseParksForImport()
        ' The height is recorded so the test can check that an import leaves the form's size
        ' unchanged.
        Dim height As Integer = form.Height

        Dim messages As List(Of String) = Setup.Import(form)

        Assert.Single(messages)
        ' Both park rows are imported and indexed, and the completion message is the only one
        ' shown.
        Assert.Matches("^Import and indexing completed at .*! 2 records imported\.$", messages(0))
        Assert.Equal("2", form.noDBRecords.Text)
        Assert.Equal(height, form.Height)
        ' The park with key 8 gets the OSAPR "PARKS8": the data type followed by the key.
        Assert.Equal("PARKS8", TestDatabase.Scalar("SELECT OSAPR FROM AddressPoint WHERE Organisation = ?", "8"))
        ' Coordinates are kept whole, then scaled by 10.
        Assert.Equal(4330005.0, CDbl(TestDatabase.Scalar("SELECT Easting FROM AddressPoint WHERE Department = ?", "ROUNDHAY PARK")))

        Dim finder As xgAF3_3.frmFindAddress = Global.Finder.Start()
        ' A finder started with no caller finds the park by a word of its name under the PARKS
        ' data type. The result line joins key, name and town.
        Assert.Empty(Global.Finder.Search(finder, "ROUNDHAY", "PARKS"))
        Assert.Equal({"7, ROUNDHAY PARK, LEEDS"}, Global.Finder.Results(finder))
    End Sub

    <Fact>
    Public Sub CustomImportSkipsARecordItCannotStore()
        Dim path As String = TestDatabase.Fresh()
        Dim form As frmSetup = ChooseParksForImport()
        ' HYDE PARK's key is already waiting to be copied, so its Update fails.
        Setup.RunSqlite(path, "CREATE UNIQUE INDEX EmptyAddressPoint_OSAPR ON EmptyAddressPoint (OSAPR)")
        ' The waiting row carries the same OSAPR that HYDE PARK's import would produce.
        TestDatabase.Execute("INSERT INTO EmptyAddressPoint (OSAPR, DataType, Department) VALUES (?, ?, ?)", "PARKS8", "PARKS", "WAITING")

        Assert.Matches("^Import and indexing completed at .*! 1 records imported\. 1 records skipped\.$", Assert.Single(Setup.Import(form)))
        ' Roundhay is stored as PARKS7. Under PARKS8 the AddressPoint row is the one that was
        ' waiting, not HYDE PARK.
        Assert.Equal({"ROUNDHAY PARK", "WAITING"}, {TestDatabase.Scalar("SELECT Department FROM AddressPoint WHERE OSAPR = ?", "PARKS7"), TestDatabase.Scalar("SELECT Department FROM AddressPoint WHERE OSAPR = ?", "PARKS8")})
    End Sub

    <Fact>
    Public Sub ImportsAMapInfoBS7666Database()
        TestDatabase.Fresh()
        ' The source holds one property (LPI with BLPU, cross reference and lookups) on one
        ' street, so the import is expected to give two rows.
        Dim source As String = Setup.SourceDatabase(
            "CREATE TABLE LPI (UPRN LONG, LPI_USRN LONG, SAON VARCHAR(50), PAON VARCHAR(50), POSTCODE VARCHAR(8))",
            "CREATE TABLE BLPU (UPRN LONG, EASTING DOUBLE, NORTHING DOUBLE, ENTRY_DATE VARCHAR(8))",
            "CREATE TABLE STREET (USRN LONG, DESCRIPTION VARCHAR(100), TOWN_REF LONG, COUNTY_REF LONG, START_XREF DOUBLE, END_XREF DOUBLE, START_YREF DOUBLE, END_YREF DOUBLE, MAPINFO_ID LONG)",
            "CREATE TABLE LU_TOWN (TOWN_REF LONG, TOWN_DESC VARCHAR(50))",
            "CREATE TABLE LU_COUNTY (COUNTY_REF LONG, COUNTY VARCHAR(50))",
            "CREATE TABLE APP_CROSS_REF (UPRN LONG, CROSS_REF VARCHAR(20))",
            "INSERT INTO LPI VALUES (100, 20, 'FLAT 1', '5', 'YO1 7AA')",
            "INSERT INTO BLPU VALUES (100, 460000, 452000, '20080115')",
            "INSERT INTO STREET VALUES (20, 'CHURCH STREET', 1, 2, 459900, 460100, 451900, 452100, 900)",
            "INSERT INTO LU_TOWN VALUES (1, 'YORK')",
            "INSERT INTO LU_COUNTY VALUES (2, 'NORTH YORKSHIRE')",
            "INSERT INTO APP_CROSS_REF VALUES (100, 'X100')")
        Dim form As frmSetup = Setup.Start()
        form.optMI_BS7666.Checked = True
        ' Indexing is left unchecked, but the import still asks about indexing, and the reply
        ' below answers Yes.
        form.chkIndex.Checked = False
        Dim height As Integer = form.Height

        ' The replies are matched in order: the confirmation, the file chooser pointed at the
        ' source, then the indexing question.
        Dim messages As List(Of String) = Setup.Import(form, Modal.Reply("Are you sure?", "Yes"), Modal.ChooseFile(source), Modal.Reply("Do you want to index", "Yes"))

        Assert.Matches("^Import and indexing completed at .*!$", messages.Last())
        ' Two rows: the property and a row for its street.
        Assert.Equal("2", form.noDBRecords.Text)
        Assert.Equal(height, form.Height)
        Dim rows As New DataTable
        Dim cmd As New OleDb.OleDbCommand("SELECT OSAPR, SubBuilding, BuildingName, Street, PostTown, CountyName, PostCode, Easting, ChangeDate, DataType FROM AddressPoint ORDER BY [Key]", valdeRio.AFFunctions.dbCon)
        ' The shared connection is opened only around the read and closed again, as the code under
        ' test expects to find it closed.
        valdeRio.AFFunctions.dbCon.Open()
        rows.Load(cmd.ExecuteReader())
        valdeRio.AFFunctions.dbCon.Close()
        ' The property's OSAPR comes from APP_CROSS_REF. ENTRY_DATE 20080115 is stored as
        ' 15/01/2008.
        Assert.Equal({"X100", "FLAT 1", "5", "CHURCH STREET", "YORK", "NORTH YORKSHIRE", "YO1 7AA", "460000", "15/01/2008", "ADDRESS"}, rows.Rows(0).ItemArray.Select(Function(v) CStr(v)))
        ' The street row takes its OSAPR from MAPINFO_ID 900 and has no building, postcode or
        ' date. Nulls are read as empty strings.
        Assert.Equal({"900", "", "", "CHURCH STREET", "YORK", "NORTH YORKSHIRE", "", "460000", "", "ADDRESS"}, rows.Rows(1).ItemArray.Select(Function(v) If(IsDBNull(v), "", CStr(v))))
        ' Of the two rows, only one is counted when the third argument is True.
        Assert.Equal(1L, valdeRio.AFFunctions.countDBRecords("", "ADDRESS", True))
    End Sub

End Class
