<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSchema
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Info1_Label = New System.Windows.Forms.Label
        Me.Info2_Label = New System.Windows.Forms.Label
        Me.Predefined_Label = New System.Windows.Forms.Label
        Me.txtXMLSchema_Label = New System.Windows.Forms.Label
        Me.txtXMLSchema = New System.Windows.Forms.TextBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.cmdNext = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'Info1_Label
        '
        Me.Info1_Label.AutoSize = True
        Me.Info1_Label.BackColor = System.Drawing.Color.Transparent
        Me.Info1_Label.Location = New System.Drawing.Point(12, 9)
        Me.Info1_Label.Name = "Info1_Label"
        Me.Info1_Label.Size = New System.Drawing.Size(490, 13)
        Me.Info1_Label.TabIndex = 0
        Me.Info1_Label.Text = "In order to import GML data a schema file must be supplied which indicates which " & _
            "GML element should"
        '
        'Info2_Label
        '
        Me.Info2_Label.AutoSize = True
        Me.Info2_Label.BackColor = System.Drawing.Color.Transparent
        Me.Info2_Label.Location = New System.Drawing.Point(12, 25)
        Me.Info2_Label.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Info2_Label.Name = "Info2_Label"
        Me.Info2_Label.Size = New System.Drawing.Size(476, 13)
        Me.Info2_Label.TabIndex = 1
        Me.Info2_Label.Text = "be mapped to the AddressFinder fields. The schema file must be a valid XML file w" & _
            "ith no blank lines."
        '
        'Predefined_Label
        '
        Me.Predefined_Label.AutoSize = True
        Me.Predefined_Label.BackColor = System.Drawing.Color.Transparent
        Me.Predefined_Label.Location = New System.Drawing.Point(12, 50)
        Me.Predefined_Label.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Predefined_Label.Name = "Predefined_Label"
        Me.Predefined_Label.Size = New System.Drawing.Size(476, 13)
        Me.Predefined_Label.TabIndex = 2
        Me.Predefined_Label.Text = "Predefined schemas for AddressBase / AddressLayer can be found in the AddFind/Sch" & _
            "emas folder."
        '
        'txtXMLSchema_Label
        '
        Me.txtXMLSchema_Label.AutoSize = True
        Me.txtXMLSchema_Label.BackColor = System.Drawing.Color.Transparent
        Me.txtXMLSchema_Label.Location = New System.Drawing.Point(12, 75)
        Me.txtXMLSchema_Label.Margin = New System.Windows.Forms.Padding(3)
        Me.txtXMLSchema_Label.Name = "txtXMLSchema_Label"
        Me.txtXMLSchema_Label.Size = New System.Drawing.Size(253, 13)
        Me.txtXMLSchema_Label.TabIndex = 3
        Me.txtXMLSchema_Label.Text = "Select the XML schema file to use for data mapping:"
        '
        'txtXMLSchema
        '
        Me.txtXMLSchema.Location = New System.Drawing.Point(12, 94)
        Me.txtXMLSchema.Name = "txtXMLSchema"
        Me.txtXMLSchema.Size = New System.Drawing.Size(427, 20)
        Me.txtXMLSchema.TabIndex = 4
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(445, 92)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(75, 23)
        Me.cmdBrowse.TabIndex = 5
        Me.cmdBrowse.Text = "Browse..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'cmdNext
        '
        Me.cmdNext.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdNext.Enabled = False
        Me.cmdNext.Location = New System.Drawing.Point(445, 120)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(75, 23)
        Me.cmdNext.TabIndex = 6
        Me.cmdNext.Text = "Next >"
        Me.cmdNext.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(364, 120)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'dlgOpen
        '
        Me.dlgOpen.DefaultExt = "xml"
        Me.dlgOpen.Filter = "XML files (*.xml)|*.xml"
        Me.dlgOpen.Title = "Select data mapping file"
        '
        'frmSchema
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackgroundImage = My.Resources.Resources.Background
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(533, 159)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.txtXMLSchema)
        Me.Controls.Add(Me.txtXMLSchema_Label)
        Me.Controls.Add(Me.Predefined_Label)
        Me.Controls.Add(Me.Info2_Label)
        Me.Controls.Add(Me.Info1_Label)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSchema"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Import GML files - Step 1"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Info1_Label As System.Windows.Forms.Label
    Friend WithEvents Info2_Label As System.Windows.Forms.Label
    Friend WithEvents Predefined_Label As System.Windows.Forms.Label
    Friend WithEvents txtXMLSchema_Label As System.Windows.Forms.Label
    Friend WithEvents txtXMLSchema As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
End Class
