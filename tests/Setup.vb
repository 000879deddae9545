Imports Mono.Data.Sqlite
Imports xgAFSetup3_3

''' <summary>
''' Address Finder Setup behind the licence gate: the state AddressSetup.Main sets after
''' checkLicence (INI location, street types, debug, database) over a test database, with new
''' setup and configuration forms, the setup form shown without blocking.
''' </summary>
Public Module Setup

    ''' <summary>A copy of the shipped XG_ADD.INI for one test, which it may change.</summary>
    Public Function IniCopy() As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "XG_ADD_" & Guid.NewGuid().ToString("N") & ".INI")
        IO.File.Copy(IO.Path.Combine(TestDatabase.BinFolder, "XG_ADD.INI"), path)
        Return path
    End Function

    Public Function Start(Optional ByVal ini As String = Nothing) As frmSetup
        valdeRio.INIFunctions.setSysINILocation(If(ini, IO.Path.Combine(TestDatabase.BinFolder, "XG_ADD.INI")))
        AddressSetup.gvStreetTypeList = "#" & valdeRio.INIFunctions.GetPrivateINIString("Setup", "StreetTypeList", "SYS").Replace(";", "#").Replace(",", "#") & "#"
        AddressSetup.gvDebug = valdeRio.INIFunctions.GetPrivateINIInt("Setup", "Debug", "SYS") <> 0
        AddressSetup.setupFrm = New frmSetup
        AddressSetup.customConfFrm = New frmCustomConf
        Assert.Empty(New Modal().Run(Sub() AddressSetup.setupFrm.Show()))
        Return AddressSetup.setupFrm
    End Function

    ''' <summary>Opens the configuration form and browses to the source database.</summary>
    Public Function Configure(ByVal form As frmSetup, ByVal source As String) As frmCustomConf
        form.cmdConfigCustom.PerformClick()
        Dim conf As frmCustomConf = AddressSetup.customConfFrm
        Call New Modal(Modal.ChooseFile(source)).Run(Sub() conf.cmdCDBBrowse.PerformClick())
        Return conf
    End Function

    ''' <summary>Presses Import with the given answers to the dialogs and prompts; returns the messages.</summary>
    Public Function Import(ByVal form As frmSetup, ByVal ParamArray answers As Func(Of Form, Boolean)()) As List(Of String)
        Return New Modal(Modal.Either(answers)).Run(Sub() form.cmdImport.PerformClick())
    End Function

    Public Sub Close()
        If Not AddressSetup.setupFrm.IsDisposed Then AddressSetup.setupFrm.Dispose()
        If Not AddressSetup.customConfFrm.IsDisposed Then AddressSetup.customConfFrm.Dispose()
    End Sub

    ''' <summary>A source database (a SQLite file, as the Jet stand-in reads it) made from SQL.</summary>
    Public Function SourceDatabase(ByVal ParamArray statements As String()) As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "source_" & Guid.NewGuid().ToString("N") & ".mdb")
        RunSqlite(path, statements)
        Return path
    End Function

    ''' <summary>Runs SQLite statements on a database file, past the Jet SQL translation.</summary>
    Public Sub RunSqlite(ByVal path As String, ByVal ParamArray statements As String())
        Using con As New SqliteConnection("Data Source=" & path.Replace("\", "/") & ";Version=3")
            con.Open()
            For Each sql As String In statements
                Using cmd As New SqliteCommand(sql, con)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>A source of park records with a system table beside it.</summary>
    Public Function ParksDatabase() As String
        Return SourceDatabase("CREATE TABLE Parks (PARK_ID LONG, NAME VARCHAR(50), TOWN VARCHAR(50), X DOUBLE, Y DOUBLE)",
                              "INSERT INTO Parks VALUES (7, 'ROUNDHAY PARK', 'LEEDS', 433000.5, 437000.5)",
                              "INSERT INTO Parks VALUES (8, 'HYDE PARK', 'LONDON', 527500, 180500)",
                              "INSERT INTO Parks VALUES (NULL, 'NO KEY PARK', 'YORK', 1, 1)",
                              "CREATE TABLE MSysObjects (Id LONG, Name VARCHAR(50))")
    End Function

End Module
