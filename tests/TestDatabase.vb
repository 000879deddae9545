Imports OleDb

''' <summary>
''' A fresh copy of the shipped empty database, set up the way both programs' Main sets it up
''' behind the licence gate: INI location, the globals read from it, and setDBConnection.
''' </summary>
Public Module TestDatabase

    Public ReadOnly Property BinFolder As String
        Get
            Return IO.Path.GetDirectoryName(GetType(TestDatabase).Assembly.Location)
        End Get
    End Property

    ''' <summary>Copies XG_ADD.mdb to a new file, connects dbCon to it and returns its path.</summary>
    Public Function Fresh() As String
        ' Written as the programs write paths (DirectoryPath & "\XG_ADD.mdb"); MONO_IOMAP maps it.
        Dim path As String = IO.Path.GetTempPath().TrimEnd("/"c) & "\xg_test_" & Guid.NewGuid().ToString("N") & ".mdb"
        IO.File.Copy(IO.Path.Combine(BinFolder, "XG_ADD.mdb"), path)
        valdeRio.INIFunctions.setSysINILocation(IO.Path.Combine(BinFolder, "XG_ADD.INI"))
        Assert.True(valdeRio.AFFunctions.setDBConnection(path, ""))
        xgAFSetup3_3.AddressSetup.gvDataBaseName = path
        xgAFSetup3_3.AddressSetup.gvStreetTypeList = "#RD#ROAD#ST#STREET#LANE#"
        xgAF3_3.Address.gvDataBaseName = path
        xgAF3_3.Address.gvStreetTypeList = "#RD#ROAD#ST#STREET#LANE#"
        Return path
    End Function

    ''' <summary>Runs one statement of the test's own on dbCon, with ? parameters.</summary>
    Public Function Execute(ByVal sql As String, ByVal ParamArray values As Object()) As Integer
        Return Run(sql, values, Function(cmd) cmd.ExecuteNonQuery())
    End Function

    ''' <summary>The first value of the test's own query.</summary>
    Public Function Scalar(ByVal sql As String, ByVal ParamArray values As Object()) As Object
        Return Run(sql, values, Function(cmd) cmd.ExecuteScalar())
    End Function

    Private Function Run(Of T)(ByVal sql As String, ByVal values As Object(), ByVal action As Func(Of OleDbCommand, T)) As T
        Dim cmd As New OleDbCommand(sql, valdeRio.AFFunctions.dbCon)
        For Each v As Object In values
            cmd.Parameters.AddWithValue("?", v)
        Next
        valdeRio.AFFunctions.dbCon.Open()
        Try
            Return action(cmd)
        Finally
            valdeRio.AFFunctions.dbCon.Close()
        End Try
    End Function

    ''' <summary>Adds an address record to EmptyAddressPoint, as an import leaves it.</summary>
    Public Sub AddImported(ByVal dataType As String, ByVal houseNumber As String, ByVal street As String, ByVal postTown As String, ByVal postCode As String,
                           Optional ByVal easting As Object = Nothing, Optional ByVal northing As Object = Nothing, Optional ByVal endEasting As Object = Nothing)
        Execute("INSERT INTO EmptyAddressPoint (OSAPR, DataType, HouseNumber, Street, PostTown, PostCode, Easting, Northing, Start_Easting, Start_Northing, End_Easting, End_Northing) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                "OS" & houseNumber & street.Length, dataType, If(houseNumber, DBNull.Value), street, postTown, postCode, If(easting, DBNull.Value), If(northing, DBNull.Value),
                If(endEasting Is Nothing, DBNull.Value, easting), If(endEasting Is Nothing, DBNull.Value, northing), If(endEasting, DBNull.Value), If(endEasting Is Nothing, DBNull.Value, northing))
    End Sub

End Module

''' <summary>
''' Three addresses imported and indexed by the setup program's own code (copyTo, then
''' CreateAddressIndex): two on HIGH STREET, LONDON and one street record, MILL LANE, LEEDS.
''' </summary>
Public Module IndexedDatabase

    Public Function Fresh() As String
        Dim path As String = TestDatabase.Fresh()
        TestDatabase.AddImported("ADDRESS", "12", "HIGH STREET", "LONDON", "SW1A 1AA", 5300000, 1800000)
        TestDatabase.AddImported("ADDRESS", "14", "HIGH STREET", "LONDON", "SW1A 1AB", 5300100, 1800100)
        TestDatabase.AddImported("ADDRESS", Nothing, "MILL LANE", "LEEDS", "LS1 2AB", 4300000, 4300000, 4301000)
        Assert.True(xgAFSetup3_3.Import.copyTo("EmptyAddressPoint", "AddressPoint"))
        Assert.Empty(New Modal().Run(Sub() xgAFSetup3_3.AddressSetup.CreateAddressIndex()))
        Return path
    End Function

End Module
