''' <summary>
''' Shows import options for the dataset name passed to the constructor: address format (RM or
''' NLPG), street state codes and LPI log status codes. On load it reads saved settings into the
''' shared gv variables and sets the controls from them. On OK it rebuilds comma-separated code
''' lists from the checkboxes into those variables and, if Default is ticked, writes them back.
''' Ticking log status 6 or 8 forces state 1 or 4 on, and choosing RM disables the state and log
''' groups.
''' </summary>
Public Class frmImportOptions

    ''' <summary>
    ''' Compared with "NLPG" and "AddressBase Plus" to decide which groups are enabled, shown and
    ''' saved.
    ''' </summary>
    Private _dataset As String
    ''' <summary>
    ''' True when state 1 was already on before log status 6 forced it, so unticking log status 6
    ''' leaves it on.
    ''' </summary>
    Private state1PrevChked As Boolean
    ''' <summary>
    ''' Same as state1PrevChked, but for state 4 and log status 8.
    ''' </summary>
    Private state4PrevChked As Boolean

    Public Sub New(ByVal dataset As String)
        ' Set before InitializeComponent so the value is in place by the time Load runs.
        _dataset = dataset
        InitializeComponent()
    End Sub

    Private Sub frmImportOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        state1PrevChked = False
        state4PrevChked = False
        ' NLPG is the default, and this raises optNLPG_CheckedChanged, enabling both groups; only
        ' non-NLPG datasets may then switch to RM from the saved format.
        optNLPG.Checked = True

        If _dataset = "NLPG" Then
            grpFormat.Enabled = False
        Else
            gvABFormat = valdeRio.INIFunctions.GetPrivateINIString("AddressBase", "Format", "SYS")
            If gvABFormat = "RM" Then optRM.Checked = True
        End If

        'no option for address ONLY files for state or log status.
        If _dataset = "AddressBase Plus" Then
            grpLogStatus.Visible = False
            grpState.Visible = False
            ' Moves the checkbox and button up into the space left by the hidden groups, then
            ' shrinks the form to match.
            chkDefault.Location = New Point(chkDefault.Location.X, 86)
            btnOK.Location = New Point(btnOK.Location.X, 86)
            Me.Height = 165
        Else
            'get and set street state filter
            gvStateList = valdeRio.INIFunctions.GetPrivateINIString("NLPG DTF", "StreetState", "SYS")

            ' With no saved list, only state 2 is ticked.
            If gvStateList = "" Then
                chkState2.Checked = True
            Else
                Dim temp() As String
                ' For example, "1,4" ticks states 1 and 4 and sets both Prev flags. Codes are
                ' matched exactly, so unknown or space-padded entries are ignored.
                temp = (gvStateList.Split(","c))
                Dim i As String
                For Each i In temp
                    Select Case i
                        Case "1"
                            chkState1.Checked = True
                            state1PrevChked = True
                        Case "2"
                            chkState2.Checked = True
                        Case "4"
                            chkState4.Checked = True
                            state4PrevChked = True
                    End Select
                Next
            End If

            'get and set log status
            gvLogStatusList = valdeRio.INIFunctions.GetPrivateINIString("NLPG DTF", "LPILogStatus", "SYS")

            ' With no saved list, only log status 1 is ticked.
            If gvLogStatusList = "" Then
                chkLS1.Checked = True
            Else
                Dim temp() As String
                temp = (gvLogStatusList.Split(","c))
                Dim i As String
                For Each i In temp
                    Select Case i
                        Case "1"
                            chkLS1.Checked = True
                        Case "3"
                            chkLS3.Checked = True
                        ' States are loaded first, so the LS6 and LS8 handlers fired here see the
                        ' saved state boxes. A state already saved keeps its Prev flag true, and a
                        ' missing one is forced on with the flag false.
                        Case "6"
                            chkLS6.Checked = True
                        Case "8"
                            chkLS8.Checked = True
                    End Select
                Next
            End If

        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim logWrite As New List(Of String)
        Dim stateWrite As New List(Of String)

        'Set Address Format
        If optRM.Checked Then
            ' Always set from the radio buttons, even when Default is off or the format group is
            ' disabled.
            gvABFormat = "RM"
        Else
            gvABFormat = "NLPG"
        End If

        'Add entries to lists from checkboxes
        If _dataset <> "AddressBase Plus" Then
            If chkLS1.Checked Then logWrite.Add("1")
            If chkLS3.Checked Then logWrite.Add("3")
            If chkLS6.Checked Then logWrite.Add("6")
            If chkLS8.Checked Then logWrite.Add("8")
            gvLogStatusList = ""
            For i As Integer = 0 To logWrite.Count - 1
                gvLogStatusList = gvLogStatusList & logWrite(i) & ","
            Next
            ' Drops the trailing comma, so ticking 1 and 8 gives "1,8"; with nothing ticked the
            ' list stays empty.
            If gvLogStatusList.Length > 0 Then gvLogStatusList = gvLogStatusList.Substring(0, gvLogStatusList.Length - 1)

            gvStateList = ""
            If chkState1.Checked Then stateWrite.Add("1")
            If chkState2.Checked Then stateWrite.Add("2")
            If chkState4.Checked Then stateWrite.Add("4")
            For j As Integer = 0 To stateWrite.Count - 1
                gvStateList = gvStateList & stateWrite(j) & ","
            Next
            If gvStateList.Length > 0 Then gvStateList = gvStateList.Substring(0, gvStateList.Length - 1)
        End If

        'Add string to sys file
        If chkDefault.Checked Then
            ' The format is saved only when it could be chosen, so an NLPG import keeps it.
            If grpFormat.Enabled Then valdeRio.INIFunctions.setPrivateINIValue("AddressBase", "Format", gvABFormat)
            If _dataset <> "AddressBase Plus" Then
                valdeRio.INIFunctions.setPrivateINIValue("NLPG DTF", "LPILogStatus", gvLogStatusList)
                valdeRio.INIFunctions.setPrivateINIValue("NLPG DTF", "StreetState", gvStateList)
            End If
        End If

        ' When Default is off, the updated gv values remain in use for this run but are not saved.
        Me.Close()
    End Sub

    Private Sub chkLS6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLS6.CheckedChanged
        ' Ticking forces state 1 on; unticking clears it only if this handler was what turned it
        ' on.
        If chkLS6.Checked Then
            If chkState1.Checked Then
                state1PrevChked = True
            Else
                state1PrevChked = False
                chkState1.Checked = True
            End If
        Else
            If Not state1PrevChked Then chkState1.Checked = False
        End If
    End Sub

    Private Sub chkLS8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLS8.CheckedChanged
        ' Ticking forces state 4 on; unticking clears it only if this handler was what turned it
        ' on.
        If chkLS8.Checked Then
            If chkState4.Checked Then
                state4PrevChked = True
            Else
                state4PrevChked = False
                chkState4.Checked = True
            End If
        Else
            If Not state4PrevChked Then chkState4.Checked = False
        End If
    End Sub

    Private Sub optNLPG_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optNLPG.CheckedChanged
        ' Only reacts when this option becomes checked, because disabling is handled by
        ' optRM_CheckedChanged.
        If optNLPG.Checked = True Then
            grpLogStatus.Enabled = True
            grpState.Enabled = True
        End If
    End Sub

    Private Sub optRM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRM.CheckedChanged
        If optRM.Checked = True Then
            ' The disabled checkboxes keep their ticks, and btnOK_Click still reads them.
            grpLogStatus.Enabled = False
            grpState.Enabled = False
        End If
    End Sub

End Class
