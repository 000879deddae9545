Imports DAO
Imports System.Xml
Imports valdeRio.AFFunctions

Module Import

    ''' <summary>
    ''' One declared NTF field. Key is the two-character code, and Len is the fixed length, with 0
    ''' meaning variable length.
    ''' </summary>
    Private Structure NTF_Fields_Type
        Public Key As String
        Public Len As Integer
        Public Desc As String
    End Structure

    ''' <summary>
    ''' Columns copied by name from EmptyAddressPoint into AddressPoint for NLPG imports. Every name
    ''' must exist in both tables.
    ''' </summary>
    Private Const strAddPtFlds As String = "OSAPR, DataType, Department, POBoxNum, Organisation, HouseNumber, SubBuilding, " & _
    "BuildingName, Street, DependentThoroughfare, PostTown, DependentLocality, " & _
    "DoubleDependentLocality, CountyName, PostCode, Easting, Northing, AddressPO, " & _
    "ChangeType, ChangeDate, RMVersion, NLPGStatus, Start_Easting, Start_Northing, End_Easting, End_Northing"

    ''' <summary>
    ''' Appends rows from one table to another in the same database. The table, field and where
    ''' texts are placed into the SQL as given. Empty field lists mean all columns of the source,
    ''' and an empty where clause means all rows.
    ''' </summary>
    Public Function copyTo(ByVal strFromTable As String, ByVal strToTable As String, Optional ByVal strFromFields As String = "", Optional ByVal strToFields As String = "", Optional ByVal strWhere As String = "") As Boolean

        Dim strCopy As String
        Dim cmdCopyTo As OleDb.OleDbCommand

        ' add fields to append to
        strCopy = "INSERT INTO " & strToTable
        If strToFields <> "" Then
            strCopy = strCopy & " (" & strToFields & ")"
        End If

        strCopy = strCopy & " SELECT DISTINCTROW "
        ' add fields to append
        If strFromFields <> "" Then
            strCopy = strCopy & strFromFields
        Else
            strCopy = strCopy & strFromTable & ".*"
        End If

        ' identify source table
        strCopy = strCopy & " FROM " & strFromTable

        ' add SQL where clause
        If strWhere <> "" Then
            strCopy = strCopy & " WHERE " & strWhere & ";"
        Else
            strCopy = strCopy & ";"
        End If

        cmdCopyTo = New OleDb.OleDbCommand(strCopy, dbCon)
        ' dbCon must be closed on entry, because Open throws on a connection that is already open.
        ' On failure showError closes it again, so every path here leaves it closed.
        Try
            dbCon.Open()
            cmdCopyTo.ExecuteNonQuery()
            dbCon.Close()
            copyTo = True
        Catch ex As Exception
            showError(ex.GetHashCode & " - " & ex.Message)
            copyTo = False
        End Try
    End Function ' end copyTo

    Public Function createTempTable(ByRef schema As DataSchema, ByVal tableName As String) As Boolean
        Dim cmdCreateTempTbl As OleDb.OleDbCommand

        ' A failure to build the CREATE statement returns False without a message. Only a failure
        ' to run it is reported.
        Try
            Dim createTempSQL As String = schema.getCreateTableCommand(tableName)

            cmdCreateTempTbl = New OleDb.OleDbCommand(createTempSQL, dbCon)
            Try
                dbCon.Open()
                cmdCreateTempTbl.ExecuteNonQuery()
                dbCon.Close()
                createTempTable = True
            Catch ex As Exception
                showError(ex.GetHashCode & "-" & ex.Message)
                createTempTable = False
            End Try

        Catch ex As Exception
            createTempTable = False
        End Try

    End Function

    Public Function loadCSVData(ByVal strInputFile As String, ByVal tableName As String, Optional ByVal recNo As Integer = -1) As Boolean
        'This function reads through csv file and adds records to the imported table.

        Dim db As Database
        Dim dBEng As DAO.DBEngine
        dBEng = New DAO.DBEngine
        Dim rs As Recordset

        Dim intField As Integer

        Dim objStreamReader As System.IO.StreamReader
        Dim strInputLine As String
        Dim strFields() As String

        Try
            db = dBEng.Workspaces(0).OpenDatabase(gvDataBaseName, , , )
            rs = db.OpenRecordset("Select * From " & tableName & " Where DataType Is Null", , , )

            objStreamReader = New System.IO.StreamReader(strInputFile)

            While Not (objStreamReader.EndOfStream)

                strInputLine = objStreamReader.ReadLine

                ' With recNo set, only lines whose first comma-separated value is that integer are
                ' loaded. A line whose first value isn't a number, or that has no comma, throws
                ' and ends the load.
                If recNo = -1 OrElse CInt(strInputLine.Substring(0, strInputLine.IndexOf(","))) = recNo Then
                    ' Values are written by position, so Temp's columns must follow the CSV column
                    ' order. The extra trailing value fills the column after the last CSV column.
                    strInputLine = strInputLine & ",ADDRESS"

                    strFields = splitString(strInputLine, ",", Convert.ToChar(34))
                    rs.AddNew()

                    For intField = 0 To strFields.Length - 1
                        ' Blank values are skipped and stay null. Double quotes are removed
                        ' everywhere in the value, not just at its ends.
                        If (Not strFields(intField).Trim() = "") Then
                            ' remove " marks from the string before writing to the DB
                            rs.Fields(intField).Value = strFields(intField).Replace(Convert.ToChar(34), "")

                        End If
                    Next
                    rs.Update()

                End If

            End While
            objStreamReader.Close()
            rs.Close()
            db.Close()

            loadCSVData = True
        Catch ex As Exception
            If Not rs Is Nothing And Not strFields Is Nothing Then
                ' A count mismatch means the file's columns don't line up with Temp's, so the
                ' layout message is shown instead of the raw error.
                If rs.Fields.Count <> strFields.Length Then
                    showError("The data structure does not match the expected structure for this data type. Please check the data is the correct type and try again." & Convert.ToChar(13) & Convert.ToChar(13) & "If the issue persists please contact Northwind Mapping Support.")
                Else
                    showError(ex.GetHashCode & "-" & ex.Message)
                End If
                rs.Close()
                db.Close()
            Else
                showError(ex.GetHashCode & "-" & ex.Message)
                If Not db Is Nothing Then db.Close()
            End If
            If Not objStreamReader Is Nothing Then objStreamReader.Close()

            loadCSVData = False
        End Try


    End Function


    Public Sub disableProgBar()
        'Disable the progress bar

        setupFrm.progBar.Visible = False
        ' The form grows and shrinks by the bar's height, so each enable must be paired with
        ' exactly one disable. The cleanup labels check Visible before disabling for this reason.
        setupFrm.Height = setupFrm.Height - (setupFrm.progBar.Height)

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' maxValue is the number of PerformStep calls expected. The bar steps by 1 from 0.
    ''' </summary>
    Public Sub enableProgBar(ByVal maxValue As Integer)
        'Initiate the progress bar

        setupFrm.Height = setupFrm.Height + (setupFrm.progBar.Height)
        With setupFrm.progBar
            .Minimum = 0
            .Maximum = maxValue
            .Step = 1
            .Value = 0
            .Visible = True
        End With
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Imports one user-defined dataset into AddressPoint through EmptyAddressPoint. Each record's
    ''' DataType is the dataset name, and its OSAPR is the dataset name followed by the key value.
    ''' </summary>
    Public Sub ImportCustomDB(ByVal dlgOpen As FileDialog, ByVal blnCreateIndexes As Boolean)
        'ADDRESS must not be imported as a custom database.
        Dim db As DAO.Database
        Dim blnSearchField(6) As Boolean
        Dim blnSpatialField(6) As Boolean
        Dim cmdParam As OleDb.OleDbCommand
        Dim objCustDBTABLECon As OleDb.OleDbCommand
        Dim dBEng As DAO.DBEngine
        Dim cCoord As Double
        Dim row As DataRow
        Dim row1 As DataRow
        Dim dsCustDBsDefinitions As New DataTable
        Dim dtCustomDB As New DataTable
        dBEng = New DAO.DBEngine
        Dim intCustomField As Integer
        Dim intRecordsAdded As Integer
        Dim intKeyField As Integer          'Number of Keyfield
        Dim intErrorsFoundCopy As Integer
        Dim objCustDBTABLEReader As OleDb.OleDbDataReader
        Dim rs As DAO.Recordset
        Dim strSQLFields As String
        Dim strDBConnection As String
        Dim strDataset As String 'Fields and description
        Dim strCustomField(6) As String
        Dim strError As String
        Dim strSpatialField(6) As String
        Dim strSpatialFieldsName(6) As String
        Dim strTableName As String
        Dim strCustomFieldsName(6) As String
        Dim strOSAPR As String

        If setupFrm.cboCustomDB.Text.Trim() <> "" Then
            ' ADDRESS is the DataType that updateDataType gives to every standard import, so the
            ' name is refused for custom datasets.
            If Not setupFrm.cboCustomDB.Text.Trim() = "ADDRESS" Then
                strDataset = "Display"

                intRecordsAdded = 0
                intErrorsFoundCopy = 0

                'Here the custom database to be imported is read and the parameters needed to read all its data are determined.

                'Read the custom database definition
                cmdParam = New OleDb.OleDbCommand("select * from CustomDBsDefinition where DataType = ?", dbCon)
                cmdParam.Parameters.AddWithValue("@DataType", setupFrm.cboCustomDB.Text)
                Try
                    dbCon.Open()

                    objCustDBTABLEReader = cmdParam.ExecuteReader
                    If Not objCustDBTABLEReader.HasRows Then
                        showError(setupFrm.cboCustomDB.Text & " custom database definition NOT found")
                        Exit Sub
                    End If
                    dsCustDBsDefinitions.Load(objCustDBTABLEReader)
                    objCustDBTABLEReader.Close()

                    dbCon.Close()
                Catch ex As Exception
                    showError(ex.GetHashCode & " - " & ex.Message)
                    Exit Sub
                End Try

                setupFrm.statusText.Text = "Importing " & setupFrm.cboCustomDB.Text.Trim() & " ..."
                ' Longer status texts are cut to 37 characters plus "...", which is 40 in all.
                If setupFrm.statusText.Text.Length > 40 Then
                    setupFrm.statusText.Text = setupFrm.statusText.Text.Substring(0, 37) & "..."
                End If

                'Field names in the address table for the custom database fields
                strCustomFieldsName(0) = "AllFields"
                strCustomFieldsName(1) = "Department"
                strCustomFieldsName(2) = "Organisation"
                strCustomFieldsName(3) = "SubBuilding"
                strCustomFieldsName(4) = "BuildingName"
                strCustomFieldsName(5) = "PostTown"
                strCustomFieldsName(6) = "CountyName"

                strSpatialFieldsName(1) = "Easting"
                strSpatialFieldsName(2) = "Northing"
                strSpatialFieldsName(3) = "Start_Easting"
                strSpatialFieldsName(4) = "Start_Northing"
                strSpatialFieldsName(5) = "End_Easting"
                strSpatialFieldsName(6) = "End_Northing"

                strOSAPR = "OSAPR"

                intKeyField = 0
                row = dsCustDBsDefinitions.Rows(0)
                ' If several fields are flagged as key, the highest-numbered one wins. The key
                ' column is the SearchField with that number.
                For intCustomField = 1 To 6
                    'Read the definition of the record
                    If row("KeyField" + intCustomField.ToString()) = True Then
                        intKeyField = intCustomField 'Stores the field number of the KeyField.
                    End If

                    strCustomField(intCustomField) = ""
                    blnSearchField(intCustomField) = False
                    strSpatialField(intCustomField) = ""
                    blnSpatialField(intCustomField) = False

                Next

                If (intKeyField = 0) Then
                    System.Windows.Forms.MessageBox.Show("A KEY field has not been defined for this dataset. Please reconfigure the import and retry.", "Address Finder Setup", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    GoTo EndImportCustomDB
                End If

                If (row("DatabaseLocation") Is System.DBNull.Value) Then
                    System.Windows.Forms.MessageBox.Show("Database Name and location NOT defined. Re-define the configuration and retry.", "NoCustom Database Defined", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Else
                    strDBConnection = row("DatabaseLocation").ToString() 'ConnectionString

                    If (row("TableName") Is System.DBNull.Value) Then
                        System.Windows.Forms.MessageBox.Show("Table Name is NOT defined. Re-define the configuration and retry.", "Address Finder Setup", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        strTableName = row("TableName").ToString()

                        For intCustomField = 1 To 6
                            If Not row("SearchField" + intCustomField.ToString()) Is System.DBNull.Value Then
                                If row("SearchField" + intCustomField.ToString()).ToString() <> "" Then
                                    strCustomField(intCustomField) = row("SearchField" + intCustomField.ToString())
                                    blnSearchField(intCustomField) = True
                                End If
                            End If
                        Next

                        For intCustomField = 1 To 6
                            If Not row("SpatialField" + intCustomField.ToString()) Is System.DBNull.Value Then
                                If row("SpatialField" + intCustomField.ToString()).ToString().Trim() <> "" Then
                                    strSpatialField(intCustomField) = row("SpatialField" + intCustomField.ToString())
                                    blnSpatialField(intCustomField) = True
                                End If
                            End If
                        Next

                        If Not setCustDBConnection(strDBConnection, "") Then
                            System.Windows.Forms.MessageBox.Show(strDBConnection & " could not be opened", "Address Finder Setup", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else

                            'Next read in all data from the table being imported
                            objCustDBTABLECon = New OleDb.OleDbCommand("select * from " & strTableName, dbCustomCon)

                            Try
                                dbCustomCon.Open()

                                objCustDBTABLEReader = objCustDBTABLECon.ExecuteReader
                                If Not objCustDBTABLEReader.HasRows Then
                                    objCustDBTABLEReader.Close()
                                    showError("No data found in " + strTableName + " table in " + strDBConnection)
                                    GoTo EndImportCustomDB
                                End If
                                dtCustomDB.Load(objCustDBTABLEReader)
                                objCustDBTABLEReader.Close()

                                dbCustomCon.Close()
                            Catch ex As Exception
                                showError(ex.GetHashCode & " - " & ex.Message)
                                GoTo EndImportCustomDB
                            End Try

                            Try 'Next write each custom record into the EmptyAddressPoint table

                                db = dBEng.Workspaces(0).OpenDatabase(gvDataBaseName, , , )
                                rs = db.OpenRecordset("EmptyAddressPoint", , , )

                                For Each row1 In dtCustomDB.Rows
                                    ' Rows with a null or blank key are skipped entirely.
                                    If row1(strCustomField(intKeyField)) IsNot System.DBNull.Value AndAlso row1(strCustomField(intKeyField)).ToString().Trim() <> "" Then
                                        strSQLFields = ""
                                        rs.AddNew()
                                        rs.Fields("DataType").Value = setupFrm.cboCustomDB.Text

                                        'Truncate the key field data if too long
                                        If row1(strCustomField(intKeyField)).ToString().Trim().Length > (rs.Fields(strOSAPR).Size - setupFrm.cboCustomDB.Text.Trim().Length) Then
                                            ' The key is cut so that the dataset name plus the key
                                            ' fits OSAPR. For example, with an OSAPR size of 20
                                            ' and a dataset named "Parks", keys keep at most 15
                                            ' characters. The cut value is written back into
                                            ' dtCustomDB.
                                            row1(strCustomField(intKeyField)) = row1(strCustomField(intKeyField)).ToString().Trim().Substring(0, rs.Fields(strOSAPR).Size - setupFrm.cboCustomDB.Text.Trim().Length)
                                        End If

                                        'OSAPR is the primary key for this dataset
                                        rs.Fields(strOSAPR).Value = setupFrm.cboCustomDB.Text.Trim() & row1(strCustomField(intKeyField))

                                        'Read in next data into searchable field
                                        For intCustomField = 1 To 6
                                            ' A null or blank source value is stored as a single
                                            ' space and adds nothing to strSQLFields. Longer
                                            ' values are cut to the field's Size.
                                            If (blnSearchField(intCustomField)) Then
                                                'Check that there is a field in this row
                                                If Convert.IsDBNull(row1(strCustomField(intCustomField))) Then

                                                    rs.Fields(strCustomFieldsName(intCustomField)).Value = " "
                                                Else
                                                    If (row1(strCustomField(intCustomField)).ToString().Trim() = "") Then
                                                        rs.Fields(strCustomFieldsName(intCustomField)).Value = " "
                                                    Else
                                                        'Limit string to field size (to prevent overflow errors)
                                                        If (row1(strCustomField(intCustomField)).ToString().Trim().Length > rs.Fields(strCustomFieldsName(intCustomField)).Size) Then
                                                            row1(strCustomField(intCustomField)) = row1(strCustomField(intCustomField)).ToString().Trim().Substring(0, rs.Fields(strCustomFieldsName(intCustomField)).Size)
                                                        End If
                                                        rs.Fields(strCustomFieldsName(intCustomField)).Value = row1(strCustomField(intCustomField))

                                                        If strSQLFields.Trim() = "" Then
                                                            strSQLFields = rs.Fields(strCustomFieldsName(intCustomField)).Value
                                                        Else
                                                            strSQLFields = strSQLFields & " " & rs.Fields(strCustomFieldsName(intCustomField)).Value
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next

                                        For intCustomField = 1 To 6
                                            If blnSpatialField(intCustomField) Then
                                                'write this data to records if not NULL value
                                                If Not Convert.IsDBNull(row1(strSpatialField(intCustomField))) Then
                                                    ' For a text target the text is cut to one character
                                                    ' less than the field's Size; a number is kept whole.
                                                    ' The parsed value is then multiplied by 10, so
                                                    ' 12345.6 is stored as 123456.
                                                    If rs.Fields(strSpatialFieldsName(intCustomField)).Type = DAO.DataTypeEnum.dbText AndAlso (row1(strSpatialField(intCustomField)).ToString().Trim().Length > rs.Fields(strSpatialFieldsName(intCustomField)).Size - 1) Then
                                                        row1(strSpatialField(intCustomField)) = row1(strSpatialField(intCustomField)).ToString().Trim().Substring(0, (rs.Fields(strSpatialFieldsName(intCustomField)).Size - 1))
                                                    End If

                                                    cCoord = row1(strSpatialField(intCustomField))
                                                    rs.Fields(strSpatialFieldsName(intCustomField)).Value = cCoord * 10

                                                End If
                                            End If
                                        Next

                                        ' A record is saved only if at least one search field had
                                        ' text. Otherwise the pending AddNew is never updated, so
                                        ' nothing is stored for that row.
                                        If Not strSQLFields.Trim() = "" Then
                                            intRecordsAdded += 1

                                            ' The counter is raised before Update and lowered
                                            ' again on failure. intRecordsAdded therefore counts
                                            ' only stored rows, and failed rows go into
                                            ' intErrorsFoundCopy, which indexData reports as
                                            ' skipped.
                                            Try
                                                rs.Update()
                                            Catch ex As Exception
                                                rs.CancelUpdate()
                                                intRecordsAdded -= 1
                                                intErrorsFoundCopy += 1
                                            End Try
                                        End If
                                    End If
                                Next
                                rs.Close()
                                db.Close()

                            Catch ex As Exception
                                Try
                                    db.Close()
                                Catch ex1 As Exception
                                End Try
                                XG_Error(gvDebug, ex.Message, ex.GetHashCode, My.Application.Info.ProductName, "ImportCustomDB", "")
                                GoTo EndImportCustomDB
                            End Try

                        End If
                    End If
                End If

                If setupFrm.progBar.Visible Then disableProgBar()

                'Copy the data to the AddressPoint table. Delete the empty table when done and index the data if the user has selected
                'to do this.
                If Not copyTo("EmptyAddressPoint", "AddressPoint", "", "", "") Then GoTo EndImportCustomDB

                strError = deleteFromTable("EmptyAddressPoint", "", "")

                If strError <> "Success" Then
                    showError(strError)
                Else

                    ' Only reached when the copy into AddressPoint and the clearing of
                    ' EmptyAddressPoint both succeeded.
                    indexData(blnCreateIndexes, intRecordsAdded, intErrorsFoundCopy)
                End If

            Else 'if trying to import ADDRESS as custom database.
                System.Windows.Forms.MessageBox.Show("ADDRESS cannot be imported as a custom database. Select another custom database to import.", "No Custom Database Selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Else
            System.Windows.Forms.MessageBox.Show("The custom database to be imported has not been selected.", "No Custom Database Selected", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

EndImportCustomDB:

        If setupFrm.progBar.Visible = True Then
            disableProgBar()
        End If
        setupFrm.UseWaitCursor = False
        setupFrm.statusText.Text = ""
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' For each selected CSV file: load it into Temp, copy the mapped and filtered columns into
    ''' EmptyAddressPoint, fix DataType, coordinates and dates there, then copy into AddressPoint
    ''' and clear. The fixes act only on the current file's rows because EmptyAddressPoint is
    ''' emptied around each file.
    ''' </summary>
    Public Sub ImportData(ByVal dlgOpen As FileDialog, ByVal blnCreateIndexes As Boolean, ByVal strDataset As String)

        If MessageBox.Show("Are you sure? Importing a large amount of data can take a long time. For example importing 100,000 " & strDataset & " records may " & _
                           "take up to an hour to complete. Continue? ", "Address Finder Setup", MessageBoxButtons.YesNo) = DialogResult.Yes Then

            dlgOpen.Filter = "CSV files (*.csv)|*.CSV|Text files (*.txt)|*.txt|All Files (*.*)|*.*"
            dlgOpen.Title = "Select file(s) to import"

            If dlgOpen.ShowDialog() = DialogResult.OK Then

                Dim blnTranslateOK As Boolean
                Dim blnTempTblCreated As Boolean
                Dim blnDelTempTbl As Boolean
                Dim blnDataTypeUpdated As Boolean
                Dim tbl As DataTable
                Dim info As New System.IO.FileInfo(dlgOpen.FileNames(0))
                Dim newSchema As DataSchema
                Dim intFile As Integer
                Dim intRowsInDataTable As Integer
                Dim strSrcColNames As String
                Dim strPath As String
                Dim strFilename As String
                Dim strError As String
                Dim strCSVFields As String

                strPath = info.DirectoryName
                strFilename = info.Name
                If strFilename = "" Then
                    System.Windows.Forms.MessageBox.Show("No file selected", "Address Finder Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' if multiple files could be selected then FileNames(0) would be the wildcard term
                If strFilename.IndexOf("*") <> -1 Then ' && wildcards allowed 
                    ' A wildcard name is expanded by FindFileNames, optionally through
                    ' sub-folders. The resulting table has FolderPath and FileName columns.
                    If System.Windows.Forms.MessageBox.Show("Do you want to import .CSV files in any sub-directory of " & strPath & "?", "Address Finder Setup", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                        tbl = AddressSetup.FindFileNames(dlgOpen.FileNames, strPath, True)
                    Else
                        tbl = AddressSetup.FindFileNames(dlgOpen.FileNames, strPath, False)
                    End If
                Else
                    tbl = AddressSetup.FindFileNames(dlgOpen.FileNames, strPath, False)
                End If

                intRowsInDataTable = tbl.Rows.Count

                If intRowsInDataTable = 0 Then
                    System.Windows.Forms.MessageBox.Show("No file(s) selected", "Address Finder Setup")
                    Exit Sub
                Else
                    Dim strMsg2 As String = intRowsInDataTable & " data files selected for import.  Continue?"

                    If System.Windows.Forms.MessageBox.Show(strMsg2, "Address Finder Setup", MessageBoxButtons.YesNo) = DialogResult.No Then
                        Exit Sub
                    End If

                End If

                'Once they have decided to continue, they are asked whether they are importing the full ABP file.
                If strDataset = "AddressBase Plus" Then
                    ' This dialog is shown before gvABFormat is read below.
                    Dim frmImportOptions As New frmImportOptions(strDataset)
                    frmImportOptions.ShowDialog()
                End If

                'Now we know whether the full or core ABP file is being imported, we can set the newSchema
                If strDataset = "AddressBase Plus" Then
                    'ABP Basic file format does not have LogicalStatus field
                    If gvABFormat = "NLPG" Then
                        ' ABP uses filter 0 when gvABFormat is "NLPG" and 1 otherwise. Every other
                        ' dataset uses -1.
                        newSchema = PredefinedSchemas.getSchema(strDataset, 0) 'For the core ABP file the filter is 0
                    Else
                        newSchema = PredefinedSchemas.getSchema(strDataset, 1) 'extended ABP file format needs LogicalStatus field
                    End If
                Else
                    newSchema = PredefinedSchemas.getSchema(strDataset, -1)
                End If

                'Set up the progress bar and loop through files, adding each file to dataset
                setupFrm.UseWaitCursor = True
                setupFrm.Focus()
                setupFrm.statusText.Text = "Importing " & strDataset & " data ..."
                enableProgBar(intRowsInDataTable)



                ' A failure in any step jumps to cleanup and skips the remaining files. Files
                ' already copied stay in AddressPoint.
                For intFile = 0 To intRowsInDataTable - 1

                    ' Temp is dropped before it is recreated, so a Temp left over from an earlier
                    ' failed run does not block createTempTable.
                    blnDelTempTbl = dropTable("Temp")

                    'Delete any data in the EmptyAddressPoint table if there is any.
                    strError = deleteFromTable("EmptyAddressPoint", "", "")


                    If strError <> "Success" Then
                        showError(strError)
                        GoTo TryAddressClose
                    End If

                    blnTempTblCreated = createTempTable(newSchema, "Temp")

                    'Temp holds all the data from the csv file to be imported.
                    If Not blnTempTblCreated Then GoTo TryAddressClose

                    'The CSV data is loaded into Temp
                    blnDataTypeUpdated = loadCSVData(tbl.Rows(intFile).Item("FolderPath").ToString() & "\" & tbl.Rows(intFile).Item("FileName").ToString(), _
                                                     "Temp", -1)
                    If Not blnDataTypeUpdated Then GoTo TryAddressClose


                    'active schema contains the schema and filter to be applied for the source CSV file
                    strCSVFields = newSchema.getMatchedSrcFieldList("")
                    strSrcColNames = newSchema.getMatchedOutFieldList()

                    'Apply the schema filter, if there is one, while copying the data
                    If newSchema.getFilter() <> "" Then
                        ' The filter is prefixed with "Temp.", so it must begin with a Temp column
                        ' name.
                        blnTranslateOK = copyTo("Temp", "EmptyAddressPoint", strCSVFields, strSrcColNames, "Temp." & newSchema.getFilter())
                    Else
                        blnTranslateOK = copyTo("Temp", "EmptyAddressPoint", strCSVFields, strSrcColNames, "")
                    End If

                    If Not blnTranslateOK Then GoTo TryAddressClose

                    'Drop the Temp table so that only EmptyAddressPoint contains the data we want to import to the AddressPoint table.
                    blnDelTempTbl = dropTable("Temp")

                    'DataType is not included in the CSV files so we add the value for this field now.
                    If Not updateDataType() Then GoTo TryAddressClose

                    ' Only multipliers above 1 are applied, so 1 or less leaves the coordinates as
                    ' loaded.
                    If newSchema.getCoordMultiplier() > 1 Then
                        'This is for datasets that require conversion from metres to mm
                        If Not updateCoordinates(newSchema.getCoordMultiplier()) Then GoTo TryAddressClose
                    End If

                    'This is for datasets imported using a csv file where the date needs to be converted. 
                    If newSchema.getDateFormat() = "YYYYMMDD" Then ' For eg. ABP
                        ' Dates are converted only for YYYYMMDD schemas. Other CSV date formats
                        ' are copied as loaded.
                        If Not updateDates(newSchema.getDateFormat(), "ChangeDate") Then GoTo TryAddressClose

                        If Not updateDates(newSchema.getDateFormat(), "RMVersion") Then GoTo TryAddressClose
                    End If

                    'Copy the data to the AddressPoint table from EmptyAddressPoint.
                    If Not copyTo("EmptyAddressPoint", "AddressPoint", "", "", "") Then GoTo TryAddressClose

                    strError = deleteFromTable("EmptyAddressPoint", "", "")
                    If strError <> "Success" Then
                        showError(strError)
                        GoTo TryAddressClose
                    End If

                    ' File.Delete raises no error when the file does not exist.
                    System.IO.File.Delete(tbl.Rows(intFile).Item("FolderPath").ToString() & "\tmp" & tbl.Rows(intFile).Item("FileName").ToString())

                    setupFrm.progBar.PerformStep()
                    Application.DoEvents()

                Next intFile


                'Delete the File Info object 
                tbl.Clear()

                disableProgBar()
                indexData(blnCreateIndexes)

            End If
        End If

' This is the last part of the subroutine since at this point it should perform the final code.
TryAddressClose:

        If setupFrm.progBar.Visible = True Then
            disableProgBar()
        End If
        setupFrm.UseWaitCursor = False
        setupFrm.statusText.Text = ""
        Application.DoEvents()


    End Sub


    ''' <summary>
    ''' Imports property rows and then street rows from one BS7666 Access database into
    ''' EmptyAddressPoint, then copies both into AddressPoint in a single pass.
    ''' </summary>
    Public Sub ImportMIBS7666(ByVal dlgOpen As FileDialog, ByVal blnCreateIndexes As Boolean)

        Dim db As DAO.Database
        Dim objCustDBCon As OleDb.OleDbCommand
        Dim dBEng As DAO.DBEngine
        Dim row As DataRow
        Dim dt As New DataTable
        dBEng = New DAO.DBEngine
        Dim finfo As System.IO.FileInfo
        Dim intCount As Integer
        Dim intFld As Integer
        Dim objBS7666Reader As OleDb.OleDbDataReader
        Dim rs As DAO.Recordset
        Dim strPath As String
        Dim strFile As String
        Dim filter(30) As String
        Dim strError As String
        Dim tdStreet As DAO.TableDef

        If MessageBox.Show("Are you sure? Importing a large amount of data can take a long time. For example importing 100,000 MapInfo BS7666 records may " & _
                           "take up to an hour to complete. Continue? ", "Address Finder Setup", MessageBoxButtons.YesNo) = DialogResult.Yes Then

            dlgOpen.DefaultExt = ".*"
            dlgOpen.Filter = "MDB files (*.mdb)|*.MDB|ACCDB files (*.accdb)|*.ACCDB|All Files (*.*)|*.*"
            dlgOpen.Title = "Select database to import"

            If dlgOpen.ShowDialog() = DialogResult.OK Then 'Here in the dialog box we request the data file to be imported.

                finfo = New System.IO.FileInfo(dlgOpen.FileName)
                strFile = finfo.Name
                strPath = finfo.DirectoryName 'This strips off the path of the folder

                ' From here strFile holds the full path, and that path is what setCustDBConnection
                ' opens.
                strFile = dlgOpen.FileName ' Here the strFile is assigned to the file name complete with path.
                If strFile = "" Then
                    System.Windows.Forms.MessageBox.Show("No file selected", "Address Finder Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' if multiple files could be selected then FileNames(0) would be the wildcard term
                If strFile.IndexOf("*") <> -1 Then
                    System.Windows.Forms.MessageBox.Show("Only a single BS7666 database file can be imported.", "Address Finder Setup")
                    Exit Sub
                End If

                ' filter(n) names the EmptyAddressPoint field that gets result column n-1. The
                ' SELECT list below must keep the same order and have no more columns than filter
                ' entries.
                For intFld = 1 To 30
                    filter(intFld) = ""
                Next intFld

                'Assign the fields that will be written to the EmptyAddressPoint table.
                filter(1) = "OSAPR"
                filter(2) = "SubBuilding"
                filter(3) = "BuildingName"
                filter(4) = "Street"
                filter(5) = "PostTown"
                filter(6) = "CountyName"
                filter(7) = "PostCode"
                filter(8) = "Easting"
                filter(9) = "Northing"
                filter(10) = "ChangeDate"

                ' Column order is cross reference, SAON, PAON, street, town, county, postcode,
                ' easting, northing, entry date, matching filter(1) to filter(10).
                Dim strSQL3 As String
                'Read all of the data from the MapInfo BS7666 table and import the records into the current AddressPoint table
                strSQL3 = "SELECT " _
                & "APP_CROSS_REF.CROSS_REF, " _
                & " LPI.SAON, LPI.PAON, STREET.DESCRIPTION, LU_TOWN.TOWN_DESC, " _
                & "LU_COUNTY.COUNTY, LPI.POSTCODE, BLPU.EASTING, BLPU.NORTHING, BLPU.ENTRY_DATE " _
                & "From LPI, BLPU, STREET, LU_TOWN, LU_COUNTY, APP_CROSS_REF " _
                & "Where LPI.UPRN = BLPU.UPRN AND " _
                & " LPI.LPI_USRN=STREET.USRN AND " _
                & " LU_TOWN.TOWN_REF=STREET.TOWN_REF AND " _
                & " LU_COUNTY.COUNTY_REF=STREET.COUNTY_REF AND " _
                & " APP_CROSS_REF.UPRN=LPI.UPRN AND " _
                & " LPI.UPRN is not null"

                If Not setCustDBConnection(strFile, "") Then
                    System.Windows.Forms.MessageBox.Show(strFile & " could not be opened", "Address Finder Setup", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                Try
                    objCustDBCon = New OleDb.OleDbCommand(strSQL3, dbCustomCon)

                    dbCustomCon.Open()

                    objBS7666Reader = objCustDBCon.ExecuteReader
                    If Not objBS7666Reader.HasRows Then
                        System.Windows.Forms.MessageBox.Show("There are no property records to import from " & strFile, "Address Finder Setup", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        objBS7666Reader.Close()
                        dbCustomCon.Close()
                        Exit Sub
                    End If
                    dt.Load(objBS7666Reader)
                    objBS7666Reader.Close()

                    dbCustomCon.Close()
                Catch ex As Exception
                    showError(ex.GetHashCode & " - " & ex.Message)
                    Exit Sub
                End Try

                'Clear previous data from EmptyAddressPoint table
                strError = deleteFromTable("EmptyAddressPoint", "", "")

                If strError <> "Success" Then
                    showError(strError)
                    Exit Sub
                End If

                setupFrm.UseWaitCursor = True
                setupFrm.Focus()

                intCount = dt.Columns.Count
                setupFrm.statusText.Text = "Importing MapInfo BS7666 data ..."
                enableProgBar(dt.Rows.Count)
                'gvDataBaseName is the name of the database that houses the tables into which we will be importing data.
                db = dBEng.Workspaces(0).OpenDatabase(gvDataBaseName, , , )
                rs = db.OpenRecordset("EmptyAddressPoint", , , )

                For Each row In dt.Rows
                    With row

                        ' Rows with a null first column, which is OSAPR here and Street in the
                        ' second pass, are skipped. Null values in other columns leave the field
                        ' unset.
                        If .Item(0) IsNot System.DBNull.Value Then
                            rs.AddNew() 'For each record in the table a new record is added
                            For intFld = 0 To intCount - 1
                                If .Item(intFld) IsNot System.DBNull.Value Then
                                    rs.Fields(filter(intFld + 1)).Value = .Item(intFld)
                                End If

                            Next
                            rs.Update()
                            setupFrm.progBar.PerformStep()
                        End If

                    End With
                Next
                rs.Close()

                setupFrm.UseWaitCursor = False
                disableProgBar()



                'Now repeat this for the Street table using just the street name, Creating a higher level geography
                dt.Clear() 'Delete any data from the data table
                ' Reset drops the columns as well as the rows, so the street query's columns load
                ' without being merged with the property query's.
                dt.Reset()
                For intFld = 1 To 30
                    filter(intFld) = ""
                Next intFld

                ' The street query returns start X, end X, start Y, end Y, in that order. These
                ' map to Start_Easting, End_Easting, Start_Northing and End_Northing, and
                ' MAPINFO_ID becomes OSAPR.
                filter(1) = "Street"
                filter(2) = "PostTown"
                filter(3) = "CountyName"
                filter(4) = "Start_Easting"
                filter(5) = "End_Easting"
                filter(6) = "Start_Northing"
                filter(7) = "End_Northing"
                filter(8) = "OSAPR"

                Dim strSQL4 As String
                'Read all of the street data from the MapInfo BS7666 table
                strSQL4 = "Select " _
                & "STREET.DESCRIPTION, LU_TOWN.TOWN_DESC, LU_COUNTY.COUNTY, " _
                & "STREET.START_XREF, STREET.END_XREF, STREET.START_YREF, STREET.END_YREF, STREET.MAPINFO_ID " _
                & "From STREET, LU_TOWN, LU_COUNTY " _
                & "Where " _
                & " LU_TOWN.TOWN_REF = STREET.TOWN_REF AND " _
                & " LU_COUNTY.COUNTY_REF = STREET.COUNTY_REF "


                Try
                    objCustDBCon = New OleDb.OleDbCommand(strSQL4, dbCustomCon)

                    dbCustomCon.Open()

                    objBS7666Reader = objCustDBCon.ExecuteReader
                    If Not objBS7666Reader.HasRows Then
                        System.Windows.Forms.MessageBox.Show("There are no street records to import from " & strFile, "Address Finder Setup", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        objBS7666Reader.Close()
                        dbCustomCon.Close()
                        Try
                            db.Close()
                        Catch ex As Exception
                        End Try
                        Exit Sub
                    End If
                    dt.Load(objBS7666Reader)
                    objBS7666Reader.Close()

                    dbCustomCon.Close()

                Catch ex As Exception
                    showError(ex.GetHashCode & " - " & ex.Message)
                    Try
                        db.Close()
                    Catch ex1 As Exception
                    End Try
                    GoTo CloseDatabase
                End Try

                ' Both tables get the same four Double columns, so the final copy from
                ' EmptyAddressPoint to AddressPoint finds matching columns.
                tdStreet = db.TableDefs("AddressPoint")
                With tdStreet
                    If .Fields("Start_Easting") Is Nothing Then
                        .Fields.Append(tdStreet.CreateField("Start_Easting", DAO.DataTypeEnum.dbDouble))
                    End If

                    If .Fields("Start_Northing") Is Nothing Then
                        .Fields.Append(tdStreet.CreateField("Start_Northing", DAO.DataTypeEnum.dbDouble))
                    End If

                    If .Fields("End_Easting") Is Nothing Then
                        .Fields.Append(tdStreet.CreateField("End_Easting", DAO.DataTypeEnum.dbDouble))
                    End If

                    If .Fields("End_Northing") Is Nothing Then
                        .Fields.Append(tdStreet.CreateField("End_Northing", DAO.DataTypeEnum.dbDouble))
                    End If

                    .Fields.Refresh()
                End With
                db.TableDefs.Refresh()

                'Now do the same for the empty table.
                tdStreet = db.TableDefs("EmptyAddressPoint")
                With tdStreet
                    If .Fields("Start_Easting") Is Nothing Then
                        .Fields.Append(tdStreet.CreateField("Start_Easting", DAO.DataTypeEnum.dbDouble))
                    End If

                    If .Fields("Start_Northing") Is Nothing Then
                        .Fields.Append(tdStreet.CreateField("Start_Northing", DAO.DataTypeEnum.dbDouble))
                    End If

                    If .Fields("End_Easting") Is Nothing Then
                        .Fields.Append(tdStreet.CreateField("End_Easting", DAO.DataTypeEnum.dbDouble))
                    End If

                    If .Fields("End_Northing") Is Nothing Then
                        .Fields.Append(tdStreet.CreateField("End_Northing", DAO.DataTypeEnum.dbDouble))
                    End If

                    .Fields.Refresh()
                End With
                db.TableDefs.Refresh()

                'Now add the records into the Table from the dt data table
                setupFrm.UseWaitCursor = True
                intCount = dt.Columns.Count
                setupFrm.statusText.Text = "Importing MapInfo BS7666 data ..."
                enableProgBar(dt.Rows.Count)
                rs = db.OpenRecordset("EmptyAddressPoint", , , )


                For Each row In dt.Rows
                    With row


                        If .Item(0) IsNot System.DBNull.Value Then
                            rs.AddNew()
                            For intFld = 0 To intCount - 1
                                If .Item(intFld) IsNot System.DBNull.Value Then
                                    rs.Fields(filter(intFld + 1)).Value = .Item(intFld)
                                End If
                            Next

                            ' Items 3 to 6 are the start and end coordinates. The point is their
                            ' midpoint, so 412000 and 412100 give an Easting of 412050.
                            If Not .Item(3) Is System.DBNull.Value AndAlso Not .Item(4) Is System.DBNull.Value Then
                                rs.Fields("Easting").Value = (CSng(.Item(3)) + CSng(.Item(4))) / 2
                            End If
                            If Not .Item(5) Is System.DBNull.Value AndAlso Not .Item(6) Is System.DBNull.Value Then
                                rs.Fields("Northing").Value = (CSng(.Item(5)) + CSng(.Item(6))) / 2
                            End If

                            rs.Update()
                            setupFrm.progBar.PerformStep()
                        End If

                    End With
                Next
                rs.Close()
                db.Close()

                setupFrm.UseWaitCursor = False
                disableProgBar()
                dt.Clear() 'Delete any data from the data table so that another can be read into it.

                ' DataType and dates are fixed once for property and street rows together, before
                ' the single copy.
                If Not updateDataType() Then GoTo CloseDatabase
                If Not updateDates("YYYYMMDD", "ChangeDate") Then GoTo CloseDatabase
                If Not updateDates("YYYYMMDD", "RMVersion") Then GoTo CloseDatabase

                If Not copyTo("EmptyAddressPoint", "AddressPoint", "", "", "") Then GoTo CloseDatabase

                strError = deleteFromTable("EmptyAddressPoint", "", "")
                If strError <> "Success" Then
                    showError(strError)
                Else
                    'Disable the progress bar
                    If setupFrm.progBar.Visible Then disableProgBar()

                    indexData(blnCreateIndexes)

                End If


            End If 'If the file name of the database file is obtained


        End If


CloseDatabase:

        If setupFrm.progBar.Visible = True Then
            disableProgBar()
        End If
        setupFrm.UseWaitCursor = False
        setupFrm.statusText.Text = ""
        Application.DoEvents()


    End Sub

    ''' <summary>
    ''' Splits the selected NLPG or ABP CSV files through NLPG, extracts the chosen status records
    ''' into EmptyAddressPoint, and fixes DataType, coordinates, dates and status there before
    ''' copying.
    ''' </summary>
    Public Sub ImportNLPG(ByVal dlgOpen As FileDialog, ByVal blnCreateIndexes As Boolean, ByVal strDataset As String)

        If MessageBox.Show("Are you sure? Importing a large amount of data can take a long time. For example importing 100,000 " & strDataset & " records " & _
                           "may take up to an hour to complete. Continue? ", "Address Finder Setup", MessageBoxButtons.YesNo) = DialogResult.Yes Then

            dlgOpen.Filter = "CSV files (*.csv)|*.CSV|All Files (*.*)|*.*"
            dlgOpen.Title = "Select file(s) to import"

            If dlgOpen.ShowDialog() = DialogResult.OK Then

                Dim strErrorMsg As String 'Used to store the result of the functions called.
                Dim tbl As DataTable
                Dim info As New System.IO.FileInfo(dlgOpen.FileNames(0))
                Dim newSchema As DataSchema
                Dim intFile As Integer  'This is just used as a counter to monitor which file is currently being processed.
                Dim intFiles As Integer 'This is the count of the number of files in the results of the call to FindFileNames
                Dim intRecTypes As Integer
                Dim frmImportOptions As frmImportOptions
                Dim strPath As String
                Dim strFile As String
                Dim strError As String

                strFile = info.Name
                strPath = info.DirectoryName
                If strFile = "" Then
                    System.Windows.Forms.MessageBox.Show("No file selected", "Address Finder Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' if multiple files could be selected then FileNames(0) would be the wildcard term
                'So if strFile contains a (*) it's a wildcard term where multiple files can be selected, and needs to be treated differently
                'from the standard file selected.
                If strFile.IndexOf("*") <> -1 Then ' && wildcards allowed
                    If System.Windows.Forms.MessageBox.Show("Do you want to import .CSV files in any sub-directory of " & strPath & "?", "Address Finder Setup", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                        tbl = AddressSetup.FindFileNames(dlgOpen.FileNames, strPath & "\", True)
                    Else ' only want files in this directory
                        intFiles = 0
                        tbl = AddressSetup.FindFileNames(dlgOpen.FileNames, strPath & "\", False)
                    End If
                Else
                    intFiles = 0
                    tbl = AddressSetup.FindFileNames(dlgOpen.FileNames, strPath & "\", False)
                End If

                intFiles = tbl.Rows.Count
                If intFiles = 0 Then
                    System.Windows.Forms.MessageBox.Show("No file(s) selected", "Address Finder Setup")
                    Exit Sub
                Else
                    Dim strMsg2 As String = intFiles & " data files selected for import.  Continue?"

                    If System.Windows.Forms.MessageBox.Show(strMsg2, "Address Finder Setup", MessageBoxButtons.YesNo) = DialogResult.No Then
                        Exit Sub
                    End If
                End If

                frmImportOptions = New frmImportOptions(strDataset)
                frmImportOptions.ShowDialog()
                setupFrm.UseWaitCursor = True
                Application.DoEvents()
                setupFrm.statusText.Text = "Importing " & strDataset & " data ..."

                ' intFile is still 0 here, so the record types are taken from the first selected
                ' file.
                strErrorMsg = NLPG.setNLPGRecTypes(strDataset, tbl.Rows(intFile)("FolderPath").ToString(), tbl.Rows(intFile)("Filename").ToString(), gvABFormat, intRecTypes)

                ' The NLPG routines return their result as text. CBool accepts only "True" or
                ' "False" strings, and any other text throws.
                If Not CBool(strErrorMsg) Then GoTo FinallyClause2

                'This multiplies up the number of files into which the imported file will be split.
                enableProgBar((intFiles * intRecTypes) + 1)
                For intFile = 0 To intFiles - 1 'This starts the loop that processes each file that the user selects.

                    'This splits the original NLPG file into PC, LPI and DC files.
                    strErrorMsg = NLPG.ProcessNLPGFile(strDataset, tbl.Rows(intFile)("FolderPath").ToString(), tbl.Rows(intFile)("Filename").ToString())
                    If Not CBool(strErrorMsg) Then GoTo FinallyClause2
                Next 'End of the loop for each file

                tbl.Clear()

                'extractNLPGRecords will extract the selected LogStatus records from pc, lpi and dc tables
                'and write to flattened record into the AddressPoint table with NLPG fields.
                strErrorMsg = NLPG.extractNLPGRecords(strDataset, gvLogStatusList, gvStateList, gvABFormat)
                If Not CBool(strErrorMsg) Then GoTo FinallyClause2

                'Get the schema from the DEFINITION.csv file
                If strDataset = "NLPG" Then
                    newSchema = PredefinedSchemas.getSchema(strDataset & " " & NLPG.strNPLGVersion, 0) '0 is for NLPG core, 1 for extended.
                Else
                    newSchema = PredefinedSchemas.getSchema(strDataset, 0)
                End If

                ' This is the extra step that the +1 in the bar's maximum allows for.
                My.Forms.frmSetup.progBar.PerformStep()
                'Next update the data type - this marks the source of the data left in the AddrPt table
                If Not updateDataType() Then GoTo FinallyClause2


                'Next perform coordinate multiplication to convert to mm
                If newSchema.getCoordMultiplier() > 1 Then
                    If Not updateCoordinates(newSchema.getCoordMultiplier()) Then GoTo FinallyClause2
                    ' Start and end coordinates are scaled after Easting and Northing. The
                    ' centroid statement then replaces Easting and Northing wherever start
                    ' coordinates exist.
                    If Not updateStartEndCoordinates(newSchema.getCoordMultiplier(), True) Then GoTo FinallyClause2
                End If

                ' This hard wired date format conversion is necessary since the date built into the CSV files is formatted as YYYYMMDD which 
                ' is not recognised by MS DATE data type which likes YYYY-MM-DD
                If newSchema.getDateFormat() = "YYYYMMDD" Then
                    If Not updateDates(newSchema.getDateFormat(), "ChangeDate") Then GoTo FinallyClause2

                End If

                'Next set the NLPG status description
                If Not updateNLPGStatus() Then GoTo FinallyClause2

                'Now that EmptyAddressPoint and AddressPoint have the same structure, copy all of the data into the AddressPoint table
                'before deleting all of the data from the EmptyAddressPoint table.
                If Not copyTo("EmptyAddressPoint", "AddressPoint", strAddPtFlds, strAddPtFlds, "") Then GoTo FinallyClause2

                'Now delete all of the records from the empty address record table.
                strError = deleteFromTable("EmptyAddressPoint", "", "")
                If strError <> "Success" Then
                    showError(strError)
                Else
                    'disable progbar
                    disableProgBar()
                    setupFrm.UseWaitCursor = False
                    setupFrm.statusText.Text = ""
                    indexData(blnCreateIndexes)

                End If

            End If
        End If
FinallyClause2:

        If setupFrm.progBar.Visible = True Then
            disableProgBar()
        End If
        setupFrm.UseWaitCursor = False
        setupFrm.statusText.Text = ""
        Application.DoEvents()

    End Sub


    ''' <summary>
    ''' Imports NTF files. Each file is translated into EmptyAddressPoint, stamped and date-fixed,
    ''' copied into AddressPoint and cleared before the next file.
    ''' </summary>
    Public Sub ImportNTF(ByVal dlgOpen As FileDialog, ByVal blnCreateIndexes As Boolean)
        Dim cmdParam As OleDb.OleDbCommand
        Dim tbl As DataTable
        Dim dtNTFFlds As New DataTable

        If MessageBox.Show("Are you sure? Importing a large amount of data can take a long time. For example importing 100,000 Address Point " & _
                           "records may take up to an hour to complete. Continue? ", "Address Finder Setup", MessageBoxButtons.YesNo) = DialogResult.Yes Then
            ' Together with CheckFileExists and ValidateNames set to False, a "*" name lets the
            ' dialog return a wildcard, which FindFileNames then expands.
            dlgOpen.FileName = "*"
            dlgOpen.DefaultExt = ".NTF"
            dlgOpen.Filter = "NTF files (*.ntf)|*.NTF|Text files (*.txt)|*.txt|All Files (*.*)|*.*"
            dlgOpen.CheckPathExists = True
            dlgOpen.CheckFileExists = False
            dlgOpen.ValidateNames = False
            dlgOpen.Title = "Select NTF file(s) to import"

            If dlgOpen.ShowDialog() = DialogResult.OK Then

                Dim info As New System.IO.FileInfo(dlgOpen.FileNames(0))
                Dim dsTempTable As DataSchema
                Dim intFile As Integer
                Dim intRowsInDataTable As Integer
                Dim ds As OleDb.OleDbDataReader
                Dim strPath As String
                Dim strFile As String
                Dim strError As String

                strFile = info.Name
                strPath = info.DirectoryName
                If strFile = "" Then
                    System.Windows.Forms.MessageBox.Show("No file selected", "Address Finder Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' if multiple files could be selected then FileNames(0) would be the wildcard term
                If strFile.IndexOf("*") <> -1 Then ' && wildcards allowed 
                    If System.Windows.Forms.MessageBox.Show("Do you want to import .NTF files in any sub-directory of " & strPath & "?", "Address Finder Setup", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                        tbl = FindFileNames(dlgOpen.FileNames, strPath, True)
                    Else ' only want ntf files in this directory 
                        tbl = FindFileNames(dlgOpen.FileNames, strPath, False)
                    End If
                Else ' only one file selected, but may be with full path.
                    tbl = FindFileNames(dlgOpen.FileNames, strPath, False)
                End If

                intRowsInDataTable = tbl.Rows.Count

                If intRowsInDataTable = 0 Then
                    System.Windows.Forms.MessageBox.Show("No file(s) selected", "Address Finder Setup")
                    Exit Sub
                Else
                    Dim strMsg2 As String = intRowsInDataTable & " data files selected for import.  Continue?"
                    If System.Windows.Forms.MessageBox.Show(strMsg2, "Address Finder Setup", MessageBoxButtons.YesNo) = DialogResult.No Then
                        Exit Sub
                    End If

                End If

                ' read the NTF fields from the database into data table
                cmdParam = New OleDb.OleDbCommand("Select NTF, FieldName, Index from AddressFieldsToIndex where NTF <> ''", dbCon)
                ' Only rows with a non-empty NTF code are loaded. Each pairs a two-character NTF
                ' key with an EmptyAddressPoint field name.
                Try
                    dbCon.Open()
                    ds = cmdParam.ExecuteReader
                    dtNTFFlds.Load(ds)
                    ds.Close()
                    dbCon.Close()
                Catch ex As Exception
                    If dbCon.State = ConnectionState.Open Then
                        dbCon.Close()
                    End If
                    MessageBox.Show("Could not read NTF fields from database", "Address Finder Setup")
                    Exit Sub
                End Try

                setupFrm.UseWaitCursor = True
                setupFrm.statusText.Text = "Importing Address Point data ..."
                enableProgBar(intRowsInDataTable)

                For intFile = 0 To intRowsInDataTable - 1

                    'TranslateNTF reads the NTF file and writes its records into the EmptyAddressPoint table.
                    If Not TranslateNTF(tbl.Rows(intFile).Item("FolderPath") & "\" & tbl.Rows(intFile).Item("FileName"), dtNTFFlds) Then GoTo FinallyClause

                    If Not updateDataType() Then GoTo FinallyClause

                    dsTempTable = PredefinedSchemas.getSchema("Address Point", -1)

                    If Not updateDates(dsTempTable.getDateFormat(), "ChangeDate") Then GoTo FinallyClause
                    If Not updateDates(dsTempTable.getDateFormat(), "RMVersion") Then GoTo FinallyClause

                    ' The rows of this file go to AddressPoint, and EmptyAddressPoint is cleared
                    ' so the next file's updates touch only its own rows.
                    If Not copyTo("EmptyAddressPoint", "AddressPoint", "", "", "") Then GoTo FinallyClause
                    strError = deleteFromTable("EmptyAddressPoint", "", "")


                    If strError <> "Success" Then
                        showError(strError)
                        GoTo FinallyClause
                    End If
                    setupFrm.progBar.PerformStep()
                    Application.DoEvents()

                Next intFile

                tbl.Clear()
                disableProgBar()
                indexData(blnCreateIndexes)

            End If
        End If

FinallyClause:
        'Reset the setup form.
        If setupFrm.progBar.Visible = True Then
            disableProgBar()
        End If
        setupFrm.UseWaitCursor = False
        setupFrm.statusText.Text = ""
        Application.DoEvents()

    End Sub 'Import NTF

    ''' <summary>
    ''' Imports GML or XML files using a user-chosen definition file. ProcessXML fills
    ''' EmptyAddressPoint for each file, and the rows are fixed and copied one file at a time.
    ''' </summary>
    Public Sub ImportXML(ByVal dlgOpen As FileDialog, ByVal blnCreateIndexes As Boolean, ByVal strDataset As String)

        Dim tbl As DataTable
        Dim info As System.IO.FileInfo
        Dim newSchema As DataSchema
        Dim intFile As Integer
        Dim intRowsInDataTable As Integer

        Dim frmSchema As New frmSchema
        If MessageBox.Show("Are you sure? Importing a large amount of data can take a long time. For example importing 100,000 " & strDataset & _
                           " records may take up to an hour to complete. Continue? ", "Address Finder Setup", MessageBoxButtons.YesNo) = DialogResult.Yes Then

            If frmSchema.ShowDialog() = DialogResult.OK Then

                Dim strPath As String
                Dim strFile As String
                Dim strError As String

                Dim strXSDSchema As String = frmSchema.strSchema
                'strXSDSchema points to the user selected XML schema file
                dlgOpen.FileName = ""
                dlgOpen.DefaultExt = ".*"
                dlgOpen.Filter = "GML files (*.gml)|*.gml|XML files (*.xml)|*.xml|All Files (*.*)|*.*"
                dlgOpen.Title = "Select file(s) to import"

                If dlgOpen.ShowDialog() = DialogResult.OK Then
                    'This handles the case where a path to a single or wildcard filename has been selected.
                    info = New System.IO.FileInfo(dlgOpen.FileNames(0))
                    strPath = info.DirectoryName
                    strFile = info.Name

                    If strFile = "" Then
                        System.Windows.Forms.MessageBox.Show("No file selected", "Address Finder Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    ' if multiple files could be selected then FileNames(0) would be the wildcard
                    If strFile.IndexOf("*") <> -1 Then ' && wildcards allowed
                        If System.Windows.Forms.MessageBox.Show("Do you want to import .CSV files in any sub-directory of " & strPath & "?", "Address Finder Setup", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                            tbl = FindFileNames(dlgOpen.FileNames, strPath, True)
                        Else ' only want files in this directory
                            tbl = FindFileNames(dlgOpen.FileNames, strPath, False)

                        End If
                    Else ' only one file selected, but may be with full path.
                        tbl = FindFileNames(dlgOpen.FileNames, strPath, False)
                    End If

                    intRowsInDataTable = tbl.Rows.Count
                    If intRowsInDataTable = 0 Then
                        System.Windows.Forms.MessageBox.Show("No file(s) selected", "Address Finder Setup", _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else
                        Dim strMsg2 As String = intRowsInDataTable & " data files selected for import.  Continue?"

                        If System.Windows.Forms.MessageBox.Show(strMsg2, "Address Finder Setup", MessageBoxButtons.YesNo) = DialogResult.No Then
                            Exit Sub
                        End If
                    End If

                    setupFrm.UseWaitCursor = True
                    setupFrm.statusText.Text = "Importing " & strDataset & " data ..."
                    enableProgBar(intRowsInDataTable)

                    ' Only the filter, multiplier and date format are read here, and the definition file maps the
                    ' fields, so the combined layout (0) serves the split formats (AddressBase Plus and Premium).
                    newSchema = PredefinedSchemas.getSchema(strDataset, 0)

                    For intFile = 0 To intRowsInDataTable - 1
                        'Delete any data in the EmptyAddressPoint table if there is any.
                        strError = deleteFromTable("EmptyAddressPoint", "", "")

                        If strError <> "Success" Then
                            showError(strError)
                            GoTo FinallyClause2
                        End If

                        Dim strFileNm As String = tbl.Rows(intFile).Item("FolderPath").ToString() & "\" & tbl.Rows(intFile).Item("Filename").ToString()
                        ' EmptyAddressPoint was cleared just above. ProcessXML reads its column
                        ' layout, so at this point it holds no rows.
                        ProcessXML(strXSDSchema, strFileNm, newSchema.getFilter()) 'This creates data in the EmptyAddressPoint table.

                        If Not updateDataType() Then GoTo FinallyClause2

                        If newSchema.getCoordMultiplier() > 1 Then
                            'This is for imported xml datasets that require conversion from metres to mm
                            If Not updateCoordinates(newSchema.getCoordMultiplier()) Then GoTo FinallyClause2
                            If Not updateStartEndCoordinates(newSchema.getCoordMultiplier(), True) Then GoTo FinallyClause2
                        End If

                        'Update the ChangeDate to be in MS ACCESS date format
                        If Not updateDates(newSchema.getDateFormat(), "ChangeDate") Then GoTo FinallyClause2

                        'Copy the data to the AddressPoint table from EmptyAddressPoint.
                        If Not copyTo("EmptyAddressPoint", "AddressPoint", "", "", "") Then GoTo FinallyClause2
                        ' A coordinate multiplier above 1 scales Easting and Northing, then start
                        ' and end coordinates with a centroid, as for NLPG.
                        strError = deleteFromTable("EmptyAddressPoint", "", "")


                        If strError <> "Success" Then
                            showError(strError)
                            GoTo FinallyClause2
                        End If

                        setupFrm.progBar.PerformStep()
                        Application.DoEvents()

                    Next intFile

                    tbl.Clear()

                    disableProgBar()
                    indexData(blnCreateIndexes)

                End If
            End If
        End If

FinallyClause2:

        If setupFrm.progBar.Visible = True Then
            disableProgBar()
        End If
        setupFrm.UseWaitCursor = False
        setupFrm.statusText.Text = ""
        Application.DoEvents()

    End Sub 'Import XML

    ''' <summary>
    ''' intImported of -1 omits the imported count, and skipped counts appear only when above 0.
    ''' With blnCreateIndexes the data is indexed without asking.
    ''' </summary>
    Public Sub indexData(ByVal blnCreateIndexes As Boolean, Optional ByVal intImported As Integer = -1, Optional ByVal intSkipped As Integer = -1)
        'When finished, ask user if they want to index data now
        Dim strMsg As String

        If blnCreateIndexes Then
            CreateAddressIndex()
            setupFrm.UseWaitCursor = False
            strMsg = "Import and indexing completed at " & DateTime.Now.ToShortTimeString() & "!"
            If intImported <> -1 Then strMsg = strMsg & " " & intImported & " records imported."
            If intSkipped > 0 Then strMsg = strMsg & " " & intSkipped & " records skipped."
            MessageBox.Show(strMsg, "Address Finder Setup")
        ElseIf MessageBox.Show("Do you want to index the imported address data now?", "Address Finder Setup", MessageBoxButtons.YesNo) = DialogResult.Yes Then
            CreateAddressIndex()
            setupFrm.UseWaitCursor = False
            strMsg = "Import and indexing completed at " & DateTime.Now.ToShortTimeString() & "!"
            If intImported <> -1 Then strMsg = strMsg & " " & intImported & " records imported."
            If intSkipped > 0 Then strMsg = strMsg & " " & intSkipped & " records skipped."
            MessageBox.Show(strMsg, "Address Finder Setup")
        Else
            setupFrm.UseWaitCursor = False
            strMsg = "Import completed at " & DateTime.Now.ToShortTimeString() & " - you must index the data before you can use it."
            If intImported <> -1 Then strMsg = strMsg & " " & intImported & " records imported."
            If intSkipped > 0 Then strMsg = strMsg & " " & intSkipped & " records skipped."
            MessageBox.Show(strMsg, "Address Finder Setup")
        End If
    End Sub

    ''' <summary>
    ''' Reads the definition file strSchema to learn the record element and field paths, then reads
    ''' every record of strXMLFile into a DataTable. Records failing strFilter are removed, and the
    ''' rest are appended to EmptyAddressPoint.
    ''' </summary>
    Public Sub ProcessXML(ByVal strSchema As String, ByVal strXMLFile As String, ByVal strFilter As String)

        Dim db As DAO.Database
        ' Row 1 holds the XPath below the record element, row 2 the target column, row 3 a second
        ' target column, row 4 a separator and row 5 a multiplier. Up to 50 fields are held at
        ' indexes 1 to 50.
        Dim schema(5, 50) As String
        'schema holds the XML structure being imported, this helps find data in the GML files being imported.
        'It holds for each field both the structure needed to tell the function where to find data in the GML file 
        'as well as the field that needs to be written to in the table that routine processes into.
        Dim row1 As DataRow
        Dim nod As XmlNode
        Dim level1Counter, level2Counter, level3Counter, level4Counter, level5Counter, level6Counter As Integer
        Dim intNodeCount As Integer
        Dim nodLevel1, nodLevel2, nodLevel3, nodLevel4, nodLevel5 As XmlNode
        Dim xmlDocument As XmlDocument = New XmlDocument()
        Dim dtFromXML As DataTable = New DataTable
        Dim dBEng As DAO.DBEngine = New DAO.DBEngine

        ' Whitespace text nodes are kept, so child indexes and child counts below include them.
        xmlDocument.PreserveWhitespace = True
        ' With no resolver, loading does not fetch external DTDs or entities.
        xmlDocument.XmlResolver = Nothing

        Dim fSymbPlusPosn As Integer
        Dim fSymbMinusPosn As Integer
        Dim fSymbMultPosn As Integer

        Dim xmlPreamble As System.Xml.XmlNode
        Dim xmlPrmbLevel1 As String
        Dim nsmgr As XmlNamespaceManager
        Dim cmdEmptyAddrPt As OleDb.OleDbCommand
        Dim dataReader As OleDb.OleDbDataReader
        Dim rs As DAO.Recordset

        Dim strTempFld As String
        Dim strDefinition As String
        Dim nodeListLevel1 As XmlNodeList

        ' == open & load XML file into xmlDocument
        Try
            xmlDocument.Load(strSchema)
        Catch ex As Exception
            MessageBox.Show("Failed to load xml data from file: " & strSchema)
            Exit Sub
        End Try

        ' == Create the namespace manager, & add all namespaces to it
        ' get first node; the preamble, in the xml file to declare the namespaces
        xmlPreamble = xmlDocument.FirstChild

        nsmgr = New XmlNamespaceManager(xmlDocument.NameTable)
        If Not xmlPreamble.Attributes Is Nothing Then
            For level2Counter = 0 To (xmlPreamble.Attributes.Count - 1)
                ' A name longer than 5 characters is needed, so the bare default "xmlns" is never
                ' registered. Namespaced names in the definition must use prefixes.
                If xmlPreamble.Attributes(level2Counter).Name.Length > 5 AndAlso xmlPreamble.Attributes(level2Counter).Name.Substring(0, 5) = "xmlns" Then
                    nsmgr.AddNamespace(xmlPreamble.Attributes(level2Counter).LocalName, xmlPreamble.Attributes(level2Counter).FirstChild.Value)
                End If
            Next
        End If

        ' The last child of the document is the root element. Its name is the root to look for in
        ' the data file.
        xmlPreamble = xmlDocument.LastChild

        ' add all other namespaces
        If Not xmlPreamble.Attributes Is Nothing Then
            For level2Counter = 0 To (xmlPreamble.Attributes.Count - 1)
                If xmlPreamble.Attributes(level2Counter).Name.Length > 5 AndAlso xmlPreamble.Attributes(level2Counter).Name.Substring(0, 5) = "xmlns" Then
                    nsmgr.AddNamespace(xmlPreamble.Attributes(level2Counter).LocalName, xmlPreamble.Attributes(level2Counter).FirstChild.Value)
                End If
            Next
        End If

        ' == Extract the 1st Header data for search from XML
        ' defined XML file must be in format:
        '   <Level 1 node>
        '     <Level 2 node>
        '       <Level 3 node>
        '         <Level 4 node>
        '           Header Name = field name in XML file
        '           Header Attribute = System datatype
        '         </Level 4 node>
        '       </Level 3 node>
        '     </Level 2 node>
        '   </Level 1 node>
        ' xmlPrmbLevel1 is the real Level 1 node

        xmlPrmbLevel1 = xmlPreamble.Name

        ' Item(1) is the first element only when the root's first child node is whitespace, as
        ' with an indented file.
        nod = xmlPreamble.ChildNodes.Item(1)

        ' only want to go one level down, the preamble will be selected and searched each time through the record set
        Try
            ' This element's name is the record element selected in the data file, and its
            ' children describe the fields.
            strTempFld = nod.Name

            ' set back to root node of nodes we want
            nod = xmlPreamble.SelectSingleNode(strTempFld, nsmgr)
            ' if the XML header node doesn't exist, no point in processing data
            If nod Is Nothing Then GoTo TheNextLine

            level1Counter = 0

            For level2Counter = 0 To (nod.ChildNodes.Count - 1)
                nodLevel1 = nod.ChildNodes.Item(level2Counter)
                If nodLevel1 Is Nothing Then Exit For
                If nodLevel1.ChildNodes.Count > 0 Then 'Here we split the schema header into its components at the lower node levels.
                    ' An element with exactly one child node is taken as a leaf. Its text is the
                    ' field definition, and its path, up to five levels deep, is recorded.
                    If nodLevel1.ChildNodes.Count = 1 Then
                        level1Counter += 1
                        schema(1, level1Counter) = nodLevel1.Name
                        schema(2, level1Counter) = nodLevel1.InnerText
                    Else
                        For level3Counter = 0 To (nodLevel1.ChildNodes.Count - 1) Step 1
                            nodLevel2 = nodLevel1.ChildNodes.Item(level3Counter)
                            If nodLevel2 Is Nothing Then Exit For
                            If nodLevel2.ChildNodes.Count > 0 Then
                                If nodLevel2.ChildNodes.Count = 1 Then
                                    level1Counter += 1
                                    schema(1, level1Counter) = nodLevel1.Name & "/" & nodLevel2.Name 'Here we set up the XML node path to the specific field.
                                    schema(2, level1Counter) = nodLevel2.InnerText
                                Else
                                    For level4Counter = 0 To (nodLevel2.ChildNodes.Count - 1)
                                        nodLevel3 = nodLevel2.ChildNodes.Item(level4Counter)
                                        If nodLevel3 Is Nothing Then Exit For
                                        If nodLevel3.ChildNodes.Count > 0 Then
                                            If nodLevel3.ChildNodes.Count = 1 Then
                                                level1Counter += 1
                                                schema(1, level1Counter) = nodLevel1.Name & "/" & _
                                                    nodLevel2.Name & "/" & nodLevel3.Name
                                                schema(2, level1Counter) = nodLevel3.InnerText
                                            Else
                                                For level5Counter = 0 To (nodLevel3.ChildNodes.Count - 1)
                                                    nodLevel4 = nodLevel3.ChildNodes.Item(level5Counter)
                                                    If nodLevel4 Is Nothing Then Exit For
                                                    If nodLevel4.ChildNodes.Count > 0 Then
                                                        If nodLevel4.ChildNodes.Count = 1 Then
                                                            level1Counter += 1
                                                            schema(1, level1Counter) = nodLevel1.Name & "/" & _
                                                                nodLevel2.Name & "/" & nodLevel3.Name & "/" & _
                                                                nodLevel4.Name
                                                            schema(2, level1Counter) = nodLevel4.InnerText
                                                        Else
                                                            For level6Counter = 0 To (nodLevel4.ChildNodes.Count - 1)
                                                                nodLevel5 = nodLevel4.ChildNodes.Item(level6Counter)
                                                                If nodLevel5 Is Nothing Then Exit For
                                                                If nodLevel5.ChildNodes.Count > 0 Then
                                                                    If nodLevel5.ChildNodes.Count = 1 Then
                                                                        level1Counter += 1
                                                                        schema(1, level1Counter) = nodLevel1.Name & "/" & _
                                                                            nodLevel2.Name & "/" & nodLevel3.Name & "/" & _
                                                                            nodLevel4.Name & "/" & nodLevel5.Name
                                                                        schema(2, level1Counter) = nodLevel5.InnerText
                                                                    End If
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            Next

        Catch ex As Exception
            showError("The XML schema is invalid. Please ensure it does not end with a blank line.")
            ' this has to have created an error in the defined XML data
            '  or an invalid value putting the name of the child node
            Exit Sub
        End Try

TheNextLine:
        ' == Split each field definition at its ":" separators
        For level2Counter = 1 To level1Counter
            ' A definition without ":" is just a target column name. With ":" it holds the four
            ' parts described for rows 2 to 5.
            fSymbPlusPosn = -1
            strDefinition = schema(2, level2Counter)

            fSymbPlusPosn = strDefinition.IndexOf(":")
            If fSymbPlusPosn <> -1 Then
                schema(2, level2Counter) = strDefinition.Substring(0, fSymbPlusPosn)
                fSymbMinusPosn = strDefinition.IndexOf(":", fSymbPlusPosn + 1)
                If fSymbMinusPosn = -1 Then
                    ' if only one char to check, it must be for data type, return an error
                    MessageBox.Show("Incorrect definition at " & schema(1, level2Counter) & " " & strDefinition)
                    Exit Sub
                End If
                schema(3, level2Counter) = strDefinition.Substring(fSymbPlusPosn + 1, fSymbMinusPosn - fSymbPlusPosn - 1)
                fSymbMultPosn = 0
                fSymbMultPosn = strDefinition.IndexOf(":", fSymbMinusPosn + 1)
                If fSymbMultPosn = -1 Then
                    ' if only one char to check, it must be for data type, return an error
                    MessageBox.Show("Incorrect definition at " & schema(1, level2Counter) & " " & strDefinition)
                    Exit Sub
                Else
                    schema(4, level2Counter) = strDefinition.Substring(fSymbMinusPosn + 1, fSymbMultPosn - fSymbMinusPosn - 1)
                    schema(5, level2Counter) = strDefinition.Substring(fSymbMultPosn + 1, strDefinition.Length - fSymbMultPosn - 1)
                End If
            End If
        Next level2Counter


        ' == Create a Data Table with same field headers as the EmptyAddressPoint table
        cmdEmptyAddrPt = New OleDb.OleDbCommand("Select * from EmptyAddressPoint", dbCon)
        ' Only the column layout is wanted here. The columns come in EmptyAddressPoint order,
        ' which the write loop below relies on.
        Try
            dbCon.Open()

            dataReader = cmdEmptyAddrPt.ExecuteReader
            'Create the temp table by copying the schema from the EmptyAddressPoint table.
            dtFromXML.Load(dataReader)
            dbCon.Close()
        Catch ex As Exception
            If dbCon.State = ConnectionState.Open Then dbCon.Close()
            XG_Error(gvDebug, ex.Message, ex.GetHashCode, My.Application.Info.ProductName, "ProcessXML", "")
            Exit Sub
        End Try

        'Add a filter field to the temp table so that it can be used to filter out records before writing to empty address point.
        dtFromXML.Columns.Add("Filter", GetType(String))

        ' == Extract the data
        strSchema = strXMLFile

        Try
            xmlDocument.Load(strSchema)
        Catch ex As Exception
            showError("Failed to load xml data from file.")
            Exit Sub
        End Try

        ' The data file's root is found by the definition root's name, and its record elements by
        ' the record name.
        xmlPreamble = xmlDocument.SelectSingleNode(xmlPrmbLevel1, nsmgr)
        ' select all records from a header table (loaded from XML preamble)
        ' one by one select each record to match header & value
        nodeListLevel1 = xmlPreamble.SelectNodes(strTempFld, nsmgr)

        'This loop runs through each node in the XML file to search for the required fields and write them to the temp table dtFromXML
        'previously loaded with the schema fields.
        Try
            If Not nodeListLevel1 Is Nothing Then
                intNodeCount = 0
                For Each nod In nodeListLevel1
                    row1 = dtFromXML.NewRow
                    intNodeCount += 1
                    For level2Counter = 1 To level1Counter
                        ' scans for specific nodes (fields) in XML file & inputs matching data into dtFromXML table.
                        nodLevel1 = nod.SelectSingleNode(schema(1, level2Counter), nsmgr)
                        ' A field missing from a record leaves that column null.
                        If nodLevel1 Is Nothing Then Continue For
                        If schema(4, level2Counter) Is Nothing Then
                            ' "Coords" values are split on commas and "Position" values on spaces.
                            ' The first number is Easting and the second Northing, so "412345.6
                            ' 123456.7" gives 412345.6 and 123456.7.
                            If schema(2, level2Counter) = "Coords" Or schema(2, level2Counter) = "Position" Then
                                Dim arrCoord() As String
                                If schema(2, level2Counter) = "Coords" Then
                                    arrCoord = nodLevel1.InnerText.Split(","c)
                                Else
                                    arrCoord = nodLevel1.InnerText.Split(" "c)
                                End If
                                row1.Item("Easting") = CDbl(arrCoord(0))
                                row1.Item("Northing") = CDbl(arrCoord(1))
                            Else
                                row1.Item(schema(2, level2Counter)) = nodLevel1.InnerText
                            End If
                        Else
                            ' With a separator defined, the node text is split around it into two
                            ' target columns. Each part is multiplied by row 5 when a multiplier
                            ' is given.
                            fSymbPlusPosn = nodLevel1.InnerText.IndexOf(schema(4, level2Counter))
                            If fSymbPlusPosn = -1 Then
                                row1.Item(schema(2, level2Counter)) = nodLevel1.InnerText
                            Else
                                If schema(5, level2Counter) = "" Then
                                    row1.Item(schema(2, level2Counter)) = nodLevel1.InnerText.Substring(0, fSymbPlusPosn)
                                    row1.Item(schema(3, level2Counter)) = nodLevel1.InnerText.Substring(fSymbPlusPosn + 1, nodLevel1.InnerText.Length - fSymbPlusPosn - 1)
                                Else
                                    row1.Item(schema(2, level2Counter)) = CDbl(nodLevel1.InnerText.Substring(0, fSymbPlusPosn)) * CDbl(schema(5, level2Counter))
                                    row1.Item(schema(3, level2Counter)) = CDbl(nodLevel1.InnerText.Substring(fSymbPlusPosn + 1, nodLevel1.InnerText.Length - fSymbPlusPosn - 1)) * CDbl(schema(5, level2Counter))
                                End If
                            End If
                        End If
                    Next
                    dtFromXML.Rows.Add(row1)


                Next
            End If
        Catch ex As Exception
            showError(ex.Message)
            Exit Sub
        End Try

        ' all data has been read from GML file and stored in datatable dtFromXML with same structure as the Empty Address table.
        ' use DAO to write the records to the EmptyAddressPoint table

        'Here we filter out unwanted data from dtFromXML
        If Not strFilter = "" Then
            'change the filter quotes to DAO format
            strFilter = strFilter.Replace(Convert.ToChar(34), "'")

            'The DAO select method does not appear to recognise the filter, so we must change 'Filter' in the strFilter to 'Not Filter',
            'so that we remove the records that should not be selected.
            ' e.g. "Filter = 'ADDRESSPOINT'" should be "Not Filter = 'ADDRESSPOINT'"
            strFilter = "Not Filter " & strFilter.Substring(strFilter.IndexOf(" ") + 1)
            'Remove the rows that should not be selected from dtFromXML
            Dim currentRowFromXML As DataRow
            ' Select returns an array, so removing rows inside this loop does not disturb the
            ' iteration. The filter's first word is replaced by "Not Filter", so the filter must
            ' start with the Filter column.
            For Each currentRowFromXML In dtFromXML.Select(strFilter)
                dtFromXML.Rows.Remove(currentRowFromXML)
            Next
        End If

        'the temp table now holds all the records that should be imported into the ADDRESS table

        Try
            db = dBEng.Workspaces(0).OpenDatabase(gvDataBaseName, , , )
            rs = db.OpenRecordset("EmptyAddressPoint", , , )

            'Here we copy all of the data from the XML file held in dtFromXML into the EmptyAddressPoint table
            For Each row1 In dtFromXML.Rows

                rs.AddNew()

                ' The last column is the added Filter column, so it is not written. Every other
                ' column goes to the field at the same position.
                For level2Counter = 0 To (dtFromXML.Columns.Count - 2)
                    'Check that there is a value in this column for this row
                    If Not System.Convert.IsDBNull(row1.Item(level2Counter)) Then
                        'write the current value held in the temp table into the equivalent column in the Address Point table.
                        rs.Fields(level2Counter).Value = row1.Item(level2Counter)
                    End If


                Next

                rs.Update()

            Next

            rs.Close()
            db.Close()
        Catch ex As Exception
            Try
                db.Close()
            Catch ex1 As Exception
            End Try
            MessageBox.Show(ex.GetHashCode & " - " & ex.Message, "Address Finder Setup")
            MessageBox.Show("An error has occurred during XML translation - Import stopped - file " & strXMLFile & " may be incorrect format.", "Address Finder Setup")
        End Try


    End Sub

    ''' <summary>
    ''' Closes both shared connections if they are open, so a caller that reports through here
    ''' leaves them closed. It also clears the wait cursor.
    ''' </summary>
    Public Sub showError(ByVal errorMsg As String)

        If Not dbCon Is Nothing Then
            If dbCon.State = ConnectionState.Open Then
                dbCon.Close()
            End If
        End If
        If Not dbCustomCon Is Nothing Then
            If dbCustomCon.State = ConnectionState.Open Then
                dbCustomCon.Close()
            End If
        End If

        setupFrm.UseWaitCursor = False
        MessageBox.Show(errorMsg, "Address Finder Setup", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)

    End Sub

    ''' <summary>
    ''' Reads one NTF file and appends one EmptyAddressPoint record per "14" record. Errors are
    ''' shown here, and False is returned so that the caller stops the import.
    ''' </summary>
    Public Function TranslateNTF(ByVal strNTFFile As String, ByVal dtFieldList As DataTable) As Boolean
        Dim fieldKey As String
        Dim db As DAO.Database
        Dim dBEng As DAO.DBEngine = New DAO.DBEngine
        Dim valueEnd As Integer
        Dim row As Integer

        ' Index 0 is unused and indexes 1 and 2 hold X and Y. At most 18 more fields can be
        ' declared by "40" records before the array overflows.
        Dim NTF_Fields(20) As NTF_Fields_Type

        Dim numberOfFields As Integer
        Dim fieldIndex As Integer
        Dim fieldValue(20) As String
        Dim rs As DAO.Recordset
        Dim reader As System.IO.StreamReader = Nothing
        Dim intOffSet As Integer
        Dim strRecord As String
        Dim strReadNTF As String

        Try
            db = dBEng.Workspaces(0).OpenDatabase(gvDataBaseName, , , )
            rs = db.OpenRecordset("EmptyAddressPoint", , , )

            ' the coordinate fields are always present
            NTF_Fields(1).Key = "X"
            NTF_Fields(1).Len = 8
            NTF_Fields(1).Desc = "Easting"
            NTF_Fields(2).Key = "Y"
            NTF_Fields(2).Len = 8
            NTF_Fields(2).Desc = "Northing"

            numberOfFields = 2

            reader = New System.IO.StreamReader(strNTFFile)
            While Not reader.EndOfStream
                ' get the next record from file
                strRecord = ""
                Do
                    strReadNTF = reader.ReadLine
                    'strReadNTF is the content of a line
                    If strReadNTF > "" Then
                        If strRecord <> "" Then
                            strRecord = strRecord.Substring(0, strRecord.Length - 2) & strReadNTF.Substring(2)
                        Else
                            strRecord = strReadNTF
                        End If
                    End If
                Loop Until strRecord.Substring(strRecord.Length - 2, 2) = "0%"

                If strRecord.Substring(0, 2) = "40" Then
                    ' add an NTF field to the list
                    numberOfFields += 1
                    NTF_Fields(numberOfFields).Key = strRecord.Substring(2, 2)
                    ' Three blanks in the length columns mean a variable-length field. The
                    ' description starts at character 12.
                    If strRecord.Substring(4, 3) = "   " Then
                        NTF_Fields(numberOfFields).Len = 0
                    Else
                        NTF_Fields(numberOfFields).Len = CInt(strRecord.Substring(4, 3))
                    End If
                    NTF_Fields(numberOfFields).Desc = strRecord.Substring(12)
                End If

                If strRecord.Substring(0, 2) = "21" Then

                    ' extract location from header record
                    fieldValue(1) = CDbl(strRecord.Substring(13, 8))
                    ' Easting and northing are the 8 characters at offsets 13 and 21. They are
                    ' parsed as Double and stored back as text.
                    fieldValue(2) = CDbl(strRecord.Substring(21, 8))
                End If

                intOffSet = 0

                ' The first 8 characters are dropped, and the rest is read as pairs of a
                ' two-character key followed by a value, up to the "0%" terminator.
                If strRecord.Substring(0, 2) = "14" Then
                    ' shear off the record number & dump it
                    strRecord = strRecord.Substring(8, strRecord.Length - 8)
                    fieldKey = strRecord.Substring(intOffSet, 2)
                    intOffSet = intOffSet + 2

                    Do Until fieldKey = "0%"
                        fieldIndex = 1
                        ' Keys are searched from index 1. A key that no earlier "40" record
                        ' declared runs the search past the declared fields, and the file ends in
                        ' the error handler below.
                        Do Until fieldKey = NTF_Fields(fieldIndex).Key
                            fieldIndex = fieldIndex + 1
                        Loop

                        ' A length of 0 marks a variable-length value ended by a backslash.
                        ' Otherwise the value is exactly Len characters. Either way the next two
                        ' characters are the next key. For example, a key with Len 8 moves the
                        ' offset on by 8 and then by 2 more for the next key.
                        If NTF_Fields(fieldIndex).Len > 0 Then
                            ' value is fixed length
                            fieldValue(fieldIndex) = strRecord.Substring(intOffSet, NTF_Fields(fieldIndex).Len)
                            intOffSet = intOffSet + NTF_Fields(fieldIndex).Len
                        Else
                            ' value is variable length, terminated by  "\"
                            valueEnd = strRecord.IndexOf("\", intOffSet)
                            fieldValue(fieldIndex) = strRecord.Substring(intOffSet, valueEnd - intOffSet)
                            intOffSet = valueEnd + 1
                        End If

                        fieldKey = strRecord.Substring(intOffSet, 2)
                        intOffSet = intOffSet + 2
                    Loop


                    rs.AddNew()

                    For row = 0 To dtFieldList.Rows.Count - 1

                        ' find required field
                        fieldIndex = 1
                        ' Every NTF code in AddressFieldsToIndex must be declared in the file, or
                        ' this search runs past the declared fields.
                        Do While dtFieldList.Rows(row)("NTF") <> NTF_Fields(fieldIndex).Key
                            fieldIndex = fieldIndex + 1
                        Loop
                        ' Empty values leave the target field untouched, so it stays at its table
                        ' default.
                        If fieldValue(fieldIndex) > "" Then
                            rs.Fields(dtFieldList.Rows(row)("FieldName")).Value = fieldValue(fieldIndex)
                        End If
                    Next
                    rs.Update()
                    ' Every value is cleared after each "14" record, including the coordinates
                    ' taken from a "21" record. A "21" record's location therefore reaches only
                    ' the next "14" record.
                    Array.Clear(fieldValue, 0, fieldValue.Length)
                End If

            End While

            rs.Close()
            db.Close()
            reader.Close()
            Return True

        Catch ex As Exception
            Try
                db.Close()
            Catch ex1 As Exception
            End Try
            If Not reader Is Nothing Then reader.Close()
            MessageBox.Show(ex.GetHashCode & " - " & ex.Message, "Address Finder Setup")
            MessageBox.Show("An error has occurred during NTF translation - Import stopped - file " & strNTFFile & " may be incorrect format.", "Address Finder Setup")
            Return False
        End Try

    End Function

    Public Function updateCoordinates(ByVal intCoordMultiplier As Integer) As Boolean

        Dim cmdUpdCoords As OleDb.OleDbCommand
        Dim strUpdCoords As String

        'Update Easting and Northing fields of the ADDRESS table if required
        ' for example multiply by 1000 to change metres to mm
        strUpdCoords = "UPDATE EmptyAddressPoint SET Easting = (Easting * " & intCoordMultiplier & "), "
        strUpdCoords = strUpdCoords & "Northing = (Northing * " & intCoordMultiplier & ")"
        ' Every row of EmptyAddressPoint is scaled. Rows from an earlier file must be gone first,
        ' or they are multiplied again. For example, a multiplier of 1000 turns 412345.6 into
        ' 412345600.
        Try
            dbCon.Open()
            cmdUpdCoords = New OleDb.OleDbCommand(strUpdCoords, dbCon)
            cmdUpdCoords.ExecuteNonQuery()
            dbCon.Close()
            updateCoordinates = True
        Catch ex As Exception
            If dbCon.State = System.Data.ConnectionState.Open Then dbCon.Close()
            showError(ex.GetHashCode & " - " & ex.Message)
            updateCoordinates = False
        End Try


    End Function

    Public Function updateStartEndCoordinates(ByVal intCoordMultiplier As Integer, ByVal blnCentroid As Boolean) As Boolean

        Dim cmdUpdCoords As OleDb.OleDbCommand
        Dim strCentrdCoords As String
        Dim strUpdCoords As String

        'Update start and end coordinates of the ADDRESS table if required
        ' for example multiply by 1000 to change metres to mm
        strUpdCoords = "UPDATE EmptyAddressPoint SET Start_Easting = (Start_Easting * " & intCoordMultiplier & "), "
        strUpdCoords = strUpdCoords & "Start_Northing = (Start_Northing * " & intCoordMultiplier & "), "
        strUpdCoords = strUpdCoords & "End_Easting = (End_Easting * " & intCoordMultiplier & "), "
        strUpdCoords = strUpdCoords & "End_Northing = (End_Northing * " & intCoordMultiplier & ")"
        ' The centroid is set only where Start_Easting and Start_Northing are both present. Other
        ' rows keep the Easting and Northing they already have. It runs after the scaling, so the
        ' start and end coordinates it averages are already multiplied.
        strCentrdCoords = "UPDATE EmptyAddressPoint SET Easting = ((Start_Easting + End_Easting)/2), "
        strCentrdCoords = strCentrdCoords & "Northing = ((Start_Northing + End_Northing)/2) "
        strCentrdCoords = strCentrdCoords & "WHERE " & _
                          "Start_Easting is not null and " & _
                          "Start_Northing is not null"
        Try
            dbCon.Open()
            cmdUpdCoords = New OleDb.OleDbCommand(strUpdCoords, dbCon)
            cmdUpdCoords.ExecuteNonQuery()
            ' The scaling runs before the centroid statement on the same open connection.
            If blnCentroid Then
                cmdUpdCoords.CommandText = strCentrdCoords
                cmdUpdCoords.ExecuteNonQuery()
            End If
            dbCon.Close()
            updateStartEndCoordinates = True
        Catch ex As Exception
            If dbCon.State = System.Data.ConnectionState.Open Then dbCon.Close()
            showError(ex.GetHashCode & " - " & ex.Message)
            updateStartEndCoordinates = False
        End Try


    End Function

    ''' <summary>
    ''' Marks every row in EmptyAddressPoint, so it must hold only the rows of the current import
    ''' when this runs.
    ''' </summary>
    Public Function updateDataType() As Boolean

        'Set the DataType field to "ADDRESS"
        Dim cmdUpdDType As OleDb.OleDbCommand

        cmdUpdDType = New OleDb.OleDbCommand("Update EmptyAddressPoint SET EmptyAddressPoint.DataType=" & Convert.ToChar(34) & "ADDRESS" & Convert.ToChar(34), dbCon)

        Try
            dbCon.Open()
            cmdUpdDType.ExecuteNonQuery()
            dbCon.Close()
            updateDataType = True
        Catch ex As Exception
            showError(ex.GetHashCode & " - " & ex.Message)
            updateDataType = False
        End Try
    End Function

    ''' <summary>
    ''' strFieldName is placed into the SQL unquoted, so it must be a plain column name of
    ''' EmptyAddressPoint.
    ''' </summary>
    Public Function updateDates(ByVal strDateFormat As String, ByVal strFieldName As String) As Boolean

        'Change any dates from string format to recognised access date type.
        Dim cmdUpdDates As OleDb.OleDbCommand
        Dim strUpdDates As String

        strUpdDates = "UPDATE EmptyAddressPoint SET EmptyAddressPoint." & strFieldName & " = "

        ' Any other format string adds no SET value. The statement then fails to run and the
        ' function returns False.
        Select Case strDateFormat
            Case "YYYY-MM-DD"
                'Converts the string to a date-type
                strUpdDates = strUpdDates & "(" & "Right([" & strFieldName & "],2)" & " & " & _
                    "'/'" & " & Mid([" & strFieldName & "],6,2)" & " & '/' & " & "Left([" & strFieldName & "],4)" & ") "
            ' Builds DD/MM/YYYY from YYYYMMDD: the last 2 characters, then characters 5 to 6, then
            ' the first 4.
            Case "YYYYMMDD"
                strUpdDates = strUpdDates & "(" & "Right([" & strFieldName & "],2)" & " & " & _
                    "'/'" & " & Mid([" & strFieldName & "],5,2)" & " & '/' & " & "Left([" & strFieldName & "],4)" & ") "
        End Select

        ' Only values whose length equals the length of the format string are rewritten. For
        ' YYYYMMDD that is 8 characters, and the DD/MM/YYYY result is 10, so a second run over the
        ' same rows leaves them unchanged. Nulls and other lengths are skipped.
        strUpdDates = strUpdDates & "WHERE Len([" & strFieldName & "]) = " & strDateFormat.Length


        cmdUpdDates = New OleDb.OleDbCommand(strUpdDates, dbCon)

        Try
            dbCon.Open()
            cmdUpdDates.ExecuteNonQuery()
            dbCon.Close()
            updateDates = True
        Catch ex As Exception
            If dbCon.State = System.Data.ConnectionState.Open Then
                dbCon.Close()
            End If
            showError(ex.GetHashCode & " - " & ex.Message)
            updateDates = False
        End Try

    End Function

    ''' <summary>
    ''' AddressPO is compared with quoted text, so it is a text column. Both statements run on one
    ''' open connection, and a failure in the second leaves the first one's updates in place.
    ''' </summary>
    Public Function updateNLPGStatus() As Boolean
        Dim cmdUpdDates As OleDb.OleDbCommand
        Dim strUpdNStatus2 As String
        Dim strUpdNStatus As String

        strUpdNStatus = "UPDATE EmptyAddressPoint SET EmptyAddressPoint.NLPGStatus = " & _
                "IIf([AddressPO]=" & Convert.ToChar(34) & "2" & Convert.ToChar(34) & "," & Convert.ToChar(34) & "Open" & Convert.ToChar(34)

        strUpdNStatus = strUpdNStatus & ",IIf([AddressPO]=" & Convert.ToChar(34) & "4" & Convert.ToChar(34) & "," & Convert.ToChar(34) & "Permanently Closed" & _
        Convert.ToChar(34) & "," & Convert.ToChar(34) & "Under Construction" & Convert.ToChar(34) & ")) "

        'Based on the fact that AND takes precedence over OR, this code can be deduced
        'Only records with AddressPO 1, 2 or 4 and no house number or building name are set here
        strUpdNStatus = strUpdNStatus & "WHERE (((EmptyAddressPoint.AddressPO) In (" & Convert.ToChar(34) & "1" & Convert.ToChar(34) & "," & Convert.ToChar(34) & _
        "2" & Convert.ToChar(34) & "," & Convert.ToChar(34) & "4" & Convert.ToChar(34) & ")) AND "

        strUpdNStatus = strUpdNStatus & "((EmptyAddressPoint.HouseNumber) Is Null) AND ((EmptyAddressPoint.BuildingName) Is Null));"

        strUpdNStatus2 = "UPDATE EmptyAddressPoint SET EmptyAddressPoint.NLPGStatus = " & _
        "IIf([AddressPO]=" & Convert.ToChar(34) & "1" & Convert.ToChar(34) & "," & Convert.ToChar(34) & "Approved" & Convert.ToChar(34)
        strUpdNStatus2 = strUpdNStatus2 & ",IIf([AddressPO]=" & Convert.ToChar(34) & "3" & Convert.ToChar(34) & "," & Convert.ToChar(34) & "Alternative" & _
            Convert.ToChar(34)
        strUpdNStatus2 = strUpdNStatus2 & ",IIf([AddressPO]=" & Convert.ToChar(34) & "8" & Convert.ToChar(34) & "," & Convert.ToChar(34) & "Historical" & _
            Convert.ToChar(34) & "," & Convert.ToChar(34) & "Provisional" & Convert.ToChar(34) & "))) "

        'AddressPO = 1, 3, 6 or 8 where no status has been set yet
        strUpdNStatus2 = strUpdNStatus2 & "WHERE (((EmptyAddressPoint.AddressPO) In (" & Convert.ToChar(34) & "1" & Convert.ToChar(34) & "," & Convert.ToChar(34) & _
             "3" & Convert.ToChar(34) & "," & Convert.ToChar(34) & "6" & Convert.ToChar(34) & ","

        ' In the second statement, 1 becomes Approved, 3 Alternative, 8 Historical and 6
        ' Provisional. Rows with AddressPO 2 or 4 that have a house number or building name, and
        ' rows with any other code, are left with a null status.
        strUpdNStatus2 = strUpdNStatus2 & Convert.ToChar(34) & "8" & Convert.ToChar(34) & ")) AND ((EmptyAddressPoint.NLPGStatus) Is Null));"
        cmdUpdDates = New OleDb.OleDbCommand(strUpdNStatus, dbCon)

        Try
            dbCon.Open()
            cmdUpdDates.ExecuteNonQuery()
            cmdUpdDates.CommandText = strUpdNStatus2
            cmdUpdDates.ExecuteNonQuery()
            dbCon.Close()
            updateNLPGStatus = True
        Catch ex As Exception
            If dbCon.State = System.Data.ConnectionState.Open Then
                dbCon.Close()
            End If
            showError(ex.GetHashCode & " - " & ex.Message)
            updateNLPGStatus = False
        End Try

    End Function

End Module
