Imports xgAFSetup3_3

''' <summary>Address Finder Setup's file imports (S3-S10), each through the setup form's Import button.</summary>
Public Class ImportTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Setup.Close()
        If xgAF3_3.Address.addressFrm IsNot Nothing AndAlso Not xgAF3_3.Address.addressFrm.IsDisposed Then xgAF3_3.Address.addressFrm.Dispose()
    End Sub

    ''' <summary>A copy of a sample file in a folder of its own (the import works on whole folders' names).</summary>
    Private Shared Function Sample(ByVal name As String) As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "import_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Dim path As String = IO.Path.Combine(folder, name)
        IO.File.Copy(IO.Path.Combine(TestDatabase.BinFolder, "data", name), path)
        Return path
    End Function

    Private Shared Function Rows(ByVal sql As String) As DataTable
        Dim table As New DataTable
        Dim cmd As New OleDb.OleDbCommand(sql, valdeRio.AFFunctions.dbCon)
        valdeRio.AFFunctions.dbCon.Open()
        table.Load(cmd.ExecuteReader())
        valdeRio.AFFunctions.dbCon.Close()
        Return table
    End Function

    Private Shared Function Texts(ByVal row As DataRow) As String()
        Return row.ItemArray.Select(Function(v) If(IsDBNull(v), "", CStr(v))).ToArray()
    End Function

    ''' <summary>Runs a CSV import as a user does: Yes, the file, Yes, and indexing.</summary>
    Private Shared Function ImportCsv(ByVal form As frmSetup, ByVal file As String, ByVal ParamArray more As Func(Of Form, Boolean)()) As List(Of String)
        form.chkIndex.Checked = True
        Return Setup.Import(form, {Modal.Reply("Are you sure?", "Yes"), Modal.ChooseFile(file), Modal.Reply("1 data files selected for import.", "Yes")}.Concat(more).ToArray())
    End Function

    Private Shared Function Found(ByVal criteria As String) As List(Of String)
        Dim finder As xgAF3_3.frmFindAddress = Global.Finder.Start()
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

        Assert.Equal(3, messages.Count)
        Assert.Matches("^Import and indexing completed at .*!$", messages.Last())
        Assert.Equal("2", form.noDBRecords.Text)
        Assert.Equal({"10001", "ROSE COTTAGE", "3", "STATION ROAD", "BATH", "BA1 1AA", "3750005", "1650005", "1", "I", "2012-02-03", "ADDRESS"},
                     Texts(Rows("SELECT OSAPR, BuildingName, HouseNumber, Street, PostTown, PostCode, Easting, Northing, AddressPO, ChangeType, ChangeDate, DataType FROM AddressPoint ORDER BY [Key]").Rows(0)))
        Assert.Equal(0L, CLng(TestDatabase.Scalar("SELECT Count(*) FROM EmptyAddressPoint")))
        Assert.Equal(0L, CLng(TestDatabase.Scalar("SELECT Count(*) FROM sqlite_master WHERE name = 'Temp'")))
        Assert.Equal({"SMITH, JONES & CO, 5, STATION ROAD, WIDCOMBE, BATH, BA1 1AB"}, Found("SMITH WIDCOMBE"))
    End Sub

End Class
