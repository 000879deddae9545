Imports xgAFSetup3_3

''' <summary>Address Finder Setup's file imports, each through the setup form's Import button.</summary>
Public Class ImportTests
    Implements IDisposable

    ''' <summary>
    ''' Only the tests that call Found start the finder, so addressFrm may still be Nothing here.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Setup.Close()
        If xgAF3_3.Address.addressFrm IsNot Nothing AndAlso Not xgAF3_3.Address.addressFrm.IsDisposed Then xgAF3_3.Address.addressFrm.Dispose()
    End Sub

    ''' <summary>A copy of a sample file in a folder of its own (the import works on whole folders' names).</summary>
    Private Shared Function Sample(ByVal name As String) As String
        ' A new folder per sample keeps the file in bin\data unchanged, which matters where a test
        ' rewrites its copy.
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "import_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Dim path As String = IO.Path.Combine(folder, name)
        IO.File.Copy(IO.Path.Combine(TestDatabase.BinFolder, "data", name), path)
        Return path
    End Function

    Private Shared Function Rows(ByVal sql As String) As DataTable
        Dim table As New DataTable
        ' The shared connection is opened only for this read. Load consumes the whole reader
        ' before Close runs.
        Dim cmd As New OleDb.OleDbCommand(sql, valdeRio.AFFunctions.dbCon)
        valdeRio.AFFunctions.dbCon.Open()
        table.Load(cmd.ExecuteReader())
        valdeRio.AFFunctions.dbCon.Close()
        Return table
    End Function

    Private Shared Function Texts(ByVal row As DataRow) As String()
        ' Nulls become empty strings, so missing columns appear as "||" in the expected rows.
        Return row.ItemArray.Select(Function(v) If(IsDBNull(v), "", CStr(v))).ToArray()
    End Function

    ''' <summary>Runs a CSV import as a user does: Yes, the file, Yes, and indexing.</summary>
    Private Shared Function ImportCsv(ByVal form As frmSetup, ByVal file As String, ByVal ParamArray more As Func(Of Form, Boolean)()) As List(Of String)
        ' Indexing is switched on so that Found can search the imported rows. Any format-specific
        ' answers go after the three standard ones.
        form.chkIndex.Checked = True
        Return Setup.Import(form, {Modal.Reply("Are you sure?", "Yes"), Modal.ChooseFile(file), Modal.Reply("1 data files selected for import.", "Yes")}.Concat(more).ToArray())
    End Function

    ''' <summary>Imports the sample as a user does, checks that the import completed and returns the addresses then stored.</summary>
    Private Shared Function Imported(ByVal form As frmSetup, ByVal sampleName As String, ByVal ParamArray more As Func(Of Form, Boolean)()) As String()
        ' A rooted path is used as it stands, such as the rewritten NLPG63 copy; a bare name is
        ' first copied by Sample.
        Assert.Matches("^Import and indexing completed at .*!$", ImportCsv(form, If(IO.Path.IsPathRooted(sampleName), sampleName, Sample(sampleName)), more).Last())
        Return Addresses()
    End Function

    Private Shared Function Found(ByVal criteria As String) As List(Of String)
        ' Global. is needed because a local named finder clashes with the module Finder in
        ' case-insensitive VB.
        Dim finder As xgAF3_3.frmFindAddress = Global.Finder.Start()
        ' NotMoreSpecific answers the slow-query question if one of these searches raises it.
        Global.Finder.Search(finder, criteria, "ADDRESS", Global.Finder.NotMoreSpecific)
        Return Global.Finder.Results(finder)
    End Function

    <Fact>
    Public Sub ImportsAddressBaseBasicCsv()
        TestDatabase.Fresh()
        Dim form As frmSetup = Setup.Start()
        form.optAddBase.Checked = True
        form.cboAB_Type.SelectedItem = "Basic"
        form.cboAB_FileType.SelectedItem = "CSV"

        Dim messages As List(Of String) = ImportCsv(form, Sample("AddressBaseBasic.csv"))

        ' Three messages are raised, and the last must be the completion notice.
        Assert.Equal(3, messages.Count)
        Assert.Matches("^Import and indexing completed at .*!$", messages.Last())
        Assert.Equal("2", form.noDBRecords.Text)
        ' ORDER BY [Key] fixes the row order, and the brackets are needed because Key is a
        ' keyword.
        Assert.Equal({"10001", "ROSE COTTAGE", "3", "STATION ROAD", "BATH", "BA1 1AA", "3750005", "1650005", "1", "I", "2012-02-03", "ADDRESS"},
                     Texts(Rows("SELECT OSAPR, BuildingName, HouseNumber, Street, PostTown, PostCode, Easting, Northing, AddressPO, ChangeType, ChangeDate, DataType FROM AddressPoint ORDER BY [Key]").Rows(0)))
        ' sqlite_master shows these are SQLite tables. After the import, the staging table must
        ' hold no rows and no Temp table may remain.
        Assert.Equal(0L, CLng(TestDatabase.Scalar("SELECT Count(*) FROM EmptyAddressPoint")))
        Assert.Equal(0L, CLng(TestDatabase.Scalar("SELECT Count(*) FROM sqlite_master WHERE name = 'Temp'")))
        Assert.Equal({"SMITH, JONES & CO, 5, STATION ROAD, WIDCOMBE, BATH, BA1 1AB"}, Found("SMITH WIDCOMBE"))
    End Sub

    ''' <summary>Answers the import options dialog: the address format, and for NLPG files the filters.</summary>
    Private Shared Function Options(ByVal royalMail As Boolean, Optional ByVal setDefault As Boolean = False, Optional ByVal choose As Action(Of frmImportOptions) = Nothing) As Func(Of Form, Boolean)
        Return Function(f)
                   ' Any other form gets False and is left to another answer.
                   Dim dialog As frmImportOptions = TryCast(f, frmImportOptions)
                   If dialog Is Nothing Then Return False
                   If royalMail Then dialog.optRM.Checked = True Else dialog.optNLPG.Checked = True
                   If choose IsNot Nothing Then choose(dialog)
                   ' The default tick is set after the filters are chosen, so a test can save the
                   ' choice as default.
                   dialog.chkDefault.Checked = setDefault
                   dialog.btnOK.PerformClick()
                   Return True
               End Function
    End Function

    Private Shared Function Addresses() As String()
        ' The column order matches the pipe-joined expected strings in the tests below.
        Return Rows("SELECT OSAPR, Organisation, SubBuilding, HouseNumber, BuildingName, Street, PostTown, CountyName, PostCode, Easting, Northing, AddressPO, ChangeDate, NLPGStatus, DataType FROM AddressPoint ORDER BY [Key]").Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", Texts(r))).ToArray()
    End Function

    ''' <summary>
    ''' With NLPG format the file gives two rows, with county and "LTD". With Royal Mail format it
    ''' gives only the first row, as "ACME LIMITED" with no county.
    ''' </summary>
    <Theory>
    <InlineData(False, "20001|ACME LTD|3A FLAT|10-12B||MARKET STREET|FROME|SOMERSET|BA11 1AA|3800001|1700002|1|2015-05-06||ADDRESS",
                       "20002||||OLD MILL|MILL LANE|FROME|SOMERSET|BA11 2BB|3801000|1701000|2|2015-05-07||ADDRESS")>
    <InlineData(True, "20001|ACME LIMITED|3A FLAT|10-12B||MARKET STREET|FROME||BA11 1AA|3800001|1700002|1|2015-05-06||ADDRESS")>
    Public Sub ImportsAddressBasePlusCsvInEitherFormat(ByVal royalMail As Boolean, ByVal ParamArray expected As String())
        TestDatabase.Fresh()
        Dim form As frmSetup = Setup.Start()
        form.optAddBase.Checked = True
        form.cboAB_Type.SelectedItem = "Plus"
        form.cboAB_FileType.SelectedItem = "CSV"

        Assert.Equal(expected, Imported(form, "AddressBasePlus.csv", Options(royalMail)))
    End Sub

    ''' <summary>
    ''' NLPG format adds a street record (OSAPR " 500", status Open) before the address; Royal Mail
    ''' format keeps only the address, as "FLAT 3A" with no coordinates.
    ''' </summary>
    <Theory>
    <InlineData(False, " 500|||||MARKET STREET|FROME|SOMERSET||3801000|1700500|2|2012-01-01|Open|ADDRESS",
                       "30001|ACME LTD|3A FLAT|10-12B||MARKET STREET|FROME|SOMERSET|BA11 1AA|3801005|1700505|1|2013-03-04|Approved|ADDRESS")>
    <InlineData(True, "30001|ACME LIMITED|FLAT 3A|10||MARKET STREET|FROME||BA11 1AA||||2014-04-05||ADDRESS")>
    Public Sub ImportsAddressBasePremiumCsvInEitherFormat(ByVal royalMail As Boolean, ByVal ParamArray expected As String())
        TestDatabase.Fresh()
        Dim form As frmSetup = Setup.Start()
        form.optAddBase.Checked = True
        form.cboAB_Type.SelectedItem = "Premium"

        Assert.Equal(expected, Imported(form, "AddressBasePremium.csv", Options(royalMail)))
    End Sub

    <Fact>
    Public Sub ImportsNlpgDtf73WithTheChosenFiltersAndSavesThemAsDefault()
        TestDatabase.Fresh()
        ' Saving the filters as default writes to the INI that setup is started with, which here
        ' is Setup.IniCopy.
        Dim ini As String = Setup.IniCopy()
        Dim form As frmSetup = Setup.Start(ini)
        form.optNLPG_DTF.Checked = True

        Dim chooseFilters As Action(Of frmImportOptions) = Sub(d)
                                                               ' These two extra ticks widen the filters, which
                                                               ' brings in the closed and provisional rows and
                                                               ' gives the saved lists read back below.
                                                               d.chkState4.Checked = True
                                                               d.chkLS6.Checked = True
                                                           End Sub

        Assert.Equal({" 600|||||CHAPEL ROAD|WINCHESTER|HAMPSHIRE||4502000|1201000|2|2011-02-03|Open|ADDRESS",
                      " 601|||||OLD ROAD|WINCHESTER|HAMPSHIRE||4510500|1210500|4|2011-02-03|Permanently Closed|ADDRESS",
                      "40001|CHAPEL STORES||7||CHAPEL ROAD|WINCHESTER|HAMPSHIRE|SO23 8AA|4501000|1201000|1|2014-06-07|Approved|ADDRESS",
                      "40002||||THE FORGE|CHAPEL ROAD|WINCHESTER|HAMPSHIRE|SO23 8AB|4502000|1201500|6|2014-06-08|Provisional|ADDRESS"},
                     Imported(form, "NLPG73.csv", Options(False, True, chooseFilters)))
        ' No tmpInput table may survive the import.
        Assert.Equal(0L, CLng(TestDatabase.Scalar("SELECT Count(*) FROM sqlite_master WHERE name LIKE 'tmpInput%'")))
        Assert.Equal("1,3,6", valdeRio.INIFunctions.GetPrivateINIString("NLPG DTF", "LPILogStatus"))
        Assert.Equal("1,2,4", valdeRio.INIFunctions.GetPrivateINIString("NLPG DTF", "StreetState"))
        ' NLPG rows are shown with their status in brackets before the address.
        Assert.Equal({"[Approved]  CHAPEL STORES, 7, CHAPEL ROAD, WINCHESTER, HAMPSHIRE, SO23 8AA"}, Found("7 CHAPEL"))
    End Sub

    <Theory>
    <InlineData("6.3")>
    <InlineData("6.3.1")>
    Public Sub ImportsNlpgDtf63(ByVal version As String)
        TestDatabase.Fresh()
        Dim form As frmSetup = Setup.Start()
        form.optNLPG_DTF.Checked = True
        ' A version other than 7.3 is read with the 6.3 layout.
        Dim file As String = Sample("NLPG63.csv")
        ' Only the quoted version field in the copy is changed, so every other byte of the sample
        ' stays the same.
        IO.File.WriteAllText(file, IO.File.ReadAllText(file).Replace("""6.3""", """" & version & """"))

        ' The dates come out as day/month/year here, while the 7.3 import stores year-month-day.
        Assert.Equal({" 700|||||STATION ROAD|ALTON|HAMPSHIRE||4701500|1390500||02/01/2009||ADDRESS",
                      "50001||2|14A-16|STATION HOUSE|STATION ROAD|ALTON|HAMPSHIRE|GU34 1AA|4701000|1390500|1|04/03/2009|Approved|ADDRESS"}, Imported(form, file, Options(False)))
    End Sub

    <Fact>
    Public Sub ImportsOnlyPostalRecordsOfAddressLayer2Csv()
        TestDatabase.Fresh()
        Dim form As frmSetup = Setup.Start()
        form.optAddLayer2.Checked = True
        form.cboAL_Type.SelectedItem = "CSV"

        ' The sample yields just this one row.
        Assert.Equal({"AL2000000001|||21||BRIDGE STREET|CHESTER||CH1 1AA|3405005|3660005|1|2011-01-02||ADDRESS"}, Imported(form, "AddressLayer2.csv"))
    End Sub

    <Fact>
    Public Sub ImportsAddressPointCsv()
        TestDatabase.Fresh()
        Dim form As frmSetup = Setup.Start()
        form.optAddPt.Checked = True
        form.cboAP_Type.SelectedItem = "CSV"

        Assert.Equal({"1000000001|RED LION||4||HIGH STREET|DORCHESTER||DT1 1AA|3690000|900000|0|12/04/2007||ADDRESS"}, Imported(form, "AddressPoint.csv"))
    End Sub

    <Fact>
    Public Sub ImportsAddressPointNtf()
        TestDatabase.Fresh()
        Dim form As frmSetup = Setup.Start()
        form.optAddPt.Checked = True
        form.cboAP_Type.SelectedItem = "NTF"

        ' The OSAPR keeps its leading zeros because it is stored as text.
        Assert.Equal({"000000000000000077|||12||SOUTH STREET|DORCHESTER||DT1 1BB|3700000|910000|0|12/04/2007||ADDRESS"}, Imported(form, "AddressPoint.ntf"))
        Assert.Equal({"12, SOUTH STREET, DORCHESTER, DT1 1BB"}, Found("12 SOUTH"))
    End Sub

    ''' <summary>Answers the GML step 1 dialog with the shipped definition file of that name.</summary>
    Private Shared Function Definition(ByVal name As String) As Func(Of Form, Boolean)
        Return Function(f)
                   Dim dialog As frmSchema = TryCast(f, frmSchema)
                   If dialog Is Nothing Then Return False
                   dialog.txtXMLSchema.Text = IO.Path.Combine(TestDatabase.BinFolder, "Schemas", name)
                   ' Moving focus to Next first raises the text box's Leave and validation events,
                   ' as a user's click would.
                   dialog.ActiveControl = dialog.cmdNext
                   dialog.cmdNext.PerformClick()
                   Return True
               End Function
    End Function

    ''' <summary>
    ''' Substring(12) removes "AddressBase " from the dataset name, so "AddressBase Plus" selects
    ''' "Plus". The Plus case is run with the Basic file and definition.
    ''' </summary>
    <Theory>
    <InlineData("AddressBase Basic", "AddressBaseBasic", "10003|||9||ABBEY GREEN|BATH||BA1 1NW|3751005|1647005|1|03/02/2012||ADDRESS")>
    <InlineData("AddressBase Plus", "AddressBaseBasic", "10003|||9||ABBEY GREEN|BATH||BA1 1NW|3751005|1647005|1|03/02/2012||ADDRESS")>
    <InlineData("Address Layer", "AddressLayer", "1000002||||ROSE VILLA|CHURCH LANE|HONITON||EX14 1AA|3510005|1110005||07/06/2005||ADDRESS")>
    <InlineData("Address Layer 2", "AddressLayer2", "1000003|||2||NEW STREET|HONITON||EX14 1BB|3520000|1120000||||ADDRESS")>
    Public Sub ImportsGmlWithTheShippedDefinition(ByVal dataset As String, ByVal name As String, ByVal expected As String)
        TestDatabase.Fresh()
        Dim form As frmSetup = Setup.Start()
        If dataset.StartsWith("AddressBase") Then
            form.optAddBase.Checked = True
            form.cboAB_Type.SelectedItem = dataset.Substring(12)
            form.cboAB_FileType.SelectedItem = "GML"
        ElseIf dataset = "Address Layer" Then
            form.optAddLayer.Checked = True
        Else
            form.optAddLayer2.Checked = True
            form.cboAL_Type.SelectedItem = "GML"
        End If

        Assert.Equal({expected}, Imported(form, name & ".gml", Definition(name & ".xml")))
    End Sub

    <Fact>
    Public Sub ImportsGmlWithADefinitionThatSplitsOneElementIntoTwoColumns()
        TestDatabase.Fresh()
        Dim form As frmSetup = Setup.Start()
        form.optAddLayer.Checked = True
        ' "Easting:Northing:,:" splits the text at "," into Easting and Northing, with no multiplier.
        Dim splitting As String = IO.Path.Combine(IO.Path.GetTempPath(), "split_" & Guid.NewGuid().ToString("N") & ".xml")
        IO.File.WriteAllText(splitting, IO.File.ReadAllText(IO.Path.Combine(TestDatabase.BinFolder, "Schemas", "AddressLayer.xml")).Replace(">Coords<", ">Easting:Northing:,:<"))

        ' The split definition must give the same Easting and Northing as the shipped Address
        ' Layer definition.
        Assert.Equal({"1000002||||ROSE VILLA|CHURCH LANE|HONITON||EX14 1AA|3510005|1110005||07/06/2005||ADDRESS"}, Imported(form, "AddressLayer.gml", Definition(splitting)))
    End Sub

End Class
