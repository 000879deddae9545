' This form sets up and maintains the address lookup database. On load it picks a temp folder and
' shows the record count. It disables point creation unless the INI value Setup/CalledBy contains
' MAPINFO, adds four double-precision coordinate columns to AddressPoint and EmptyAddressPoint
' where they are missing, and fills the custom data type list. The radio buttons call enableCombo,
' which enables only the combos for the chosen source, and the import button reads those same
' combos to pick one importer, then recounts. The delete button clears AddressPoint either wholly
' or for one DataType, empties the lookup and frequency tables in both modes, compacts the
' database and refreshes the shared count held in intDBRecords.
Imports valdeRio.AFFunctions
Imports valdeRio.INIFunctions
Imports System.IO
Public Class frmSetup

#Region "Form_Events"
    Private Sub frmSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim AddressList As Array = Nothing
        Dim objEngine As DAO.DBEngine = New DAO.DBEngine
        Dim objDB As DAO.Database

        Dim objTableDef As DAO.TableDef
        Dim objFields As DAO.Fields
        Dim objField As DAO.Field

        Dim strSetup As String
        Dim intParse As Integer

        Try
            ' Files written during setup go to the system temp path, or to the application folder
            ' when that path comes back blank.
            strTempFolder = IO.Path.GetTempPath()
            If strTempFolder.Trim() = "" Then
                strTempFolder = My.Application.Info.DirectoryPath
            End If

            ' Makes the form taller by the status bar's height less 5 pixels so the bar fits below
            ' the existing layout.
            Me.Height = Me.Height + statusBar.Height - 5
            ' Slightly adjust window to hide menustrip borders
            Me.Width = Me.Width + 5

            ' Empty location and type with False counts the main database; intDBRecords is shared
            ' with the import and delete handlers, which recount into it.
            intDBRecords = countDBRecords("", "", False)
            noDBRecords.Text = intDBRecords.ToString()

            ' The value defaults to "SYS" and is upper-cased so the match ignores case. "MapInfo
            ' Pro" becomes "MAPINFO PRO" and keeps the button enabled, but the default "SYS"
            ' disables it; only a blank value skips the check.
            strSetup = GetPrivateINIString("Setup", "CalledBy", "SYS")
            strSetup = strSetup.ToUpper()
            If strSetup.Trim() <> "" Then
                intParse = strSetup.IndexOf("MAPINFO")
                If intParse = -1 Then
                    cmdCreatePoints.Enabled = False
                End If
            End If

            ' Opens through the first workspace of a new DAO engine; the handle must be closed on
            ' both the normal and the error path.
            objDB = objEngine.Workspaces(0).OpenDatabase(gvDataBaseName)

            ' Add 'Start_Easting etc' to the AddressPoint and EmptyAddressPoint tables if they
            ' are not present in the database
            ' These fields are required if BS7666 data is imported

            objTableDef = objDB.TableDefs("AddressPoint")

            ' Each column is appended only when looking it up by name gives Nothing, so loading
            ' the form again against an upgraded table adds nothing.
            With objTableDef
                objFields = .Fields
                If objFields("Start_Easting") Is Nothing Then
                    objField = objTableDef.CreateField("Start_Easting", DAO.DataTypeEnum.dbDouble)
                    objFields.Append(objField)
                End If
                If objFields("Start_Northing") Is Nothing Then
                    objField = objTableDef.CreateField("Start_Northing", DAO.DataTypeEnum.dbDouble)
                    objFields.Append(objField)
                End If
                If objFields("End_Easting") Is Nothing Then
                    objField = objTableDef.CreateField("End_Easting", DAO.DataTypeEnum.dbDouble)
                    objFields.Append(objField)
                End If
                If objFields("End_Northing") Is Nothing Then
                    objField = objTableDef.CreateField("End_Northing", DAO.DataTypeEnum.dbDouble)
                    objFields.Append(objField)
                End If
                ' Refreshes the field collection after appending, so the table definition shows
                ' the new columns before the next table is handled.
                objFields.Refresh()
                objFields = Nothing
            End With

            objDB.TableDefs.Refresh()

            ' Repeats the same four columns on EmptyAddressPoint so both tables keep the same
            ' coordinate layout.
            objTableDef = objDB.TableDefs("EmptyAddressPoint")

            With objTableDef
                objFields = .Fields
                If objFields("Start_Easting") Is Nothing Then
                    objField = objTableDef.CreateField("Start_Easting", DAO.DataTypeEnum.dbDouble)
                    objFields.Append(objField)
                End If
                If objFields("Start_Northing") Is Nothing Then
                    objField = objTableDef.CreateField("Start_Northing", DAO.DataTypeEnum.dbDouble)
                    objFields.Append(objField)
                End If
                If objFields("End_Easting") Is Nothing Then
                    objField = objTableDef.CreateField("End_Easting", DAO.DataTypeEnum.dbDouble)
                    objFields.Append(objField)
                End If
                If objFields("End_Northing") Is Nothing Then
                    objField = objTableDef.CreateField("End_Northing", DAO.DataTypeEnum.dbDouble)
                    objFields.Append(objField)
                End If
                objFields.Refresh()
                objFields = Nothing
            End With

            objDB.TableDefs.Refresh()
            objDB.Close()

            ' The custom type combo starts blank and disabled; only the Custom radio button
            ' enables it, through enableCombo.
            cboCustomDB.Text = ""
            cboCustomDB.Enabled = False

            ' Gets the DataType values defined in CustomDBsDefinition and binds them as the
            ' combo's items. cmdConfigCustom_Click calls it with the fifth and sixth flags
            ' swapped.
            AddressList = getFilteredList(False, "CustomDBsDefinition", "DataType", "", True, False, "", "")

            cboCustomDB.DataSource = AddressList

        Catch excError As Exception
            ' The database may be open still, or already closed.
            Try
                ' objDB is still Nothing if the error came before OpenDatabase, and Close on
                ' Nothing throws; the empty inner Catch absorbs that as well as a second close.
                objDB.Close()
            Catch ex As Exception
            End Try
            ' Display error message
            XG_Error(gvDebug, excError.Message, excError.GetHashCode(), Me.ProductName, "Load", Me.Name)
        End Try
    End Sub
#End Region

#Region "Menu Module"
    ''' <summary>
    ''' Shown modally, so the setup form waits until About is closed.
    ''' </summary>
    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Dim frmAbout As New frmAbout
        frmAbout.ShowDialog()

    End Sub
#End Region

#Region "Import Module"
    ''' <summary>
    ''' Picks one importer from the checked radio button and its combos, always passing the open
    ''' dialog and the index checkbox. If no radio is checked nothing is imported, but the count
    ''' still refreshes.
    ''' </summary>
    Private Sub cmdImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImport.Click

        If optAddBase.Checked = True Then
            ' Any AddressBase file type other than CSV goes to the XML importer. Premium is routed
            ' to ImportNLPG on CSV because the type handler forces CSV when Premium is picked.
            If cboAB_FileType.SelectedItem = "CSV" Then
                Select Case cboAB_Type.SelectedItem
                    Case "Basic"
                        ImportData(dlgOpen, chkIndex.Checked, "AddressBase Basic")
                    Case "Plus"
                        ImportData(dlgOpen, chkIndex.Checked, "AddressBase Plus")
                    Case "Premium"
                        ImportNLPG(dlgOpen, chkIndex.Checked, "AddressBase Premium")
                End Select
            Else
                Select Case cboAB_Type.SelectedItem
                    Case "Basic"
                        ImportXML(dlgOpen, chkIndex.Checked, "AddressBase Basic")
                    Case "Plus"
                        ImportXML(dlgOpen, chkIndex.Checked, "AddressBase Plus")
                    Case "Premium"
                        ImportXML(dlgOpen, chkIndex.Checked, "AddressBase Premium")
                End Select
            End If
        ElseIf optAddLayer.Checked = True Then
            ' Address Layer has no format combo, so it always uses the XML importer.
            ImportXML(dlgOpen, chkIndex.Checked, "Address Layer")
        ElseIf optAddLayer2.Checked = True Then
            If cboAL_Type.SelectedItem = "GML" Then
                ImportXML(dlgOpen, chkIndex.Checked, "Address Layer 2")
            Else
                ImportData(dlgOpen, chkIndex.Checked, "Address Layer 2")
            End If
        ElseIf optAddPt.Checked = True Then
            If cboAP_Type.SelectedItem = "CSV" Then
                ImportData(dlgOpen, chkIndex.Checked, "Address Point")
            Else
                ImportNTF(dlgOpen, chkIndex.Checked)
            End If
        ElseIf optMI_BS7666.Checked = True Then
            ImportMIBS7666(dlgOpen, chkIndex.Checked)
        ElseIf optNLPG_DTF.Checked = True Then
            ImportNLPG(dlgOpen, chkIndex.Checked, "NLPG")
        ElseIf optCustom.Checked = True Then
            ImportCustomDB(dlgOpen, chkIndex.Checked)
        End If

        ' Recounts after every import path so the label matches what is now in the database.
        intDBRecords = countDBRecords("", "", False)
        noDBRecords.Text = intDBRecords.ToString()

    End Sub

    Private Sub cboAB_Type_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAB_Type.SelectedIndexChanged
        ' Premium locks the file type to CSV; other types unlock it, matching the rule enableCombo
        ' applies when the AddressBase radio is checked.
        If cboAB_Type.SelectedItem = "Premium" Then
            cboAB_FileType.SelectedItem = "CSV"
            cboAB_FileType.Enabled = False
        Else
            cboAB_FileType.Enabled = True
        End If
    End Sub

#End Region

#Region "Import Custom Definition Module"
    ''' <summary>
    ''' A blank list entry means all data, unless the user has typed a name, in which case the typed
    ''' text labels the button. Any other entry labels it with its trimmed name.
    ''' </summary>
    Private Sub cboCustomDB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCustomDB.SelectedIndexChanged
        If cboCustomDB.Items.Item(cboCustomDB.SelectedIndex) = "" Then
            If cboCustomDB.Text = "" Then
                ' Empty data - display generic heading on 'Delete' button
                cmdDelete.Text = "Delete ALL data"
            Else
                cmdDelete.Text = "Delete <" & cboCustomDB.Text.Trim() & "> data"
            End If
        Else
            cmdDelete.Text = "Delete <" & cboCustomDB.Items.Item(cboCustomDB.SelectedIndex).ToString().Trim() & "> data"
        End If
        cmdDelete.Refresh()
    End Sub

    ''' <summary>
    ''' Fires on user typing and only resets the caption when the text is cleared; typed names
    ''' update the caption on the next selection change.
    ''' </summary>
    Private Sub cboCustomDB_TextUpdate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCustomDB.TextUpdate
        If cboCustomDB.Text = "" Then
            ' Empty data - display generic heading on 'Delete' button
            cmdDelete.Text = "Delete ALL data"
        End If
    End Sub

#End Region

#Region "Index Data Module"
    ''' <summary>
    ''' The wait cursor covers only the indexing call; the completion message gives the local time
    ''' it finished.
    ''' </summary>
    Private Sub cmdIndexData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIndexData.Click
        If MessageBox.Show("Do you want to index the imported address data now?", _
            "Address Finder Setup", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            Me.UseWaitCursor = True
            CreateAddressIndex()
            Me.UseWaitCursor = False
            MessageBox.Show("Indexing completed at " & Date.Now.ToShortTimeString() & "!", "Address Finder Setup")
        End If
    End Sub

#End Region

#Region "Make Points Module"
    ''' <summary>
    ''' Hands the save dialog to MakeMapPoints; the button is usable only when load found MAPINFO in
    ''' the INI CalledBy value.
    ''' </summary>
    Private Sub cmdCreatePoints_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreatePoints.Click
        MakeMapPoints(Me.dlgSave)
    End Sub

#End Region

#Region "Configure Custom Database Module"
    ''' <summary>
    ''' Fills customConfFrm's name list and resets that form, with Save and Delete off until a
    ''' definition is chosen. Show is modeless, so this form stays usable alongside it.
    ''' </summary>
    Private Sub cmdConfigCustom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConfigCustom.Click
        Dim AddressList As Array = Nothing

        AddressList = getFilteredList(False, "CustomDBsDefinition", "DataType", "", False, True, "", "")

        customConfFrm.cboCDBName.DataSource = AddressList
        customConfFrm.cmdSave.Enabled = False
        customConfFrm.cmdDelete.Enabled = False
        customConfFrm.ClearForm()
        customConfFrm.Show()
    End Sub
#End Region

#Region "Delete Data Module"
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim strError As String
        Dim intNoRecords As Long
        Dim deleteString As String

        Try
            ' Counts records at the location in customConfFrm's CDBLocation box for the selected
            ' type; a result below 1 reports that nothing exists and stops before any prompt.
            intNoRecords = countDBRecords(customConfFrm.CDBLocation.Text, cboCustomDB.Items(cboCustomDB.SelectedIndex), False)

            If intNoRecords < 1 Then
                MessageBox.Show("There are no " & cboCustomDB.Items.Item(cboCustomDB.SelectedIndex).ToString().Trim() & " records to delete.", _
                    "Address Finder Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                ' A blank selection means every imported record; the prompt names the main
                ' database either way and shows the count just taken.
                If cboCustomDB.Items.Item(cboCustomDB.SelectedIndex) = "" Then
                    ' Empty data - display generic heading
                    deleteString = "This will delete ALL data (" & intNoRecords.ToString() & " records) that you have imported into: " & gvDataBaseName
                Else
                    deleteString = "This will delete all <" & cboCustomDB.Items.Item(cboCustomDB.SelectedIndex).ToString().Trim() & _
                        "> data (" & intNoRecords.ToString() & " records) that you have imported into: " & gvDataBaseName
                End If

                If MessageBox.Show(deleteString, _
                    "Address Finder Setup", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    If cboCustomDB.Items.Item(cboCustomDB.SelectedIndex).ToString().Trim() = "" Then
                        ' Delete all data from the database
                        Me.UseWaitCursor = True
                        ' Each delete returns "Success" or error text; the steps stop at the first
                        ' failure, so later tables are left as they were.
                        strError = deleteFromTable("AddressPoint", "", "")
                        If strError <> "Success" Then
                            showError(strError)
                            Exit Sub
                        End If
                        strError = deleteFromTable("AddressPointLUT", "", "")
                        If strError <> "Success" Then
                            showError(strError)
                            Exit Sub
                        End If
                        strError = deleteFromTable("AddressTextFrequency", "", "")
                        If strError <> "Success" Then
                            showError(strError)
                            Exit Sub
                        End If

                        Me.UseWaitCursor = False
                        ' Compacts through a temporary file in the application folder so freed
                        ' space is recovered, then recounts for the label.
                        compactDatabase(gvDataBaseName, My.Application.Info.DirectoryPath & "\XG_Add_Tmp")
                        intDBRecords = countDBRecords("", "", False)
                        noDBRecords.Text = intDBRecords.ToString()
                        MessageBox.Show("Data was deleted successfully.", "Address Finder Setup")
                    Else
                        Me.UseWaitCursor = True
                        ' Builds a quoted DataType filter from the trimmed, upper-cased name with
                        ' inner double quotes doubled. The entry ' my "x" ' becomes DataType = "MY
                        ' ""X""".
                        strError = deleteFromTable("AddressPoint", "DataType = " & Convert.ToChar(34) & cboCustomDB.Items.Item(cboCustomDB.SelectedIndex).ToString().Trim().ToUpper().Replace("""", """""") & Convert.ToChar(34), "")
                        If strError <> "Success" Then
                            showError(strError)
                            Exit Sub
                        End If
                        ' The lookup and frequency tables are emptied in full even for a partial
                        ' delete; they are rebuilt below from the remaining AddressPoint rows.
                        strError = deleteFromTable("AddressPointLUT", "", "")
                        If strError <> "Success" Then
                            showError(strError)
                            Exit Sub
                        End If
                        strError = deleteFromTable("AddressTextFrequency", "", "")
                        If strError <> "Success" Then
                            showError(strError)
                            Exit Sub
                        End If
                        Me.UseWaitCursor = False
                        compactDatabase(gvDataBaseName, My.Application.Info.DirectoryPath & "\XG_Add_TMP")
                        intDBRecords = countDBRecords("", "", False)
                        ' Rebuilds the index only when records remain; with none left the emptied
                        ' tables are already consistent.
                        If intDBRecords > 0 Then
                            CreateAddressIndex()
                        End If
                        noDBRecords.Text = intDBRecords.ToString()
                        MessageBox.Show("Data was deleted successfully.", "Address Finder Setup")
                        ' Clears the combo text so the next action does not reuse the deleted
                        ' type's name.
                        cboCustomDB.Text = ""
                    End If
                Else
                    MessageBox.Show("No data was deleted - deletion was cancelled.", "Address Finder Setup")
                    Exit Sub
                End If
            End If

        Catch excError As Exception
            ' Display error message
            XG_Error(gvDebug, excError.Message, excError.GetHashCode(), Me.ProductName, "cmdDelete_Click", Me.Name)
        End Try
    End Sub
#End Region

#Region "Close Module"
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

#End Region

#Region "Disable Controls Based On Radio Button Choice"
    ''' <summary>
    ''' Each radio button passes a short code to enableCombo; "MI", "AL" and "NLPG" match no case
    ''' there, so those choices leave every combo disabled.
    ''' </summary>
    Private Sub optAddBase_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAddBase.CheckedChanged
        enableCombo("AB")
    End Sub
    Private Sub optAddPt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAddPt.CheckedChanged
        enableCombo("AP")
    End Sub
    Private Sub optMI_BS7666_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optMI_BS7666.CheckedChanged
        enableCombo("MI")
    End Sub
    Private Sub optAddLayer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAddLayer.CheckedChanged
        enableCombo("AL")
    End Sub
    Private Sub optAddLayer2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAddLayer2.CheckedChanged
        enableCombo("AL2")
    End Sub
    Private Sub optNLPG_DTF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optNLPG_DTF.CheckedChanged
        enableCombo("NLPG")
    End Sub
    Private Sub optCustom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCustom.CheckedChanged
        enableCombo("Custom")
    End Sub
    ''' <summary>
    ''' Disables all five combos first, then enables only those for the given code. For "AB" the
    ''' file type stays off while Premium is selected, the same rule as
    ''' cboAB_Type_SelectedIndexChanged.
    ''' </summary>
    Private Sub enableCombo(ByVal strCboType As String)
        cboCustomDB.Enabled = False
        cboAB_Type.Enabled = False
        cboAB_FileType.Enabled = False
        cboAL_Type.Enabled = False
        cboAP_Type.Enabled = False

        Select Case strCboType

            Case "AB"
                cboAB_Type.Enabled = True
                If Not cboAB_Type.SelectedItem = "Premium" Then
                    cboAB_FileType.Enabled = True
                End If
            Case "AL2"
                cboAL_Type.Enabled = True
            Case "AP"
                cboAP_Type.Enabled = True
            Case "Custom"
                cboCustomDB.Enabled = True
        End Select
    End Sub

#End Region

End Class
