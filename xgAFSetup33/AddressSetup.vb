' Provides the startup routine and the helpers used by the address finder setup forms. Main checks
' the licence and reads the INI file into module globals such as gvStreetTypeList and
' gvDataBaseName, calls setDBConnection, then shows setupFrm modally. The helpers fill combo boxes
' with table and field names through DAO, and load, save or delete rows of a definitions table
' through the shared OleDb connection dbCon, moving values to and from the controls of
' customConfFrm. CreateAddressIndex rebuilds a word lookup table and display text for every
' address record using both DAO and dbCon. MakeMapPoints exports a query to a dBase file and
' drives a late-bound automation object to build points from it.
Imports OleDb
Imports valdeRio.AFFunctions
Imports valdeRio.LicFunctions
Imports valdeRio.INIFunctions

Module AddressSetup

    ''' <summary>
    ''' Database path read from Setup/DatabaseName in the INI file; Main passes it to
    ''' setDBConnection, and CreateAddressIndex opens it directly with DAO and passes it to
    ''' compactDatabase.
    ''' </summary>
    Public gvDataBaseName As String
    ''' <summary>
    ''' Raw INI value, kept only so that Main can derive gvDebug from it.
    ''' </summary>
    Private intDebug As Integer
    Public gvDebug As Boolean

    ''' <summary>
    ''' After Main runs, every entry is wrapped in '#' marks, so CreateAddressIndex can test a whole
    ''' word with IndexOf("#" &amp; word &amp; "#") without matching part of a longer entry.
    ''' </summary>
    Public gvStreetTypeList As String

    Public gvLogStatusList As String
    Public gvStateList As String

    Public gvABFormat As String

    ''' <summary>
    ''' Both forms are created once and shared. GetCustomDBDefn and SaveCustomDBDefn read and write
    ''' the controls of this customConfFrm instance, so it must be the instance the user sees.
    ''' </summary>
    Public setupFrm As New frmSetup
    Public customConfFrm As New frmCustomConf

    ''' <summary>
    ''' Set at the start of CreateAddressIndex; a value of zero or less makes that routine show "No
    ''' data to index" and do nothing else.
    ''' </summary>
    Public intDBRecords As Int64

    ''' <summary>
    ''' The INI file is looked for next to the executable, not in the working folder.
    ''' </summary>
    Public strINIFileLoc As String


    Public Const strCustomDBDefnTableName As String = "CustomDBsDefinition"
    ''' <summary>
    ''' Used in two ways: as the column name written in SaveCustomDBDefn, and as the field name read
    ''' from each AddressPoint record in CreateAddressIndex.
    ''' </summary>
    Public Const strCDBDDataType As String = "DataType"
    Public Const strADDRESSDataType As String = "ADDRESS"

    Public strTempFolder As String

    '//////////////////////////////////////////////////////////////////////////////////
    'SUB Main
    '  Startup code
    '//////////////////////////////////////////////////////////////////////////////////
    Sub Main()

        Dim cmdArgs As String()
        Dim blnOnlyRegister As Boolean = False
        Dim blnSuccess As Boolean

        ' GetCommandLineArgs puts the executable path at index 0, so a length of 2 means exactly
        ' one argument was passed.
        cmdArgs = Environment.GetCommandLineArgs()

        If cmdArgs.Length = 2 Then
            ' The comparison is case-sensitive, so only the lower-case word "register" selects
            ' registration-only mode.
            If cmdArgs(1) = "register" Then
                blnOnlyRegister = True
            End If
        End If

        ' In registration-only mode Main stops after checkLicence whatever it returns; otherwise
        ' it stops only when the check fails. In both cases the INI file is never read.
        blnSuccess = checkLicence(blnOnlyRegister)
        If blnOnlyRegister Or Not blnSuccess Then
            Exit Sub
        End If

        ' If this file does not exist, the If below is skipped and Main ends without showing any
        ' form or message.
        strINIFileLoc = My.Application.Info.DirectoryPath + "\XG_ADD.INI"

        'Make sure that the INI file exists
        If My.Computer.FileSystem.FileExists(strINIFileLoc) Then
            'Set inifile location
            setSysINILocation(strINIFileLoc)

            'Compulsory initialisation 
            gvStreetTypeList = GetPrivateINIString("Setup", "StreetTypeList", "SYS")
            ' Both ';' and ',' are accepted as separators and turned into '#'. Example:
            ' "Road;Street,Lane" becomes "Road#Street#Lane", and the two checks below make it
            ' "#Road#Street#Lane#".
            gvStreetTypeList = gvStreetTypeList.Replace(";", "#")
            gvStreetTypeList = gvStreetTypeList.Replace(",", "#")
            ' A leading or trailing '#' is added only when missing, so a value that already has
            ' one does not get a doubled mark.
            If gvStreetTypeList.Substring(0, 1) <> "#" Then
                gvStreetTypeList = "#" + gvStreetTypeList
            End If
            If gvStreetTypeList.Substring(gvStreetTypeList.Length - 1, 1) <> "#" Then
                gvStreetTypeList &= "#"
            End If

            intDebug = GetPrivateINIInt("Setup", "Debug", "SYS")
            ' Any non-zero value turns debug on; for example, 2 gives True just like 1.
            If intDebug = 0 Then
                gvDebug = False
            Else
                gvDebug = True
            End If

            gvDataBaseName = GetPrivateINIString("Setup", "DatabaseName", "SYS")
            ' This runs before the modal dialog, so every helper the form calls later that uses
            ' dbCon runs after it.
            Dim blnSuccess1 As Boolean = setDBConnection(gvDataBaseName, "")

            ' ShowDialog blocks until setupFrm closes; Main then returns and the application ends.
            setupFrm.ShowDialog()

        End If

    End Sub

    '//////////////////////////////////////////////////////////////////////////////////
    'FUNCTION FindFileNames
    '  Searches on a given location and in a set of filenames
    '//////////////////////////////////////////////////////////////////////////////////
    Function FindFileNames(ByVal strDataFileNames() As String, ByVal strChosenDir As String, Optional ByVal blnInclSubDirs As Boolean = False) As DataTable

        ' Builds a two-column table (FileName, FolderPath), one row per file. It works in one of
        ' two modes, and only the first entry of strDataFileNames decides which.
        Dim intNoOfDataFiles As Int32 = strDataFileNames.Count
        Dim strDataFileName As String = strDataFileNames(0)
        Dim dt As New DataTable
        Dim dr As DataRow
        Dim dirInfo As IO.DirectoryInfo
        Dim opFiles As IO.FileInfo
        Dim arrFileInfo As IO.FileInfo()
        dt.Columns.Add("FileName", Type.GetType("System.String"))
        dt.Columns.Add("FolderPath", Type.GetType("System.String"))
        ' If the first name contains "*.", it is used as a search pattern inside strChosenDir (for
        ' example "*.mdb"), and the other entries are ignored. Otherwise every entry is taken as a
        ' file path, and strChosenDir and blnInclSubDirs are not used.
        If countOccurrence(strDataFileName, "*.") > 0 Then
            dirInfo = New IO.DirectoryInfo(strChosenDir)
            ' With AllDirectories the search goes into every subfolder, so the FolderPath of each
            ' row is the file's own folder, not strChosenDir.
            If blnInclSubDirs Then
                arrFileInfo = dirInfo.GetFiles(strDataFileName, IO.SearchOption.AllDirectories)
            Else
                arrFileInfo = dirInfo.GetFiles(strDataFileName)
            End If
            For Each opFiles In arrFileInfo
                dr = dt.NewRow
                dr(0) = opFiles.Name
                dr(1) = opFiles.DirectoryName
                dt.Rows.Add(dr)
            Next
        Else
            For Each strDataFileName In strDataFileNames
                ' FileInfo does not require the file to exist, so a path to a missing file still
                ' gives a row. Example: "data\b.mdb" gives FileName "b.mdb" and the full folder
                ' resolved from the current directory.
                opFiles = New IO.FileInfo(strDataFileName)
                dr = dt.NewRow
                dr(0) = opFiles.Name
                dr(1) = opFiles.DirectoryName
                dt.Rows.Add(dr)
            Next
        End If
        ' Marks all rows as Unchanged, so the returned table carries no pending additions.
        dt.AcceptChanges()
        Return dt

    End Function

    '//////////////////////////////////////////////////////////////////////////////////
    'SUB ListTables
    '  Lists the tables in the current database
    '//////////////////////////////////////////////////////////////////////////////////
    Sub ListTables(ByVal strDBName As String, ByVal cboName As ComboBox)

        ' A new DAO engine is created on every call, and the file is opened in its first
        ' workspace, separately from dbCon.
        Dim dbConn As DAO.DBEngine = New DAO.DBEngineClass
        Dim dbSource As DAO.Database
        ' The list is cleared before the name check, so an empty database name leaves the combo
        ' empty.
        cboName.Items.Clear()
        If strDBName <> "" Then
            Try
                dbSource = dbConn.Workspaces(0).OpenDatabase(strDBName)
                For i = 0 To dbSource.TableDefs.Count - 1
                    ' Names longer than four characters are dropped when they start with "MSYS" in
                    ' any case (for example "MSysObjects"). Names of four characters or fewer,
                    ' including "MSYS" itself, are always added.
                    If dbSource.TableDefs(i).Name.Length > 4 Then
                        If dbSource.TableDefs(i).Name.Substring(0, 4).ToUpper <> "MSYS" Then
                            cboName.Items.Add(dbSource.TableDefs(i).Name)
                        End If
                    Else
                        cboName.Items.Add(dbSource.TableDefs(i).Name)
                    End If
                Next
                dbSource.Close()
            Catch eErr As Exception
                ' Close is wrapped because dbSource is not set when OpenDatabase itself failed.
                Try
                    dbSource.Close()
                Catch e2Err As Exception
                End Try
                showError(eErr.GetHashCode & " - " & eErr.Message)
            End Try
        End If

    End Sub

    '//////////////////////////////////////////////////////////////////////////////////
    'FUNCTION ListFields
    '  Lists the fields in the selected table
    '//////////////////////////////////////////////////////////////////////////////////
    Function ListFields(ByVal strDBName As String, ByVal strTableName As String, ByVal cboName As ComboBox, ByVal strType As String, ByVal blnOK As Boolean) As Boolean

        ' Returns True only when the named table was opened and its fields were listed. When blnOK
        ' is False or the database name is blank, nothing is touched and False is returned.
        Dim dbConn As DAO.DBEngine = New DAO.DBEngineClass
        Dim dbSource As DAO.Database
        Dim tbSource As DAO.TableDef
        Dim flSource As DAO.Field
        Dim intFieldType As Integer
        ListFields = False

        If blnOK Then
            ' Maps the filter letter to an internal selector: "N" lists numeric fields only, "T"
            ' lists Char and Text fields only, and "A" or any other letter lists all fields. The
            ' values 0, 4 and 10 are used only inside this method.
            Select Case strType.Trim.ToUpper
                Case "A"
                    intFieldType = 0
                Case "N"
                    intFieldType = 4
                Case "T"
                    intFieldType = 10
                Case Else
                    intFieldType = 0
            End Select

            If strDBName.Trim <> "" Then
                Try
                    dbSource = dbConn.Workspaces(0).OpenDatabase(strDBName)
                    tbSource = dbSource.TableDefs(strTableName)
                    ' The combo is cleared only after the database and table were found, so if the
                    ' open or the table lookup fails, the previous list stays.
                    cboName.Items.Clear()
                    For Each flSource In tbSource.Fields
                        Select Case intFieldType
                            Case 0
                                cboName.Items.Add(flSource.Name)
                            Case 4
                                ' Only these eight DAO numeric types count as numeric; a field of
                                ' any other type is left out by the "N" filter.
                                If flSource.Type = DAO.DataTypeEnum.dbLong Or flSource.Type = DAO.DataTypeEnum.dbDecimal Or flSource.Type = DAO.DataTypeEnum.dbDouble Or flSource.Type = DAO.DataTypeEnum.dbInteger Or flSource.Type = DAO.DataTypeEnum.dbNumeric Or flSource.Type = DAO.DataTypeEnum.dbSingle Or flSource.Type = DAO.DataTypeEnum.dbBigInt Or flSource.Type = DAO.DataTypeEnum.dbFloat Then
                                    cboName.Items.Add(flSource.Name)
                                End If
                            Case 10
                                If flSource.Type = DAO.DataTypeEnum.dbChar Or flSource.Type = DAO.DataTypeEnum.dbText Then
                                    cboName.Items.Add(flSource.Name)
                                End If
                        End Select
                    Next
                    dbSource.Close()
                    ListFields = True
                Catch eErr As Exception
                    Try
                        dbSource.Close()
                    Catch e2Err As Exception
                    End Try
                    showError(eErr.GetHashCode & " - " & eErr.Message)
                End Try
            End If
        End If

    End Function

    '//////////////////////////////////////////////////////////////////////////////////
    'SUB GetCustomDBDefn
    '  Retreives the custom data bases definitions
    '//////////////////////////////////////////////////////////////////////////////////
    Sub GetCustomDBDefn(ByVal strDataType As String, ByVal strCDBTableName As String, ByVal strDTFieldName As String)

        Dim sql As String
        Dim cmdDefinitions As OleDbCommand
        Dim dtDefns As New DataTable
        Dim drDefns As DataRow
        Dim dr As OleDbDataReader

        ' OleDb binds '?' parameters by position, so the name given to AddWithValue is not used
        ' for matching. Only the data type value is a parameter; the table and column names are
        ' joined into the SQL text.
        sql = "Select * from " & strCDBTableName & " where " & strDTFieldName.Trim & " = ?"
        cmdDefinitions = New OleDbCommand(sql, dbCon)
        cmdDefinitions.Parameters.AddWithValue("?", strDataType.Trim)

        Try
            ' The connection is opened here and closed on every path: after loading, when no row
            ' is found, or in the Catch.
            dbCon.Open()

            dr = cmdDefinitions.ExecuteReader()
            ' Only the first matching row is used; any further rows with the same data type are
            ' ignored.
            If dr.HasRows Then
                dtDefns.Load(dr)
                drDefns = dtDefns.Rows(0)
                dr.Close()
                ' The connection is closed before the controls are filled, because the rest of the
                ' work reads only from the loaded DataTable.
                dbCon.Close()

                ' Each column follows the same pattern: a Null clears the control, and any other
                ' value is trimmed and shown.
                If drDefns.Item("DataText") Is DBNull.Value Then
                    customConfFrm.CDBDescription.Text = ""
                Else
                    customConfFrm.CDBDescription.Text = drDefns.Item("DataText").ToString.Trim
                End If

                If drDefns.Item("DataBaseLocation") Is DBNull.Value Then
                    customConfFrm.CDBLocation.Text = ""
                Else
                    customConfFrm.CDBLocation.Text = drDefns.Item("DataBaseLocation").ToString.Trim
                End If

                If drDefns.Item("WebGeneralURL") Is DBNull.Value Then
                    customConfFrm.WebURL.Text = ""
                Else
                    customConfFrm.WebURL.Text = drDefns.Item("WebGeneralURL").ToString.Trim
                End If

                If drDefns.Item("TableName") Is DBNull.Value Then
                    customConfFrm.cboTableName.Text = ""
                Else
                    ' The stored table name is matched against the items already in cboTableName,
                    ' so that list must be filled first (for example by ListTables). If the name
                    ' is not found, IndexOf returns -1 and the selection is cleared.
                    customConfFrm.cboTableName.SelectedIndex = customConfFrm.cboTableName.Items.IndexOf(drDefns.Item("TableName").ToString.Trim)
                End If

                If drDefns.Item("SearchField1") Is DBNull.Value Then
                    customConfFrm.cboField1.Text = ""
                Else
                    customConfFrm.cboField1.Text = drDefns.Item("SearchField1").ToString.Trim
                End If

                If drDefns.Item("SearchField2") Is DBNull.Value Then
                    customConfFrm.cboField2.Text = ""
                Else
                    customConfFrm.cboField2.Text = drDefns.Item("SearchField2").ToString.Trim
                End If

                If drDefns.Item("SearchField3") Is DBNull.Value Then
                    customConfFrm.cboField3.Text = ""
                Else
                    customConfFrm.cboField3.Text = drDefns.Item("SearchField3").ToString.Trim
                End If

                If drDefns.Item("SearchField4") Is DBNull.Value Then
                    customConfFrm.cboField4.Text = ""
                Else
                    customConfFrm.cboField4.Text = drDefns.Item("SearchField4").ToString.Trim
                End If

                If drDefns.Item("SearchField5") Is DBNull.Value Then
                    customConfFrm.cboField5.Text = ""
                Else
                    customConfFrm.cboField5.Text = drDefns.Item("SearchField5").ToString.Trim
                End If

                If drDefns.Item("SearchField6") Is DBNull.Value Then
                    customConfFrm.cboField6.Text = ""
                Else
                    customConfFrm.cboField6.Text = drDefns.Item("SearchField6").ToString.Trim
                End If

                ' The key option takes the stored Boolean. It is enabled only when its matching
                ' search field has text, and it is never disabled here, so an earlier Enabled
                ' state stays. The same holds for KeyField2 to KeyField6.
                If drDefns.Item("KeyField1") Is DBNull.Value Then
                    customConfFrm.optK1.Checked = False
                Else
                    customConfFrm.optK1.Checked = drDefns.Item("KeyField1")
                    If customConfFrm.cboField1.Text <> "" Then
                        customConfFrm.optK1.Enabled = True
                    End If
                End If
                If drDefns.Item("KeyField2") Is DBNull.Value Then
                    customConfFrm.optK2.Checked = False
                Else
                    customConfFrm.optK2.Checked = drDefns.Item("KeyField2")
                    If customConfFrm.cboField2.Text <> "" Then
                        customConfFrm.optK2.Enabled = True
                    End If
                End If
                If drDefns.Item("KeyField3") Is DBNull.Value Then
                    customConfFrm.optK3.Checked = False
                Else
                    customConfFrm.optK3.Checked = drDefns.Item("KeyField3")
                    If customConfFrm.cboField3.Text <> "" Then
                        customConfFrm.optK3.Enabled = True
                    End If
                End If
                If drDefns.Item("KeyField4") Is DBNull.Value Then
                    customConfFrm.optK4.Checked = False
                Else
                    customConfFrm.optK4.Checked = drDefns.Item("KeyField4")
                    If customConfFrm.cboField4.Text <> "" Then
                        customConfFrm.optK4.Enabled = True
                    End If
                End If
                If drDefns.Item("KeyField5") Is DBNull.Value Then
                    customConfFrm.optK5.Checked = False
                Else
                    customConfFrm.optK5.Checked = drDefns.Item("KeyField5")
                    If customConfFrm.cboField5.Text <> "" Then
                        customConfFrm.optK5.Enabled = True
                    End If
                End If
                If drDefns.Item("KeyField6") Is DBNull.Value Then
                    customConfFrm.optK6.Checked = False
                Else
                    customConfFrm.optK6.Checked = drDefns.Item("KeyField6")
                    If customConfFrm.cboField6.Text <> "" Then
                        customConfFrm.optK6.Enabled = True
                    End If
                End If

                ' The spatial columns are assigned as they are, without the Trim applied to the
                ' search fields.
                If drDefns.Item("SpatialField1") Is DBNull.Value Then
                    customConfFrm.cboPEasting.Text = ""
                Else
                    customConfFrm.cboPEasting.Text = drDefns.Item("SpatialField1")
                End If
                If drDefns.Item("SpatialField2") Is DBNull.Value Then
                    customConfFrm.cboPNorthing.Text = ""
                Else
                    customConfFrm.cboPNorthing.Text = drDefns.Item("SpatialField2")
                End If
                If drDefns.Item("SpatialField3") Is DBNull.Value Then
                    customConfFrm.cboTLEasting.Text = ""
                Else
                    customConfFrm.cboTLEasting.Text = drDefns.Item("SpatialField3")
                End If
                If drDefns.Item("SpatialField4") Is DBNull.Value Then
                    customConfFrm.cboTLNorthing.Text = ""
                Else
                    customConfFrm.cboTLNorthing.Text = drDefns.Item("SpatialField4")
                End If
                If drDefns.Item("SpatialField5") Is DBNull.Value Then
                    customConfFrm.cboBREasting.Text = ""
                Else
                    customConfFrm.cboBREasting.Text = drDefns.Item("SpatialField5")
                End If
                If drDefns.Item("SpatialField6") Is DBNull.Value Then
                    customConfFrm.cboBRNorthing.Text = ""
                Else
                    customConfFrm.cboBRNorthing.Text = drDefns.Item("SpatialField6")
                End If

                ' The codes P, E and B select the point, envelope or both option. Any other code,
                ' including the "N" that SaveCustomDBDefn writes by default, or a Null, selects
                ' optNone.
                If Not drDefns.Item("FeatureType") Is DBNull.Value Then
                    Select Case drDefns.Item("FeatureType").ToString.ToUpper
                        Case "P"
                            customConfFrm.optPoint.Checked = True
                        Case "E"
                            customConfFrm.optEnvelope.Checked = True
                        Case "B"
                            customConfFrm.optBoth.Checked = True
                        Case Else
                            customConfFrm.optNone.Checked = True
                    End Select
                Else
                    customConfFrm.optNone.Checked = True
                End If
            Else
                dr.Close()
                dbCon.Close()
            End If
            dtDefns.Reset()

        Catch eErr As Exception
            ' Errors here are not shown to the user; the connection is closed only if it is still
            ' open.
            If dbCon.State = ConnectionState.Open Then
                dbCon.Close()
            End If
        End Try

    End Sub

    '//////////////////////////////////////////////////////////////////////////////////
    'SUB SaveCustomDBDefn
    '  Saves the custom data bases definitions
    '//////////////////////////////////////////////////////////////////////////////////
    Sub SaveCustomDBDefn(ByVal strDataType As String, ByVal strCDBTableName As String, ByVal strDTFieldName As String)

        Dim sql As String
        Dim cmdDefinitions As OleDbCommand
        Dim cmdBuilder As OleDbCommandBuilder
        Dim dsDefns As New DataTable
        Dim drDefns As DataRow
        Dim daDefns As OleDbDataAdapter

        ' This same query becomes the adapter's SelectCommand, and OleDbCommandBuilder derives the
        ' insert, update and delete commands from it. That needs the selected table to expose a
        ' key.
        sql = "Select * from " & strCDBTableName & " where " & strDTFieldName.Trim & " = ?"
        cmdDefinitions = New OleDbCommand(sql, dbCon)
        cmdDefinitions.Parameters.AddWithValue("?", strDataType.Trim)

        daDefns = New OleDbDataAdapter(cmdDefinitions) 'For updating the table with multiple records
        cmdBuilder = New OleDbCommandBuilder(daDefns)
        ' These builder calls are outside the Try, so an exception from them reaches the caller.
        daDefns.InsertCommand = cmdBuilder.GetInsertCommand
        daDefns.UpdateCommand = cmdBuilder.GetUpdateCommand
        daDefns.DeleteCommand = cmdBuilder.GetDeleteCommand
        Try
            dbCon.Open()

            daDefns.Fill(dsDefns)

            ' When a row with this data type exists, the user must confirm. Answering No jumps to
            ' EndProc, which clears the table and closes the connection without saving anything.
            If dsDefns.Rows.Count > 0 Then
                If MessageBox.Show("The Data Type " & strDataType & " already exists. Do you want overwrite?", "Data Type Overwrite Confirmation", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                    GoTo EndProc
                End If
                ' The existing row is edited in place, so Update sends an UPDATE. A new row stays
                ' Detached until it is added below, and it is then sent as an INSERT.
                drDefns = dsDefns.Rows(0)
            Else
                drDefns = dsDefns.NewRow
            End If

            drDefns.Item(strCDBDDataType) = strDataType

            ' Empty text is stored as Null for the optional columns. DataBaseLocation and
            ' TableName are always written as text, even when empty.
            If customConfFrm.CDBDescription.Text <> "" Then
                drDefns.Item("DataText") = customConfFrm.CDBDescription.Text
            Else
                drDefns.Item("DataText") = DBNull.Value
            End If

            drDefns.Item("DataBaseLocation") = customConfFrm.CDBLocation.Text

            If customConfFrm.WebURL.Text <> "" Then
                drDefns.Item("WebGeneralURL") = customConfFrm.WebURL.Text
            Else
                drDefns.Item("WebGeneralURL") = DBNull.Value
            End If

            drDefns.Item("TableName") = customConfFrm.cboTableName.Text

            If customConfFrm.cboField1.Text <> "" Then
                drDefns.Item("SearchField1") = customConfFrm.cboField1.Text
            Else
                drDefns.Item("SearchField1") = DBNull.Value
            End If
            If customConfFrm.cboField2.Text <> "" Then
                drDefns.Item("SearchField2") = customConfFrm.cboField2.Text
            Else
                drDefns.Item("SearchField2") = DBNull.Value
            End If
            If customConfFrm.cboField3.Text <> "" Then
                drDefns.Item("SearchField3") = customConfFrm.cboField3.Text
            Else
                drDefns.Item("SearchField3") = DBNull.Value
            End If
            If customConfFrm.cboField4.Text <> "" Then
                drDefns.Item("SearchField4") = customConfFrm.cboField4.Text
            Else
                drDefns.Item("SearchField4") = DBNull.Value
            End If
            If customConfFrm.cboField5.Text <> "" Then
                drDefns.Item("SearchField5") = customConfFrm.cboField5.Text
            Else
                drDefns.Item("SearchField5") = DBNull.Value
            End If
            If customConfFrm.cboField6.Text <> "" Then
                drDefns.Item("SearchField6") = customConfFrm.cboField6.Text
            Else
                drDefns.Item("SearchField6") = DBNull.Value
            End If

            ' The key flags are always written as Booleans, never as Null.
            drDefns.Item("KeyField1") = customConfFrm.optK1.Checked
            drDefns.Item("KeyField2") = customConfFrm.optK2.Checked
            drDefns.Item("KeyField3") = customConfFrm.optK3.Checked
            drDefns.Item("KeyField4") = customConfFrm.optK4.Checked
            drDefns.Item("KeyField5") = customConfFrm.optK5.Checked
            drDefns.Item("KeyField6") = customConfFrm.optK6.Checked

            If customConfFrm.cboPEasting.Text <> "" Then
                drDefns.Item("SpatialField1") = customConfFrm.cboPEasting.Text
            Else
                drDefns.Item("SpatialField1") = DBNull.Value
            End If
            If customConfFrm.cboPNorthing.Text <> "" Then
                drDefns.Item("SpatialField2") = customConfFrm.cboPNorthing.Text
            Else
                drDefns.Item("SpatialField2") = DBNull.Value
            End If
            If customConfFrm.cboTLEasting.Text <> "" Then
                drDefns.Item("SpatialField3") = customConfFrm.cboTLEasting.Text
            Else
                drDefns.Item("SpatialField3") = DBNull.Value
            End If
            If customConfFrm.cboTLNorthing.Text <> "" Then
                drDefns.Item("SpatialField4") = customConfFrm.cboTLNorthing.Text
            Else
                drDefns.Item("SpatialField4") = DBNull.Value
            End If
            If customConfFrm.cboBREasting.Text <> "" Then
                drDefns.Item("SpatialField5") = customConfFrm.cboBREasting.Text
            Else
                drDefns.Item("SpatialField5") = DBNull.Value
            End If
            If customConfFrm.cboBRNorthing.Text <> "" Then
                drDefns.Item("SpatialField6") = customConfFrm.cboBRNorthing.Text
            Else
                drDefns.Item("SpatialField6") = DBNull.Value
            End If
            ' Starts at "N", and each checked option then overrides it. If several were checked,
            ' the last test wins ("B"). The column lookup in a DataTable falls back to a
            ' case-insensitive match, so "Featuretype" finds the FeatureType column.
            drDefns.Item("Featuretype") = "N"
            If customConfFrm.optPoint.Checked = True Then
                drDefns.Item("Featuretype") = "P"
            End If
            If customConfFrm.optEnvelope.Checked = True Then
                drDefns.Item("Featuretype") = "E"
            End If
            If customConfFrm.optBoth.Checked = True Then
                drDefns.Item("Featuretype") = "B"
            End If

            ' Only the newly created row is Detached; the fetched row is already in the table.
            If drDefns.RowState = DataRowState.Detached Then
                dsDefns.Rows.Add(drDefns)
            End If

            ' Sends the single row through the builder commands: an INSERT for a new definition,
            ' an UPDATE for an overwritten one.
            daDefns.Update(dsDefns)
' Both the saved path and the declined-overwrite path arrive here to release the table and the
' connection.
EndProc:
            dsDefns.Reset()
            dbCon.Close()

        Catch eErr As Exception
            ' The error is shown; the connection is only closed if it is still open.
            If dbCon.State = ConnectionState.Open Then
                dbCon.Close()
            End If
            showError(eErr.GetHashCode & " - " & eErr.Message)
        End Try
    End Sub

    '//////////////////////////////////////////////////////////////////////////////////
    'SUB DeleteCustomDBDefn
    '  Deletes the custom data bases definitions
    '//////////////////////////////////////////////////////////////////////////////////
    Sub DeleteCustomDBDefn(ByVal strDataType As String, ByVal strCDBTableName As String, ByVal strDTFieldName As String)

        Dim cmdDelete As OleDbCommand
        Dim sql As String

        ' The command is built before the prompt but runs only on Yes. It removes every row whose
        ' data type matches the trimmed value.
        sql = "Delete * from " & strCDBTableName & " where " & strDTFieldName.Trim & " = ?"
        cmdDelete = New OleDbCommand(sql, dbCon)
        cmdDelete.Parameters.AddWithValue("?", strDataType.Trim)
        ' The prompt shows the trimmed data type, which is the same value used as the parameter.
        If MessageBox.Show("Are you sure you want to permanently delete Data Type " & strDataType.Trim & "?", "Data Type Deletion Confirmation", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            Try
                dbCon.Open()
                cmdDelete.ExecuteNonQuery()
                dbCon.Close()
            Catch eErr As Exception
                ' A failure is not reported to the user; the connection is just closed if it is
                ' open.
                If dbCon.State = ConnectionState.Open Then
                    dbCon.Close()
                End If
            End Try
        End If

    End Sub

    '//////////////////////////////////////////////////////////////////////////////////
    'FUNCTION GetFirstItemInList
    '  Function to check if the text typed in is unique and matches
    '  an item in the list. If it matches the first item in the list
    '  is selected
    '//////////////////////////////////////////////////////////////////////////////////
    Function GetFirstItemInList(cboName As ComboBox) As String

        ' Selects the first item whose start matches the typed text, ignoring case and the item's
        ' surrounding spaces. It always returns the typed text unchanged. Example: text "ro" with
        ' items "Main", "Road", "Rose" selects index 1.
        Dim x As Int32
        Dim strText As String
        Dim intLen As Int32, intLimit As Int32

        strText = cboName.Text

        ' Blank or all-space text is returned at once, and the selection is not changed.
        If strText.Trim = "" Then Return strText

        intLen = strText.Length
        intLimit = cboName.Items.Count

        For x = 0 To intLimit - 1
            ' Items shorter than the typed text are skipped, which also keeps Substring within
            ' range.
            If intLen <= cboName.Items(x).ToString.Trim.Length Then
                If strText.Trim.ToUpper = cboName.Items(x).ToString.Trim.ToUpper.Substring(0, intLen) Then
                    cboName.SelectedIndex = x
                    ' The search stops at the first match; if nothing matches, the current
                    ' selection stays as it was.
                    Exit For
                End If
            End If
        Next

        Return strText
    End Function

    '//////////////////////////////////////////////////////////////////////////////////
    'SUB CreateAddressIndex
    '  Sub to create the index table for searching
    '//////////////////////////////////////////////////////////////////////////////////
    Sub CreateAddressIndex()

        Dim strFullAddress As String
        Dim cmdUpdate As OleDbCommand
        Dim dbConn As DAO.DBEngine = New DAO.DBEngineClass
        Dim dbSource As DAO.Database
        Dim dtAddressFields As New DataTable
        Dim strDBField As String
        Dim strLine As String, strStreet As String, strStreetType As String
        Dim intLength As Int32, i As Int32, z As Int32
        Dim intDivider As Long
        Dim tbSource As DAO.TableDef
        Dim tbIndex As DAO.TableDef
        Dim rsAddressPoint As DAO.Recordset
        Dim rsAddressLUT As DAO.Recordset
        Dim idxText As DAO.Index
        Dim intSize As Int32, intTextSize As Int32, intIndSize As Int32
        Dim strMsg As String, strFieldText As String, strCleanUpText As String
        Dim lngCurrentRecord As Long
        Dim j As Int32

        ' The wait cursor set here is cleared at xExit. The routine ends early with Exit Sub in
        ' some places, and those paths skip xExit.
        setupFrm.UseWaitCursor = True
        setupFrm.Focus()
        ' countDBRecords is called with empty arguments and False; only a positive count leads to
        ' indexing.
        intDBRecords = countDBRecords("", "", False)
        If intDBRecords > 0 Then
            strMsg = deleteFromTable("AddressPointLUT", "", "DISTINCTROW")
            ' Any result other than "Success" is split at its first hyphen. The text before it and
            ' the text after it are passed as separate arguments to XG_Error, and the routine
            ' ends. Example: "12-Locked" gives "12" and "Locked".
            If strMsg <> "Success" Then
                XG_Error(gvDebug, strMsg.Substring(0, strMsg.IndexOf("-")), strMsg.Substring(strMsg.IndexOf("-") + 1), My.Application.Info.ProductName, "CreateAddressIndex", "")
                Exit Sub
            End If

            'Compacts the database
            compactDatabase(gvDataBaseName, My.Application.Info.DirectoryPath & "\XG_Add_TMP")

            dbSource = dbConn.Workspaces(0).OpenDatabase(gvDataBaseName)
            tbSource = dbSource.TableDefs("AddressPointLUT")

            ' The size of the lookup Text column; any word longer than this is cut to this length
            ' before it is stored.
            intTextSize = tbSource.Fields("Text").Size

            ' The Text index is dropped before the bulk inserts and rebuilt after the loop. An
            ' error from a missing index is ignored.
            Try
                tbSource.Indexes.Delete("Text")
            Catch eErr As Exception
            End Try

            tbIndex = dbSource.TableDefs("AddressPoint")
            ' The sizes of AllFields and Display limit the two joined strings written to each
            ' record.
            intSize = tbIndex.Fields("AllFields").Size 'Expand if field size is different for each record.
            intIndSize = tbIndex.Fields("Display").Size

            ' All three deletes share one Try, so if one fails, the deletes after it are not
            ' attempted.
            Try
                tbIndex.Indexes.Delete("PostCode")
                tbIndex.Indexes.Delete("StreetNameInd")
                tbIndex.Indexes.Delete("StreetTypeInd")
            Catch eErr As Exception
            End Try

            Try
                ' Only fields flagged Index = Yes are processed. If there are none, or the query
                ' fails, the routine closes what it opened and ends without indexing.
                cmdUpdate = New OleDbCommand("Select * From AddressFieldsToIndex Where Index = Yes", dbCon)
                dbCon.Open()
                Dim dr As OleDbDataReader = cmdUpdate.ExecuteReader()
                If dr.HasRows Then
                    dtAddressFields.Load(dr)
                    ' A pseudo-row is inserted at position 0 so that the data type field is
                    ' processed first for every record. Its values are set by column position, so
                    ' they depend on the column order of AddressFieldsToIndex.
                    Dim drNew As DataRow = dtAddressFields.NewRow
                    drNew(0) = "DATATYPE"
                    drNew(1) = strCDBDDataType
                    drNew(2) = True
                    drNew(3) = True
                    drNew(4) = False
                    drNew(5) = ""
                    dtAddressFields.Rows.InsertAt(drNew, 0)
                Else
                    dr.Close()
                    dbCon.Close()
                    GoTo xExit
                End If
                dr.Close()
                dbCon.Close()
            Catch eErr As Exception
                showError(eErr.GetHashCode & " - " & eErr.Message)
                GoTo xExit
            End Try
            z = dtAddressFields.Rows.Count

            Try
                ' Both recordsets are opened on the DAO database. If either fails, the database is
                ' closed and the routine ends.
                rsAddressPoint = dbSource.OpenRecordset("AddressPoint")
                rsAddressLUT = dbSource.OpenRecordset("AddressPointLUT")
            Catch eErr As Exception
                Try
                    dbSource.Close()
                Catch e2Err As Exception
                End Try
                showError(eErr.GetHashCode & " - " & eErr.Message)
                Exit Sub
            End Try

            ' The progress bar is stepped about once per 1% of records. Example: 25,000 records
            ' gives CLng(250) + 1 = 251, so one step every 251 records, about 99 steps out of 100.
            intDivider = CLng(rsAddressPoint.RecordCount / 100) + 1
            setupFrm.statusText.Text = "Creating index table ..."
            enableProgBar(100)

            lngCurrentRecord = 0
            rsAddressPoint.MoveFirst()
            Do While Not rsAddressPoint.EOF

                lngCurrentRecord += 1
                strFullAddress = ""
                strLine = ""
                strStreetType = ""
                strStreet = ""
                ' For each record, the configured fields are visited in table order, with the
                ' inserted data type row first.
                For i = 0 To dtAddressFields.Rows.Count - 1
                    ' A Null field value converts to an empty string, and the field is then
                    ' skipped completely.
                    strDBField = rsAddressPoint.Fields(dtAddressFields.Rows(i).Item("FieldName")).Value.ToString
                    'Clean up here
                    If strDBField <> "" Then
                        ' CR becomes a space and LF becomes ", ", so a multi-line value reads as
                        ' comma-joined text. strFieldText is captured at this point, before
                        ' punctuation is stripped, so AllFields and Display keep quotes, commas
                        ' and brackets while the lookup words do not.
                        strDBField = strDBField.Replace(Convert.ToChar(13), " ")
                        strDBField = strDBField.Replace(Convert.ToChar(10), ", ")
                        strFieldText = strDBField.Trim
                        strDBField = strDBField.Replace(Convert.ToChar(34), " ")
                        strDBField = strDBField.Replace("'", " ")
                        strDBField = strDBField.Replace(",", " ")
                        strDBField = strDBField.Replace("(", " ")
                        strDBField = strDBField.Replace(")", " ")
                        strDBField = strDBField.Trim
                        ' A field flagged OneWord has all its spaces removed, so its whole value
                        ' becomes a single lookup word. Example: "AB 12" becomes "AB12".
                        If dtAddressFields.Rows(i).Item("OneWord") Then
                            strDBField = strDBField.Replace(" ", "")
                        End If
                        ' A value of exactly "0" gives no lookup words and is also left out of
                        ' AllFields and Display below.
                        If strDBField <> "0" Then
                            ' Extract is called for positions 1 to (number of spaces + 1), with a
                            ' space as separator. Only non-empty results become lookup rows, each
                            ' tied to the record's Key.
                            intLength = countOccurrence(strDBField, " ") + 1
                            For j = 1 To intLength
                                strCleanUpText = Extract(strDBField, " ", j)
                                If strCleanUpText > "" Then
                                    rsAddressLUT.AddNew()
                                    rsAddressLUT.Fields("Key").Value = rsAddressPoint.Fields("Key").Value
                                    If strCleanUpText.Length > intTextSize Then
                                        rsAddressLUT.Fields("Text").Value = strCleanUpText.Substring(0, intTextSize)
                                    Else
                                        rsAddressLUT.Fields("Text").Value = strCleanUpText
                                    End If
                                    rsAddressLUT.Update(1, False)
                                End If
                            Next
                        End If

                        ' Every kept field adds its display text to AllFields, joined with ", ".
                        If strDBField <> "" And strDBField <> "0" Then
                            If strFullAddress = "" Then
                                strFullAddress = strFieldText
                            Else
                                strFullAddress &= ", " & strFieldText
                            End If
                            'Capture custom data type and put first.
                            If strDBField.ToUpper <> rsAddressPoint.Fields(strCDBDDataType).Value.ToString Then
                                If strLine = "" Then
                                    strLine = strFieldText
                                Else
                                    strLine &= ", " & strFieldText
                                End If
                            End If

                        End If
                        ' This applies only to a field named exactly "Street". Words are tested
                        ' from the last one back to the second, case-sensitively, against
                        ' gvStreetTypeList. The word before the first match becomes the street
                        ' name. Example: "12 High Street" with "#Street#" finds "Street" at
                        ' position 3, so the street name is "High".
                        If dtAddressFields.Rows(i).Item("FieldName").ToString = "Street" Then
                            intLength = countOccurrence(strDBField, " ")
                            If intLength > 0 Then
                                For j = intLength + 1 To 2 Step -1
                                    strStreetType = Extract(strDBField, " ", j)
                                    If strStreetType <> "" Then
                                        If gvStreetTypeList.IndexOf("#" & strStreetType & "#") <> -1 Then
                                            strStreet = Extract(strDBField, " ", j - 1)
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next

                ' Edit must come before the field writes; Update(1, False) then saves the record
                ' before MoveNext.
                rsAddressPoint.Edit()

                ' The text is cut to the column size. Example: with a size of 50, a 60-character
                ' string keeps its first 50 characters after trimming.
                If strFullAddress.Length > intSize Then strFullAddress = strFullAddress.Trim.Substring(0, intSize)
                rsAddressPoint.Fields("AllFields").Value = strFullAddress.Trim 'Extract any spaces at the start
                If strLine.Length > intIndSize Then strLine = strLine.Trim.Substring(0, intIndSize)
                rsAddressPoint.Fields("Display").Value = strLine.Trim
                ' The street columns are written only when a street type matched. Otherwise the
                ' values already in those columns are left as they were.
                If strStreet <> "" Then
                    rsAddressPoint.Fields("StreetNameInd").Value = strStreet
                    rsAddressPoint.Fields("StreetTypeInd").Value = strStreetType
                End If
                rsAddressPoint.Update(1, False)
                rsAddressPoint.MoveNext()
                If lngCurrentRecord Mod intDivider = 0 Then
                    setupFrm.progBar.PerformStep()
                    ' DoEvents runs only on progress steps, which lets the form repaint during
                    ' long runs.
                    Application.DoEvents()
                End If
            Loop
            ' Both recordsets are closed before the indexes are rebuilt on their tables.
            rsAddressPoint.Close()
            rsAddressLUT.Close()

            setupFrm.statusText.Text = "Updating index - Text..."
            disableProgBar()
            'Index tables
            idxText = tbSource.CreateIndex("Text")
            idxText.Fields = "Text"
            tbSource.Indexes.Append(idxText)

            setupFrm.statusText.Text = "Updating index - PostCode..."
            Application.DoEvents()
            idxText = tbIndex.CreateIndex("PostCode")
            idxText.Fields.Append(idxText.CreateField("PostCode"))
            ' IgnoreNulls leaves records whose value is Null out of each of these three indexes.
            idxText.IgnoreNulls = True
            tbIndex.Indexes.Append(idxText)

            setupFrm.statusText.Text = "Updating index - StreetNameInd..."
            Application.DoEvents()
            idxText = tbIndex.CreateIndex("StreetNameInd")
            idxText.IgnoreNulls = True
            idxText.Fields.Append(idxText.CreateField("StreetNameInd"))
            tbIndex.Indexes.Append(idxText)

            setupFrm.statusText.Text = "Updating index - StreetTypeInd..."
            Application.DoEvents()
            idxText = tbIndex.CreateIndex("StreetTypeInd")
            idxText.IgnoreNulls = True
            idxText.Fields.Append(idxText.CreateField("StreetTypeInd"))
            tbIndex.Indexes.Append(idxText)

            ' The DAO database is closed before the following queries run through dbCon.
            dbSource.Close()


            setupFrm.statusText.Text = "Clearing AddressTextFrequency..."
            Application.DoEvents()
            ' The result of this delete is not checked; the insert below runs regardless.
            strMsg = deleteFromTable("AddressTextFrequency", "", "")
            setupFrm.statusText.Text = "Calculating AddressTextFrequency..."
            Application.DoEvents()
            ' cmdUpdate, created earlier on dbCon, is reused. Each distinct lookup word gets one
            ' row holding the number of lookup rows that contain it. Example: a word found in 40
            ' lookup rows gives that word with 40.
            cmdUpdate.CommandText = "INSERT INTO AddressTextFrequency ( [Text], [Number] ) SELECT DISTINCTROW AddressPointLUT.Text, Count(AddressPointLUT.Key) AS CountOfKey From AddressPointLUT GROUP BY AddressPointLUT.Text ORDER BY AddressPointLUT.Text;"

            Try
                dbCon.Open()
                cmdUpdate.ExecuteNonQuery()
                dbCon.Close()
            Catch eErr As Exception
                showError(eErr.GetHashCode & " - " & eErr.Message)
                GoTo xExit
            End Try

            setupFrm.statusText.Text = "Checking Postcodes..."
            Application.DoEvents()
            ' Only the first space in each PostCode that contains one is removed. Example: "XY1
            ' 9ZZ" becomes "XY19ZZ", and "A B C" becomes "AB C".
            cmdUpdate.CommandText = "UPDATE DISTINCTROW AddressPoint SET AddressPoint.PostCode = Left([PostCode],InStr([PostCode],' ')-1) & Right([PostCode],Len([Postcode])-InStr([PostCode],' ')) WHERE ((AddressPoint.PostCode Like '* *'));"
            Try
                dbCon.Open()
                cmdUpdate.ExecuteNonQuery()
                dbCon.Close()
            Catch eErr As Exception
                showError(eErr.GetHashCode & " - " & eErr.Message)
                GoTo xExit
            End Try

            Application.DoEvents()
            setupFrm.statusText.Text = "Compacting database..."
            Application.DoEvents()
            ' The database is compacted a second time after all the queries, with the same
            ' temporary path.
            compactDatabase(gvDataBaseName, My.Application.Info.DirectoryPath & "\XG_Add_TMP")
        Else
            ' Reached when countDBRecords gave zero or less; the code then falls through to xExit.
            MessageBox.Show("No data to index.", "Address Finder Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

' Reached on success, after "No data to index", and by GoTo when a query fails or no field is
' flagged for indexing. The Close is wrapped because dbSource may already be closed or may never
' have been opened.
xExit:
        Try
            dbSource.Close()
        Catch eErr As Exception
        End Try

        If setupFrm.progBar.Visible Then disableProgBar()
        setupFrm.UseWaitCursor = False
        setupFrm.statusText.Text = ""
        Application.DoEvents()
        ' Clears the field list; it was filled only when at least one field was flagged for
        ' indexing.
        dtAddressFields.Reset()
    End Sub

    '//////////////////////////////////////////////////////////////////////////////////
    'SUB MakeMapPoints
    '  Sub to create the MapInfo Point table
    '//////////////////////////////////////////////////////////////////////////////////
    Sub MakeMapPoints(ByVal dlgSave As FileDialog)

        Dim mapInfoApp As Object
        Dim lngStart As Long
        Dim intPoint As Integer
        Dim cmdUpdate As OleDbCommand
        Dim strFolderPath As String, strFileName As String, strTab As String, strTableName As String
        Dim filInfo As IO.FileInfo

        ' Answering No exits before the automation object is created or the cursor is changed.
        If MessageBox.Show("This exports your address point data to a MapInfo map file and creates the points for each address.  In order to determine which fields are exported, edit the QryMakeMapTable query. To do this AddressFinder will first export the data to a DBF file which will then be used to create the MapInfo layer. This may take 30 minutes with 100,000 records. Do you wish to continue?", "Address Finder Setup", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Exit Sub

        'Load up MapInfo addin
        setupFrm.statusText.Text = "Initialising MapInfo module..."
        setupFrm.UseWaitCursor = True
        setupFrm.Focus()
        ' The object is late-bound by ProgID, so calls such as Do and version are resolved only at
        ' run time.
        mapInfoApp = CreateObject("MapInfo.Application")
        Application.DoEvents()
        lngStart = DateTime.Now.TimeOfDay.TotalSeconds
        ' Waits up to 90 seconds for MapInfo to report its version.
        Do Until lngStart + 90 < DateTime.Now.TimeOfDay.TotalSeconds Or mapInfoApp.version > 300
            Application.DoEvents()
        Loop
        setupFrm.UseWaitCursor = False
        setupFrm.statusText.Text = ""
        Application.DoEvents()

        dlgSave.DefaultExt = "dbf"
        dlgSave.Filter = "dBase files (*.dbf)|*.dbf|All Files (*.*)|*.*"
        dlgSave.Title = "MapInfo file to create"
        If dlgSave.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If dlgSave.FileName = "" Then Exit Sub
            setupFrm.UseWaitCursor = True
            setupFrm.Focus()

            filInfo = New IO.FileInfo(dlgSave.FileName)
            ' The folder keeps a trailing backslash, so the file name can be appended directly.
            strFolderPath = filInfo.DirectoryName & "\"
            strFileName = filInfo.Name

            ' The index of the first dot in the file name. A value of 0 means nothing comes before
            ' the dot, for example ".dbf".
            intPoint = strFileName.Trim.IndexOf(".")
            If intPoint = 0 Then
                MessageBox.Show("A filename must be entered.", "Create Points", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                GoTo EndCreatePoints
            End If

            If intPoint > 8 Then
                If MessageBox.Show("Filename must be 8 characters or less. Do you want to truncate and continue?", "Create Points", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    ' Keeps the first 8 characters plus the 4 characters starting at the dot.
                    ' Example: "addresses.dbf" has its dot at 9, so it becomes "addresse" &
                    ' ".dbf".
                    strFileName = strFileName.Substring(0, 8) & strFileName.Substring(intPoint, 4)
                    intPoint = 8
                Else
                    ' Declining jumps past EndCreatePoints straight to the cursor reset.
                    GoTo xxxEndProcess
                End If
            End If

            If intPoint < 9 Then
                'Deletes an existing file
                If IO.File.Exists(strFolderPath & strFileName) Then
                    If MessageBox.Show(strFolderPath & strFileName & " exists. Overwrite?", "File Exists", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                        IO.File.Delete(strFolderPath & strFileName)
                    Else
                        GoTo xxxEndProcess
                    End If
                End If

                strTab = strFolderPath
                ' The export table name is the lower-cased file name without ".dbf". Example:
                ' "Points.DBF" gives "points".
                strTableName = strFileName.ToLower.Replace(".dbf", "")

                'Run an export query which exports the dbf file directly and then create the MI Table. Should speed up the process. Should take 5 minutes for 100,000 records vs. 30 minutes for a 3 X loop approach
                cmdUpdate = New OleDbCommand("Select * Into " & strTableName & " IN  """" [dBASE IV; DATABASE=" & strFolderPath & ";] FROM QryMakeMapTable", dbCon)

                Try
                    dbCon.Open()
                    cmdUpdate.ExecuteNonQuery()
                    dbCon.Close()
                Catch eErr As Exception
                    showError(eErr.GetHashCode & " - " & eErr.Message)
                    ' On failure the cursor is reset and the routine ends without sending any
                    ' command to the automation object.
                    setupFrm.UseWaitCursor = False
                    Exit Sub
                End Try

                ' The commands are sent as text through Do and run in order: each step after the
                ' first acts on the table registered and opened by the step before.
                mapInfoApp.Do("Set CoordSys Earth Projection 8, 79, ""m"", -2, 49, 0.9996012717, 400000, -100000 Bounds (-7845061.1011, -15524202.1641) (8645061.1011, 4470074.53373)")
                mapInfoApp.Do("Register Table """ & strFolderPath & strFileName & """ TYPE DBF Charset ""WindowsLatin1"" into  """ & strTab & "\" & strTableName & ".TAB""")
                mapInfoApp.Do("Open Table """ & strTab & strTableName & ".TAB""")
                mapInfoApp.Do("Create Map For " & strTableName & " CoordSys Earth Projection 8, 79, ""m"", -2, 49, 0.9996012717, 400000, -100000 Bounds (0, 0) (2000000, 2000000)")
                ' CreatePoint(E,N) reads columns named E and N, so QryMakeMapTable must output
                ' fields with those names.
                mapInfoApp.Do("Update " & strTableName & " Set Obj = CreatePoint(E,N)")
                mapInfoApp.Do("Commit Table " & strTableName)

                Application.DoEvents()
                MessageBox.Show("Map layer created!", "Address Finder Setup")

            End If
EndCreatePoints:
            ' Releasing the reference is the only cleanup done for the automation object; no close
            ' or quit command is sent.
            mapInfoApp = Nothing
            Application.DoEvents()
        End If
' Reached after a declined truncation or overwrite, after a cancelled dialog, and after a
' completed run, so the wait cursor is always cleared on these paths.
xxxEndProcess:
        setupFrm.UseWaitCursor = False
    End Sub
End Module
