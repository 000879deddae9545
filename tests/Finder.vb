Imports System.Reflection
Imports xgAF3_3

''' <summary>
''' Address Finder behind the licence gate: the state Address.Main sets after checkLicence, read
''' from the shipped XG_ADD.INI over a test database, and a new search form shown without blocking.
''' </summary>
Public Module Finder

    Public Function Start(Optional ByVal calledBy As String = "") As frmFindAddress
        Dim ini As String = IO.Path.Combine(TestDatabase.BinFolder, "XG_ADD.INI")
        valdeRio.INIFunctions.setSysINILocation(ini)
        Address.addressFrm = New frmFindAddress
        Address.gvDebug = valdeRio.INIFunctions.GetPrivateINIInt("Setup", "Debug", "SYS") = 1
        Address.intTwipsPerRow = 265
        Address.intDBRecords = valdeRio.AFFunctions.countDBRecords("", "", False)
        Address.gvMinHits = valdeRio.INIFunctions.GetPrivateINIInt("Setup", "HitsThreshold", "SYS")
        Address.gvMaxHits = valdeRio.INIFunctions.GetPrivateINIInt("Setup", "MaxHits", "SYS")
        Address.gvCalledBy = calledBy
        Address.gvMaxNumRows = valdeRio.INIFunctions.GetPrivateINIInt("Setup", "MaxRows", "SYS")
        Address.gvMinNumRows = valdeRio.INIFunctions.GetPrivateINIInt("Setup", "MinRows", "SYS")
        Address.intZoomScale = valdeRio.INIFunctions.GetPrivateINIInt("Setup", "ZoomScale", "SYS")
        Address.gvPointStyle = valdeRio.INIFunctions.GetPrivateINIString("Setup", "PointStyle", "SYS")
        Address.addressFrm.mnuMarkLocation.Checked = valdeRio.INIFunctions.GetPrivateINIInt("Setup", "MarkPoint", "SYS") = 1
        Address.gvStreetOnly = valdeRio.INIFunctions.GetPrivateINIString("Setup", "StreetsOnlyFunction", "SYS")
        Address.addressFrm.cboDataType.DataSource = valdeRio.AFFunctions.getFilteredList(False, "CustomDBsDefinition", "DataType", "", True, True, "", "")
        Address.addressFrm.SearchType_Label.Text = Address.GetCaption(Address.addressFrm.cboDataType.Text, Address.gvStreetOnly)
        Address.addressFrm.Show()
        Address.addressFrm.cboDataType.SelectedIndex = 0
        Application.DoEvents()
        Return Address.addressFrm
    End Function

    ''' <summary>Types the criteria, picks the data type and presses Search; returns the messages shown.</summary>
    Public Function Search(ByVal form As frmFindAddress, ByVal criteria As String, ByVal dataType As String, Optional ByVal answer As Func(Of Form, Boolean) = Nothing) As List(Of String)
        form.cboDataType.SelectedItem = dataType
        form.txtCriteria.Text = criteria
        Return New Modal(answer).Run(Sub() form.cmdSearch.PerformClick())
    End Function

    ''' <summary>The lines the result list shows.</summary>
    Public Function Results(ByVal form As frmFindAddress) As List(Of String)
        Dim lines As New List(Of String)
        For i As Integer = 0 To form.lstDBResults.Items.Count - 1
            lines.Add(form.lstDBResults.GetItemText(form.lstDBResults.Items(i)))
        Next
        Return lines
    End Function

    ''' <summary>Raises one of the form's private event handlers, as a click or key press would.</summary>
    Public Sub Raise(ByVal form As Form, ByVal handler As String, ByVal e As EventArgs)
        form.GetType().GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, {form, e})
    End Sub

    ''' <summary>Answers "This query may take a while - can you be more specific?" with No.</summary>
    Public ReadOnly NotMoreSpecific As Func(Of Form, Boolean) = Modal.Reply("This query may take a while", "No")

End Module
