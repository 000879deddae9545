Option Explicit On

Imports System.IO

Module Address
  ''' <summary>
  ''' Maximum number of help lines Read_Help_File returns in one call.
  ''' </summary>
  Private Const intHelpLines As Integer = 2000
  Private Const intHelpFileNo As Integer = 1
  Public intMatches As Integer
  Public Qry As String
  ''' <summary>
  ''' Single form instance created with the module; Main, GetCaption and ChangeInterface all set
  ''' properties on this same object.
  ''' </summary>
  Public addressFrm As New frmFindAddress
  Public intHelpLineCount As Integer

  ''' <summary>
  ''' Total record count, checked in Main; below 1 the program exits.
  ''' </summary>
  Public intDBRecords As Long
  ''' <summary>
  ''' Count of street-only records for the selected data type, refreshed by GetCaption when street
  ''' search is switched on.
  ''' </summary>
  Public intDBStreetRecords As Long

  Public blnShowPicture As Boolean
  Public intTwipsPerRow As Integer

  Public xgLicensed As Boolean

  Public gvCalledBy As String
  Public gvPointStyle As String
  Public gvDataBaseName As String
  Public gvMaxNumRows As Integer
  Public gvMinNumRows As Integer
  Public gvNumRowsInListBox As Integer
  Public gvStreetTypeList As String
  Public gvStreetOnly As String
  Public gvDebug As Boolean
  Public gvMinHits As Integer
  Public gvMaxHits As Integer
  Public intZoomScale As Integer

  Declare Function SetSysModalWindow Lib "User" (ByVal hWnd As Integer) As Integer
  Declare Function SetWindowPos Lib "User32" (ByVal hWnd As Long, ByVal hWndInsertAfter As Long, ByVal x As Long, ByVal y As Long, ByVal cx As Long, ByVal cy As Long, ByVal WFlags As Long) As Long

  <STAThread()>
  Sub Main()
    Dim strIniFile As String
    Dim strTwipsPerRow As String
    Dim aryDataTypes As Array
    Dim blnDBSet As Boolean
    Dim strScreenWidth As String

    Dim blnREturn As Boolean

    ' Any exception from DDE setup through closing the form lands in the Catch, which reports it
    ' and then falls through to the DDE shutdown below.
    Try
      '---this is the dde request handling---
      initDDE()


      'this call checks the licence
      blnREturn = valdeRio.LicFunctions.checkLicence(False)

      ' When the licence check fails nothing else runs, and control drops to the DDE shutdown
      ' after the Try.
      If blnREturn = False Then
        '** no valid licence available so do not
        '** run the actual application
      Else

        strIniFile = My.Application.Info.DirectoryPath & "\XG_ADD.INI"
        If My.Computer.FileSystem.FileExists(strIniFile) = True Then
          ' Registers the INI path under the SYS alias; every later GetPrivateINI call passing
          ' "SYS" reads this file, so this must come first.
          valdeRio.INIFunctions.setSysINILocation(strIniFile)

          If valdeRio.INIFunctions.GetPrivateINIInt("Setup", "Debug", "SYS") = 1 Then
            gvDebug = True
          Else
            gvDebug = False
          End If

          gvDataBaseName = valdeRio.INIFunctions.GetPrivateINIString("Setup", "DatabaseName", "SYS")

          strTwipsPerRow = valdeRio.INIFunctions.GetPrivateINIString("Setup", "TwixsPerRow", "SYS")
          ' An empty TwixsPerRow setting falls back to 265; a non-numeric one makes CInt throw
          ' into the Catch.
          If strTwipsPerRow.Trim <> "" Then
            intTwipsPerRow = CInt(strTwipsPerRow)
          Else
            intTwipsPerRow = 265   'original value
          End If

          If gvDebug = True Then
            MessageBox.Show("Database Name = " & gvDataBaseName, "Debug Print", MessageBoxButtons.OK)
          End If

          '---define the default database set---
          blnDBSet = valdeRio.AFFunctions.setDBConnection(gvDataBaseName, ";User Id=admin;Password=;")

          '---check if the database has any records---
          intDBRecords = valdeRio.AFFunctions.countDBRecords("", "", False)
          ' End stops the whole process at once, so neither the form nor the DDE shutdown code
          ' runs.
          If intDBRecords < 1 Then
            MessageBox.Show("There are no records in the database (" & gvDataBaseName & ")." & " Run the Address Finder Setup (xg_addsu.exe) to import data and then rerun Address Finder.", "Address Finder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End
          End If

          'start of adding street type list code
          gvStreetTypeList = valdeRio.INIFunctions.GetPrivateINIString("Setup", "StreetTypeList", "SYS")
          'replace all occurences of ';' and ',' with '#'
          gvStreetTypeList = gvStreetTypeList.Replace(";", "#")
          ' Normalises separators so each street type is wrapped in '#', e.g. "St;Rd,Ave" becomes
          ' "St#Rd#Ave" here and "#St#Rd#Ave#" after the next two checks.
          gvStreetTypeList = gvStreetTypeList.Replace(",", "#")
          'check if string start with a '#' and add it if not.
          If gvStreetTypeList.Substring(0, 1) <> "#" Then
            gvStreetTypeList = "#" & gvStreetTypeList
          End If
          'check if string ends with a '#'; and add it if not.
          If gvStreetTypeList.Substring(gvStreetTypeList.Length - 1, 1) <> "#" Then
            gvStreetTypeList = gvStreetTypeList & "#"
          End If
          'end of adding street type list code

          'get minimum number of hits to configure number of retrieved records
          gvMinHits = valdeRio.INIFunctions.GetPrivateINIInt("Setup", "HitsThreshold", "SYS")
          gvMaxHits = 500
          'get INI File Setting for Maximum Number of Records to Retrieve
          gvMaxHits = valdeRio.INIFunctions.GetPrivateINIInt("Setup", "MaxHits", "SYS")
          ' The 500 preset above is overwritten by the INI value, so this clamp is what enforces
          ' the floor: MaxHits 200 becomes 500, while 800 stays 800.
          If gvMaxHits < 500 Then
            gvMaxHits = 500
          End If

          If gvDebug = True Then
            MessageBox.Show("Command line = " & Command(), "Debug Print", MessageBoxButtons.OK)
          End If

          gvCalledBy = ""

          '---from command line - calling the proper application---

          If Command.ToUpper.IndexOf("A") <> -1 Then
            gvCalledBy = "Access"
          End If

          If Command.ToUpper.IndexOf("M") <> -1 Then
            gvCalledBy = valdeRio.INIFunctions.GetPrivateINIString("Setup", "CalledBy", "SYS")
          End If


          gvNumRowsInListBox = 4

          '---get the default minimum and maximum number of rows---
          gvMaxNumRows = valdeRio.INIFunctions.GetPrivateINIInt("Setup", "MaxRows", "SYS")
          gvMinNumRows = valdeRio.INIFunctions.GetPrivateINIInt("Setup", "MinRows", "SYS")

          strScreenWidth = valdeRio.INIFunctions.GetPrivateINIString("Setup", "FormWidth", "SYS")
          If strScreenWidth.Trim <> "" Then
            Dim sWidth As Integer
            sWidth = CInt(strScreenWidth)
            ' FormWidth can only widen the form; a value at or below its current width is ignored.
            If sWidth > addressFrm.Width Then
              addressFrm.Width = sWidth
            End If
          End If


          '****added Zoom Scale to INI File
          intZoomScale = 0
          intZoomScale = valdeRio.INIFunctions.GetPrivateINIInt("Setup", "ZoomScale", "SYS")
          ' A missing or non-positive ZoomScale, e.g. 0, becomes 500.
          If intZoomScale < 1 Then
            intZoomScale = 500
          End If

          '---show the point if needed--
          gvPointStyle = valdeRio.INIFunctions.GetPrivateINIString("Setup", "PointStyle", "SYS")

          If valdeRio.INIFunctions.GetPrivateINIInt("Setup", "MarkPoint", "SYS") = 1 Then
            addressFrm.mnuMarkLocation.Checked = True
          Else
            addressFrm.mnuMarkLocation.Checked = False
          End If

          '*****add picture code******
          strScreenWidth = ""
          strScreenWidth = valdeRio.INIFunctions.GetPrivateINIString("Setup", "ShowPicture", "SYS")
          ' Only an explicit "NO" hides the picture; any other value, including empty, shows it.
          If strScreenWidth.Trim.ToUpper = "NO" Then
            blnShowPicture = False
          Else
            blnShowPicture = True
          End If
          '*********end of additional code

          '---process events to display the form properly---
          Application.DoEvents()

          ' Any caller name, whether Access or one read from the INI, keeps the form above other
          ' windows.
          If gvCalledBy = "" Then
          Else
            addressFrm.TopMost = True
          End If

          If (gvCalledBy = "" Or gvCalledBy = "Access") Then
            ' IndexOf returning 0 means the command line begins with '+', which disables the
            ' mark-location menu.
            If Command.IndexOf("+") = 0 Then
              addressFrm.mnuMarkLocation.Enabled = False
            End If

            If gvCalledBy = "" Then
              addressFrm.statusHint.Text = "Double click on address/street to copy to clipboard"
            Else
              addressFrm.statusHint.Text = "Double click on address to select"
            End If
          Else
            addressFrm.statusHint.Text = "Double click on address to show location on map"
          End If

          '*****add picture code******
          If blnShowPicture = True Then
            addressFrm.lstDBResults.Visible = False
            addressFrm.picStartImage.Visible = True
          Else
            addressFrm.lstDBResults.Visible = True
            addressFrm.picStartImage.Visible = False
          End If
          '*********end of additional code

          gvStreetOnly = ""
          gvStreetOnly = valdeRio.INIFunctions.GetPrivateINIString("Setup", "StreetsOnlyFunction", "SYS")

          ' The data-type list from CustomDBsDefinition feeds the combo, and the combo's current
          ' text sets the initial search caption.
          aryDataTypes = valdeRio.AFFunctions.getFilteredList(False, "CustomDBsDefinition", "DataType", "", True, True, "", "")
          addressFrm.cboDataType.DataSource = aryDataTypes

          addressFrm.SearchType_Label.Text = GetCaption(addressFrm.cboDataType.Text, gvStreetOnly)


          Application.DoEvents()

          ' The combo is only enabled when there is more than one data type to choose from;
          ' ShowDialog blocks until the form closes.
          If addressFrm.cboDataType.Items.Count > 0 Then
            addressFrm.cboDataType.SelectedIndex = 0
            If addressFrm.cboDataType.Items.Count > 1 Then
              addressFrm.cboDataType.Enabled = True
            End If
            addressFrm.txtCriteria.Focus()
            addressFrm.ShowDialog()
          Else
            MessageBox.Show("No Datatypes have been setup. Re-import data and then retry.", "No Datatypes", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End
          End If

          '---process events to display the form properly---
          Application.DoEvents()

        Else
          valdeRio.AFFunctions.XG_Error(gvDebug, "The INI file could not be found", -999, My.Application.Info.ProductName, "Main", "")
        End If
      End If

    Catch ex As Exception
      valdeRio.AFFunctions.XG_Error(gvDebug, ex.Message, ex.GetHashCode, My.Application.Info.ProductName, "Main", "")
    End Try

    ' Runs whether Main finished, failed the licence check or caught an exception, unregistering
    ' the DDE service registered at the start.
    If server.IsRegistered = True Then
      stopDDE()
    End If

  End Sub

  ''' <summary>
  ''' For the ADDRESS data type, shows whichever mode button matches the current mnuDisplayStreets
  ''' state and allows street display; every other data type hides both buttons and disables street
  ''' display. The match ignores case and surrounding spaces.
  ''' </summary>
  Public Sub ChangeInterface(ByVal strDataType As String)

    '---change the interface depending on the datatype---

    Select Case strDataType.Trim.ToUpper

      Case "ADDRESS"
        If addressFrm.mnuDisplayStreets.Checked Then
          addressFrm.btnAddressMode.Visible = False
          addressFrm.btnStreetMode.Visible = True
        Else
          addressFrm.btnAddressMode.Visible = True
          addressFrm.btnStreetMode.Visible = False
        End If
        addressFrm.mnuDisplayStreets.Enabled = True

      Case Else
        addressFrm.btnAddressMode.Visible = False
        addressFrm.btnStreetMode.Visible = False
        addressFrm.mnuDisplayStreets.Enabled = False

    End Select

  End Sub

  ''' <summary>
  ''' Resets the form's search controls and returns the caption for the search-type label. strString
  ''' only decides whether a data type is selected; the caption itself is built from
  ''' cboDataType.Text, e.g. " places " gives "Search PLACES records". Street search is enabled only
  ''' when strStreets is "YES" and the selected data type has street records, and it then starts in
  ''' address mode.
  ''' </summary>
  Public Function GetCaption(ByVal strString As String, ByVal strStreets As String) As String

    Dim searchLabel As String

    '--added code for the postcode format set up by the user
    addressFrm.PostcodeFormat_Label.Visible = False

    'added code for the add street information
    addressFrm.StreetSearchInfo_Label.Visible = False

    ' An empty data type still leaves the criteria box and search button enabled but disables all
    ' street-mode controls.
    If strString.Trim <> "" Then
      searchLabel = " "
      addressFrm.txtCriteria.Enabled = True   'set as false originally
      addressFrm.cmdSearch.Enabled = True

      addressFrm.mnuDisplayStreets.Enabled = False
      addressFrm.btnAddressMode.Enabled = False
      addressFrm.btnStreetMode.Enabled = False

      '*****updated the way it is handling records with no street number
      If strStreets.Trim.ToUpper = "YES" Then
        intDBStreetRecords = valdeRio.AFFunctions.countDBRecords("", addressFrm.cboDataType.Text.Trim, True)
        If intDBStreetRecords > 0 Then
          addressFrm.mnuDisplayStreets.Enabled = True
          addressFrm.btnAddressMode.Enabled = True
          addressFrm.btnStreetMode.Enabled = True

          addressFrm.mnuDisplayStreets.Checked = False
          addressFrm.btnAddressMode.Visible = True
          addressFrm.btnStreetMode.Visible = False
        End If
      End If

      ' ALL DATATYPES and ADDRESS get fixed captions; ADDRESS also shows the postcode format hint
      ' hidden at the top.
      If addressFrm.cboDataType.Text.Trim.ToUpper = "ALL DATATYPES" Then

        searchLabel = "Search ALL records"

      Else

        If addressFrm.cboDataType.Text.Trim.ToUpper = "ADDRESS" Then

          '**serach by postcode
          addressFrm.PostcodeFormat_Label.Visible = True

          searchLabel = "Search ALL ADDRESS records"
        Else

          searchLabel = "Search " & addressFrm.cboDataType.Text.Trim.ToUpper & " records"
        End If

      End If

    Else
      searchLabel = "Select a Data Type"
      addressFrm.txtCriteria.Enabled = True
      addressFrm.mnuDisplayStreets.Enabled = False
      addressFrm.btnAddressMode.Enabled = False
      addressFrm.btnStreetMode.Enabled = False
      addressFrm.cmdSearch.Enabled = True

    End If

    '---show the search placenames data types---
    Return searchLabel

  End Function

  ''' <summary>
  ''' Returns up to 2000 lines of the help file named in My.Settings, starting at the 1-based
  ''' StartLine, one line per row in column helpLine, and stores a count in intHelpLineCount. Any
  ''' read error returns Nothing.
  ''' </summary>
  Public Function Read_Help_File(ByVal StartLine As Object) As DataTable

    Dim StreamReader As StreamReader
    Dim MyString As String
    Dim HelpFile As String
    Dim Help_Table As New DataTable
    Dim Help_Row As DataRow
    Dim RowCount As Integer

    HelpFile = My.Application.Info.DirectoryPath & "\" & My.Settings.helpFile

    If HelpFile.Trim <> "" Then

      Try
        StreamReader = New StreamReader(HelpFile)
        Help_Table.Columns.Add("helpLine", Type.GetType("System.String"))

        ' StartLine values below 1 are treated as 1.
        If StartLine < 1 Then
          StartLine = 1
        End If

        For RowCount = 1 To (StartLine - 1)
          MyString = StreamReader.ReadLine
        Next

        For RowCount = (StartLine) To (StartLine + intHelpLines - 1)
          If StreamReader.EndOfStream Then
            Exit For
          Else
            MyString = StreamReader.ReadLine

            Help_Row = Help_Table.NewRow
            Help_Row.Item(0) = MyString

            Help_Table.Rows.Add(Help_Row)
          End If
        Next

        ' RowCount is one past the last line read: it reaches StartLine + 2000 when the window
        ' fills, or stops at the first unread line at end of file, e.g. 6 for StartLine 1 and a
        ' 5-line file.
        intHelpLineCount = RowCount
        StreamReader.Close()
        Return Help_Table

      Catch eX As Exception
        Return Nothing
      End Try
    Else
      Return Nothing
    End If

  End Function

End Module
