''' <summary>
''' Edits named custom data type definitions stored under "CustomDBsDefinition" with key "DataType":
''' a source Access database, one of its tables, up to six data fields with key flags, and the
''' spatial columns for no geometry, a point, an envelope or both. cmdSave.Enabled serves as the
''' unsaved-changes flag, since nearly every edit handler sets it True, while loading a definition
''' and ClearForm set it False. Save normalises the name and runs the checks in a fixed order before
''' storing, then clears the form and rebinds the name list. Close offers to save if the flag is
''' set, refreshes the setup form's list and hides the form rather than disposing it. CDBName
''' carries the chosen database path from Browse and from the location box to ListTables.
''' </summary>
Public Class frmCustomConf
    ''' <summary>
    ''' Path of the source database, set both by Browse and by every change to the CDBLocation text.
    ''' </summary>
    Dim CDBName As String

    Private Sub frmCustomConf_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Load runs once per form instance, and cmdClose only hides the form, so reopening the
        ' same instance does not grow it again.
        Me.Height = Me.Height + 5
        Me.Width = Me.Width + 3

    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click

        ClearForm()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Dim CDBList As Array

        ' An enabled Save button means something has been edited since the last load, save or
        ' clear.
        If cmdSave.Enabled = True Then

            If MessageBox.Show("There are unsaved changes. Do you want to save before closing the form?", "Address Finder Setup", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                ' A Yes answer saves as Save does, with its name normalisation and checks. With no
                ' name, it saves nothing and the form still closes.
                If cboCDBName.Text <> "" Then
                    cmdSave_Click(sender, e)

                End If
            End If

        End If
        ' The list is rebuilt and bound to the setup form's cboCustomDB, so it reflects saves and
        ' deletes made here. It uses a different pair of flags from the lists bound to this form's
        ' name box.
        CDBList = valdeRio.AFFunctions.getFilteredList(False, "CustomDBsDefinition", "DataType", "", True, False, "", "")
        setupFrm.cboCustomDB.DataSource = CDBList
        ' Hiding keeps the instance and does not call ClearForm, so the field values are still
        ' there when the form is shown again.
        Me.Hide()

    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click

        Dim CDBList As Array

        ' Deletes by the current name text. This form's code enables cmdDelete only when a name is
        ' picked from the list, and ClearForm disables it.
        DeleteCustomDBDefn(cboCDBName.Text, "CustomDBsDefinition", "DataType")
        ClearForm()
        CDBList = valdeRio.AFFunctions.getFilteredList(False, "CustomDBsDefinition", "DataType", "", False, True, "", "")
        ' Binding a non-empty list normally selects its first entry, which loads that definition
        ' through cboCDBName_SelectedIndexChanged.
        cboCDBName.DataSource = CDBList

    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        Dim CDBList As Array

        If cboCDBName.Text <> "" Then
            ' Name normalisation removes every space and upper-cases the rest. For example, " my
            ' data " becomes "MYDATA", so "Add ress" is also caught by the reserved-name test
            ' below.
            cboCDBName.Text = cboCDBName.Text.Replace(" ", "")
            cboCDBName.Text = cboCDBName.Text.ToUpper

            ' The checks run in this order, and only the first failure is reported. The name
            ' itself is never validated beyond being non-empty.
            If cboCDBName.Text.ToUpper = "ADDRESS" Then
                MessageBox.Show("ADDRESS is a reserved datatype name. Rename the data type definition name and re-save! Cannot save at this point.", "Address Finder Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf Not CheckDataFields() Then
                MessageBox.Show("No data fields have been specified to import! Cannot save at this point.", "Address Finder Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf Not CheckKeyFields() Then
                MessageBox.Show("One or more key fields must be specified! Cannot save at this point.", "Address Finder Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf Not CheckSpatialFields() Then
                MessageBox.Show("One or more spatial fields have not been specified! Cannot save at this point.", "Address Finder Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' The definition is stored under the normalised name that is now shown in the box.
                SaveCustomDBDefn(cboCDBName.Text, "CustomDBsDefinition", "DataType")
                ClearForm()
                CDBList = valdeRio.AFFunctions.getFilteredList(False, "CustomDBsDefinition", "DataType", "", False, True, "", "")
                cboCDBName.DataSource = CDBList
            End If
        Else
            MessageBox.Show("The data type definition name has not been specified! Cannot save at this point.", "Address Finder Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    Private Sub cmdCDBBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCDBBrowse.Click

        dlgOpen.DefaultExt = ".*"
        dlgOpen.Filter = "mdb files (*.mdb)|*.mdb|All Files (*.*)|*.*"
        dlgOpen.Title = "Select the source Access database"

        ' A Cancel result leaves the location, the table list and CDBName unchanged.
        If dlgOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
            'Ensure valid selection
            If dlgOpen.FileName.Trim = "" Or dlgOpen.FileName.Trim.ToUpper = "*.MDB" Then
                Exit Sub
            Else
                Me.UseWaitCursor = True
                CDBName = dlgOpen.FileName
                ' Setting this text raises CDBLocation_TextChanged, which also lists tables and
                ' enables Save, so with a new path ListTables runs once there and once on the next
                ' line.
                CDBLocation.Text = CDBName
                ListTables(CDBName, cboTableName)
                Me.UseWaitCursor = False
            End If

        End If

    End Sub

    Private Sub cboCDBName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCDBName.SelectedIndexChanged

        Dim strName As String

        ' Clearing the name box or binding an empty list leaves no entry selected.
        If cboCDBName.SelectedIndex = -1 Then Exit Sub
        ' The entry comes from Items at the selected index, not from the typed text, so it loads
        ' the exact stored name.
        strName = CStr(cboCDBName.Items(cboCDBName.SelectedIndex))
        GetCustomDBDefn(strName, "CustomDBsDefinition", "DataType")
        cmdDelete.Enabled = True
        ' Disabling Save after the load marks the loaded definition as unchanged, even if the load
        ' raised edit handlers that enable Save.
        cmdSave.Enabled = False

    End Sub

    Private Sub CDBDescription_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CDBDescription.TextChanged

        cmdSave.Enabled = True

    End Sub

    Private Sub CDBLocation_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CDBLocation.TextChanged

        ' The handler runs on every text change, including each typed character and ClearForm's
        ' empty string, so the table list is refreshed that often.
        CDBName = CDBLocation.Text
        ListTables(CDBName, customConfFrm.cboTableName)
        cmdSave.Enabled = True

    End Sub

    Private Sub WebURL_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebURL.TextChanged

        cmdSave.Enabled = True

    End Sub

    Private Sub cboTableName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTableName.SelectedIndexChanged

        Dim strKey As String
        Dim blnMatch As Boolean

        strKey = GetFirstItemInList(cboTableName)
        cmdSave.Enabled = True
        ' Field and coordinate choices from the previous table are cleared and the spatial option
        ' resets to Point before the new table's columns are listed.
        setDefaultValues()

        ' Data boxes get "A" and coordinate boxes get "N". The Boolean each call returns is passed
        ' into the next call, starting from True, so the order of these calls is part of the
        ' chain.
        blnMatch = ListFields(CDBLocation.Text, cboTableName.Text, cboField1, "A", True)
        blnMatch = ListFields(CDBLocation.Text, cboTableName.Text, cboField2, "A", blnMatch)
        blnMatch = ListFields(CDBLocation.Text, cboTableName.Text, cboField3, "A", blnMatch)
        blnMatch = ListFields(CDBLocation.Text, cboTableName.Text, cboField4, "A", blnMatch)
        blnMatch = ListFields(CDBLocation.Text, cboTableName.Text, cboField5, "A", blnMatch)
        blnMatch = ListFields(CDBLocation.Text, cboTableName.Text, cboField6, "A", blnMatch)

        blnMatch = ListFields(CDBLocation.Text, cboTableName.Text, cboPEasting, "N", blnMatch)
        blnMatch = ListFields(CDBLocation.Text, cboTableName.Text, cboPNorthing, "N", blnMatch)

        blnMatch = ListFields(CDBLocation.Text, cboTableName.Text, cboTLEasting, "N", blnMatch)
        blnMatch = ListFields(CDBLocation.Text, cboTableName.Text, cboBREasting, "N", blnMatch)

        blnMatch = ListFields(CDBLocation.Text, cboTableName.Text, cboTLNorthing, "N", blnMatch)
        blnMatch = ListFields(CDBLocation.Text, cboTableName.Text, cboBRNorthing, "N", blnMatch)

    End Sub

    Private Sub cboField1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField1.SelectedIndexChanged

        ' Picking a column makes the matching key option usable. It stays enabled until the box is
        ' emptied by typing or by ClearForm.
        optK1.Enabled = True
        cmdSave.Enabled = True

    End Sub

    Private Sub cboField2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField2.SelectedIndexChanged

        optK2.Enabled = True
        cmdSave.Enabled = True

    End Sub

    Private Sub cboField3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField3.SelectedIndexChanged

        optK3.Enabled = True
        cmdSave.Enabled = True

    End Sub

    Private Sub cboField4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField4.SelectedIndexChanged

        optK4.Enabled = True
        cmdSave.Enabled = True

    End Sub

    Private Sub cboField5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField5.SelectedIndexChanged

        optK5.Enabled = True
        cmdSave.Enabled = True

    End Sub

    Private Sub cboField6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField6.SelectedIndexChanged

        optK6.Enabled = True
        cmdSave.Enabled = True

    End Sub

    Private Sub cboField1_TextUpdate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField1.TextUpdate

        ' TextUpdate fires only for user edits. Emptying the box disables the key option but
        ' leaves its Checked state, and CheckKeyFields ignores a checked key on an empty field.
        If cboField1.Text = "" Then optK1.Enabled = False
        cmdSave.Enabled = True

    End Sub

    Private Sub cboField2_TextUpdate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField2.TextUpdate

        If cboField2.Text = "" Then optK2.Enabled = False
        cmdSave.Enabled = True

    End Sub

    Private Sub cboField3_TextUpdate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField3.TextUpdate

        If cboField3.Text = "" Then optK3.Enabled = False
        cmdSave.Enabled = True

    End Sub

    Private Sub cboField4_TextUpdate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField4.TextUpdate

        If cboField4.Text = "" Then optK4.Enabled = False
        cmdSave.Enabled = True

    End Sub

    Private Sub cboField5_TextUpdate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField5.TextUpdate

        If cboField5.Text = "" Then optK5.Enabled = False
        cmdSave.Enabled = True

    End Sub

    Private Sub cboField6_TextUpdate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField6.TextUpdate

        If cboField6.Text = "" Then optK6.Enabled = False
        cmdSave.Enabled = True

    End Sub

    Private Sub optNone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optNone.CheckedChanged

        ' The handler does not test Checked, so it also runs when optNone is being unchecked.
        ConfigureSpatialFields("N")
        cmdSave.Enabled = True

    End Sub

    Private Sub optPoint_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPoint.CheckedChanged

        ConfigureSpatialFields("P")
        cmdSave.Enabled = True

    End Sub

    Private Sub optEnvelope_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optEnvelope.CheckedChanged

        ConfigureSpatialFields("E")
        cmdSave.Enabled = True

    End Sub

    Private Sub optBoth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBoth.CheckedChanged

        ConfigureSpatialFields("B")
        cmdSave.Enabled = True

    End Sub

    Private Sub cboPEasting_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPEasting.SelectedIndexChanged

        cmdSave.Enabled = True

    End Sub

    Private Sub cboPNorthing_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPNorthing.SelectedIndexChanged

        cmdSave.Enabled = True

    End Sub

    Private Sub cboTLEasting_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTLEasting.SelectedIndexChanged

        cmdSave.Enabled = True

    End Sub

    Private Sub cboTLNorthing_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTLNorthing.SelectedIndexChanged

        cmdSave.Enabled = True

    End Sub

    Private Sub cboBREasting_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBREasting.SelectedIndexChanged

        cmdSave.Enabled = True

    End Sub

    Private Sub cboBRNorthing_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBRNorthing.SelectedIndexChanged

        cmdSave.Enabled = True

    End Sub

    Private Sub optK1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optK1.CheckedChanged

        cmdSave.Enabled = True

    End Sub

    Private Sub optK2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optK2.CheckedChanged

        cmdSave.Enabled = True

    End Sub

    Private Sub optK3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optK3.CheckedChanged

        cmdSave.Enabled = True

    End Sub

    Private Sub optK4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optK4.CheckedChanged

        cmdSave.Enabled = True

    End Sub

    Private Sub optK5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optK5.CheckedChanged

        cmdSave.Enabled = True

    End Sub

    Private Sub optK6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optK6.CheckedChanged

        cmdSave.Enabled = True

    End Sub

    ''' <summary>
    ''' Returns True when at least one of the six data boxes holds non-blank text, and False when
    ''' all six are blank or whitespace.
    ''' </summary>
    Public Function CheckDataFields() As Boolean

        CheckDataFields = False

        If cboField1.Text.Trim <> "" Then CheckDataFields = True
        If cboField2.Text.Trim <> "" Then CheckDataFields = True
        If cboField3.Text.Trim <> "" Then CheckDataFields = True
        If cboField4.Text.Trim <> "" Then CheckDataFields = True
        If cboField5.Text.Trim <> "" Then CheckDataFields = True
        If cboField6.Text.Trim <> "" Then CheckDataFields = True

    End Function

    ''' <summary>
    ''' A key counts only when its field box is non-blank and its option is checked. For example,
    ''' Field2 "ID" with optK2 checked gives True, but optK3 checked with Field3 blank adds nothing.
    ''' </summary>
    Public Function CheckKeyFields() As Boolean

        'Ensure validity of key field selection
        CheckKeyFields = False

        If cboField1.Text.Trim <> "" AndAlso optK1.Checked Then CheckKeyFields = True
        If cboField2.Text.Trim <> "" AndAlso optK2.Checked Then CheckKeyFields = True
        If cboField3.Text.Trim <> "" AndAlso optK3.Checked Then CheckKeyFields = True
        If cboField4.Text.Trim <> "" AndAlso optK4.Checked Then CheckKeyFields = True
        If cboField5.Text.Trim <> "" AndAlso optK5.Checked Then CheckKeyFields = True
        If cboField6.Text.Trim <> "" AndAlso optK6.Checked Then CheckKeyFields = True

    End Function

    Public Function CheckSpatialFields() As Boolean

        'Ensure validity of spatial field selection
        CheckSpatialFields = False

        ' With None checked, no coordinate column is needed. Otherwise the checked option decides
        ' which boxes must be filled, and with no option checked the result stays False.
        If optNone.Checked Then
            CheckSpatialFields = True
        Else
            If optPoint.Checked Then
                If cboPEasting.Text.Trim <> "" And _
                cboPNorthing.Text.Trim <> "" Then
                    CheckSpatialFields = True
                End If
            End If
            If optEnvelope.Checked Then
                ' An envelope needs all four corner coordinates. For example, with the top-left
                ' pair and BR easting set but BR northing blank, the result is False.
                If cboTLEasting.Text.Trim <> "" And _
                   cboTLNorthing.Text.Trim <> "" And _
                   cboBREasting.Text.Trim <> "" And _
                   cboBRNorthing.Text.Trim <> "" Then
                    CheckSpatialFields = True
                End If
            End If
            If optBoth.Checked Then
                ' Both needs all six coordinate boxes filled: the point pair and both envelope
                ' corners.
                If cboPEasting.Text.Trim <> "" And _
                cboPNorthing.Text.Trim <> "" And _
                cboTLEasting.Text.Trim <> "" And _
                cboTLNorthing.Text.Trim <> "" And _
                cboBREasting.Text.Trim <> "" And _
                cboBRNorthing.Text.Trim <> "" Then
                    CheckSpatialFields = True
                End If
            End If
        End If

    End Function

    Public Sub ClearForm()

        ' Emptying the name box leaves no entry selected, so the name selection handler exits
        ' without loading anything.
        cboCDBName.Text = ""
        CDBDescription.Text = ""
        CDBLocation.Text = ""
        WebURL.Text = ""
        cboTableName.Text = ""
        ' This resets the fields and also rechecks Point, which re-enables the point boxes.
        setDefaultValues()
        optK1.Enabled = False
        optK2.Enabled = False
        optK3.Enabled = False
        optK4.Enabled = False
        optK5.Enabled = False
        optK6.Enabled = False
        cmdDelete.Enabled = False
        ' Save is disabled last because the text resets above raise handlers such as
        ' CDBLocation_TextChanged that enable it.
        cmdSave.Enabled = False

    End Sub

    Public Sub ConfigureSpatialFields(ByVal strType As String)

        ' Trimming and upper-casing let " p" count as "P". Any other letter leaves every spatial
        ' control as it was.
        Select Case strType.Trim.ToUpper
            Case "N"
                disablePoints()
                disableEnvelope()
            Case "P"
                enablePoints()
                disableEnvelope()
            Case "E"
                disablePoints()
                enableEnvelope()
            Case "B"
                enablePoints()
                enableEnvelope()
        End Select

    End Sub

    Private Sub disablePoints()

        ' The text is cleared as well as disabled, so a hidden point choice cannot satisfy
        ' CheckSpatialFields or linger in the form.
        cboPEasting.Text = ""
        cboPNorthing.Text = ""
        cboPEasting.Enabled = False
        cboPNorthing.Enabled = False
        cboPEasting_Label.Enabled = False
        cboPNorthing_Label.Enabled = False

    End Sub

    Private Sub enablePoints()

        ' Enabling does not restore text that disablePoints cleared, so the user must pick the
        ' columns again.
        cboPEasting.Enabled = True
        cboPNorthing.Enabled = True
        cboPEasting_Label.Enabled = True
        cboPNorthing_Label.Enabled = True

    End Sub

    Private Sub disableEnvelope()

        ' Both envelope corners are cleared and disabled together, along with their group labels.
        cboTLEasting.Text = ""
        cboTLNorthing.Text = ""
        cboTLEasting.Enabled = False
        cboTLNorthing.Enabled = False
        EnvTopLeft_Label.Enabled = False
        cboTLEasting_Label.Enabled = False
        cboTLNorthing_Label.Enabled = False
        cboBREasting.Text = ""
        cboBRNorthing.Text = ""
        cboBREasting.Enabled = False
        cboBRNorthing.Enabled = False
        EnvBottomRight_Label.Enabled = False
        cboBREasting_Label.Enabled = False
        cboBRNorthing_Label.Enabled = False

    End Sub

    Private Sub enableEnvelope()

        ' As with points, re-enabling the envelope brings back empty boxes.
        cboTLEasting.Enabled = True
        cboTLNorthing.Enabled = True
        EnvTopLeft_Label.Enabled = True
        cboTLEasting_Label.Enabled = True
        cboTLNorthing_Label.Enabled = True
        cboBREasting.Enabled = True
        cboBRNorthing.Enabled = True
        EnvBottomRight_Label.Enabled = True
        cboBREasting_Label.Enabled = True
        cboBRNorthing_Label.Enabled = True

    End Sub

    Private Sub setDefaultValues()

        ' Clearing the data boxes from code does not raise TextUpdate, so the key options stay
        ' enabled here. They are unchecked below instead.
        cboField1.Text = ""
        cboField2.Text = ""
        cboField3.Text = ""
        cboField4.Text = ""
        cboField5.Text = ""
        cboField6.Text = ""
        optK1.Checked = False
        optK2.Checked = False
        optK3.Checked = False
        optK4.Checked = False
        optK5.Checked = False
        optK6.Checked = False
        cboPEasting.Text = ""
        cboTLEasting.Text = ""
        cboBREasting.Text = ""
        cboPNorthing.Text = ""
        cboTLNorthing.Text = ""
        cboBRNorthing.Text = ""
        ' Checking optPoint raises its handler only if it was unchecked. The explicit call on the
        ' next line sets the point layout even when no event fires.
        optPoint.Checked = True
        ConfigureSpatialFields("P")

    End Sub


End Class
