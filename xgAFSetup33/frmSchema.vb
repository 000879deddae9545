' Lets the user choose an XML schema file by browsing or typing, then validates it when the form
' closes. Browsing fills the text box, and its change handler enables Next only when the box has
' text. On closing through Next, the trimmed path must end in .xml (any case) and exist; otherwise
' closing is cancelled.
Imports System.IO

Public Class frmSchema

    ''' <summary>
    ''' Set only when validation passes; otherwise it keeps its earlier value.
    ''' </summary>
    Public strSchema As String

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click

        dlgOpen.InitialDirectory = My.Application.Info.DirectoryPath & "\Schemas"

        If dlgOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
            If dlgOpen.FileName.Trim = "" Then
                MessageBox.Show("No AddressFinder schema file chosen.", "No Schema File", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                txtXMLSchema.Text = dlgOpen.FileName
            End If
        End If

    End Sub

    Private Sub txtXMLSchema_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtXMLSchema.TextChanged

        ' Whitespace-only text still enables Next; the closing check then rejects it because it
        ' has no extension.
        If txtXMLSchema.Text <> "" Then
            cmdNext.Enabled = True
        Else
            cmdNext.Enabled = False
        End If

    End Sub

    Private Sub frmSchema_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Checks run only when the focused control's caption is "Next >", so other ways of closing
        ' skip validation.
        If sender.ActiveControl.Text = "Next >" Then

            If Path.GetExtension(txtXMLSchema.Text.Trim).ToUpper = ".XML" Then

                If File.Exists(txtXMLSchema.Text.Trim) Then
                    strSchema = txtXMLSchema.Text.Trim
                Else
                    MessageBox.Show("The schema file does not exist. Please check the path and try again.", "Schema File Missing", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Cancelling keeps the form open so the path can be corrected.
                    e.Cancel = True
                    Exit Sub
                End If

            Else
                MessageBox.Show("The schema file is not an XML file. Please select an XML file and try again.", "Incorrect File Format", MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True
                Exit Sub
            End If

        End If

    End Sub

End Class
