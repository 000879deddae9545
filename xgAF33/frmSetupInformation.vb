Public Class frmSetupInformation

    Public Sub New()
        ' Mono raises ValueChanged while InitializeComponent sets the designed values (the .NET
        ' Framework holds it back until EndInit), which would overwrite the running values that
        ' Load shows; they are kept across it.
        Dim minHits As Integer = Address.gvMinHits
        Dim maxHits As Integer = Address.gvMaxHits
        Dim zoomScale As Integer = Address.intZoomScale
        InitializeComponent()
        Address.gvMinHits = minHits
        Address.gvMaxHits = maxHits
        Address.intZoomScale = zoomScale
    End Sub

    Private Sub frmSetupInformation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Display the current Database name and no of records and
        ' the levels of fuzziness.

        ' DataBase Name should fit into two lines. If it's larger than 2 lines
        ' then break it at the directory separators.
        If Address.gvDataBaseName.Length > 43 Then
            Dim firstBreak, nextBreak, secondBreak As Integer

            firstBreak = 0
            nextBreak = 0
            While nextBreak < 43
                ' Keeps the last backslash at or before position 43; backslashes at 2, 20, 40 and
                ' 50 leave firstBreak at 40.
                nextBreak = Address.gvDataBaseName.IndexOf("\", firstBreak + 1)
                If nextBreak > 43 Or nextBreak = -1 Then Exit While
                firstBreak = nextBreak
            End While

            If Address.gvDataBaseName.Length > 86 Then
                secondBreak = firstBreak : nextBreak = 0
                While nextBreak < 86
                    ' Same search for a second break, starting after the first and ending at
                    ' position 86.
                    nextBreak = Address.gvDataBaseName.IndexOf("\", secondBreak + 1)
                    If nextBreak > 86 Or nextBreak = -1 Then Exit While
                    secondBreak = nextBreak
                End While
                DBName.Text = Address.gvDataBaseName.Substring(0, firstBreak) & " " & _
                    Address.gvDataBaseName.Substring(firstBreak + 1, Math.Max(secondBreak - firstBreak - 1, 0)) & " " & _
                    Address.gvDataBaseName.Substring(secondBreak + 1, Address.gvDataBaseName.Length - secondBreak - 1)

            Else
                ' The backslash at firstBreak is replaced by spaces so the label can wrap there.
                DBName.Text = Address.gvDataBaseName.Substring(0, firstBreak) & "  " & _
                    Address.gvDataBaseName.Substring(firstBreak + 1, Address.gvDataBaseName.Length - firstBreak - 1)
            End If
        Else
            DBName.Text = Address.gvDataBaseName
        End If
        StreetTypes.Text = Address.gvStreetTypeList.Replace("#", " ")
        NoRecords.Text = Address.intDBRecords
        ' Setting Value raises ValueChanged, which writes the value back to Address. Values
        ' outside Minimum and Maximum throw ArgumentOutOfRangeException.
        Threshold.Value = Address.gvMinHits
        MaxHits.Value = Address.gvMaxHits
        Zoom.Value = Address.intZoomScale

        If Address.gvDebug = True Then
            ProgressMsg.Text = "On"
        Else
            ProgressMsg.Text = "Off"
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Ok button - exit the form.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Changes reach Address at once; closing the form never undoes them.
    ''' </summary>
    Private Sub Threshold_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Threshold.ValueChanged
        Address.gvMinHits = Threshold.Value
    End Sub

    Private Sub MaxHits_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxHits.ValueChanged
        Address.gvMaxHits = MaxHits.Value

    End Sub

    Private Sub Zoom_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Zoom.ValueChanged
        Address.intZoomScale = Zoom.Value
    End Sub

End Class
