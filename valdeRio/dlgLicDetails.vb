''' <summary>
''' Collects a company name and a five-group serial, and keeps the Register button enabled only
''' while every field is valid. Each box's TextChanged handler sets its own slot in boxesCompleted
''' to 1 or 0 and then calls checkComplete. The first serial box also splits a whole pasted serial
''' across all five boxes, and those writes fire the other boxes' handlers. Register rejoins the
''' groups and hands them with the name to LicFunctions.setLicDetails.
''' </summary>
Public Class dlgLicDetails

    ' This array used to monitor the validity of data entry
    Dim boxesCompleted(5) As Integer


    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        Dim serial As String
        ' The groups are always rejoined with single dashes, whatever separators a pasted serial
        ' had.
        serial = txtSerial1.Text & "-" & txtSerial2.Text & "-" & txtSerial3.Text & "-" & _
                 txtSerial4.Text & "-" & txtSerial5.Text
        LicFunctions.setLicDetails(txtCompanyName.Text, serial)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Do nothing but escape
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub checkComplete()
        ' check to see if the whole form is ready for registering the product
        ' enable the register button if so.

        Dim allComplete As Integer = 0

        For i As Integer = 0 To 5
            allComplete = allComplete + boxesCompleted(i)
        Next

        ' Each slot holds only 0 or 1, so a sum of 6 means all six fields are valid; shortening
        ' any field again disables the button.
        If allComplete = 6 Then
            btnRegister.Enabled = True
            btnRegister.Focus()
        Else
            btnRegister.Enabled = False
        End If
    End Sub

    Private Sub txtCompanyName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCompanyName.TextChanged
        ' An empty or one-character name is incomplete, so at least two characters are needed.
        If txtCompanyName.TextLength > 1 Then
            boxesCompleted(0) = 1
        Else
            boxesCompleted(0) = 0
        End If
        checkComplete()
    End Sub

    Private Sub txtSerial1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSerial1.TextChanged
        ' Allow Cut and paste operation in this control
        Dim s As String

        s = txtSerial1.Text

        ' The paste format is chosen by total length: 33 is 25 characters plus four 2-character
        ' separators, so groups start every 7 characters.
        If s.Length = 33 Then
            ' The user has pasted the full serial number into the first  box
            txtSerial1.Text = s.Substring(0, 5)
            ' The assignment just above re-enters this handler with 5 characters, which marks slot
            ' 1 complete before the other boxes are filled.
            txtSerial2.Text = s.Substring(7, 5)
            txtSerial3.Text = s.Substring(14, 5)
            txtSerial4.Text = s.Substring(21, 5)
            txtSerial5.Text = s.Substring(28, 5)
        ElseIf s.Length = 29 Then
            ' User has omitted one of the dashes
            txtSerial1.Text = s.Substring(0, 5)
            ' Here 29 is 25 plus four 1-character separators, so groups start every 6 characters.
            txtSerial2.Text = s.Substring(6, 5)
            txtSerial3.Text = s.Substring(12, 5)
            txtSerial4.Text = s.Substring(18, 5)
            txtSerial5.Text = s.Substring(24, 5)
        ElseIf s.Length = 25 Then
            ' User has omitted two dashes
            txtSerial1.Text = s.Substring(0, 5)
            txtSerial2.Text = s.Substring(5, 5)
            txtSerial3.Text = s.Substring(10, 5)
            txtSerial4.Text = s.Substring(15, 5)
            txtSerial5.Text = s.Substring(20, 5)
        ElseIf s.Length > 5 Then ' Do nothing for shorter lengths
            ' Any other length above 5 is cut to its first 5 characters; lengths of 5 or fewer
            ' stay as typed.
            txtSerial1.Text = s.Substring(0, 5)
        End If

        If txtSerial1.TextLength = 5 Then
            boxesCompleted(1) = 1
        Else
            boxesCompleted(1) = 0
        End If
        checkComplete()
    End Sub

    Private Sub txtSerial2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSerial2.TextChanged
        ' Only exactly 5 characters counts as complete.
        If txtSerial2.TextLength = 5 Then
            boxesCompleted(2) = 1
        Else
            boxesCompleted(2) = 0
        End If
        checkComplete()
    End Sub

    Private Sub txtSerial3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSerial3.TextChanged
        If txtSerial3.TextLength = 5 Then
            boxesCompleted(3) = 1
        Else
            boxesCompleted(3) = 0
        End If
        checkComplete()
    End Sub

    Private Sub txtSerial4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSerial4.TextChanged
        If txtSerial4.TextLength = 5 Then
            boxesCompleted(4) = 1
        Else
            boxesCompleted(4) = 0
        End If
        checkComplete()
    End Sub

    Private Sub txtSerial5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSerial5.TextChanged
        If txtSerial5.TextLength = 5 Then
            boxesCompleted(5) = 1
        Else
            boxesCompleted(5) = 0
        End If
        checkComplete()
    End Sub
End Class
