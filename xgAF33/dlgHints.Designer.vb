<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dlgHints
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgHints))
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.SaveTxtFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.dgvHints = New System.Windows.Forms.DataGridView()
        CType(Me.dgvHints, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdOK.Location = New System.Drawing.Point(557, 275)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdSave.Location = New System.Drawing.Point(451, 275)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(100, 23)
        Me.cmdSave.TabIndex = 2
        Me.cmdSave.Text = "Save to file..."
        Me.cmdSave.Visible = False
        '
        'SaveTxtFileDialog
        '
        Me.SaveTxtFileDialog.DefaultExt = "txt"
        Me.SaveTxtFileDialog.FileName = "IntegrityResults"
        Me.SaveTxtFileDialog.Filter = "Text files|*.txt"
        Me.SaveTxtFileDialog.Title = "Save Integrity Results"
        '
        'dgvHints
        '
        Me.dgvHints.AllowUserToAddRows = False
        Me.dgvHints.AllowUserToDeleteRows = False
        Me.dgvHints.AllowUserToResizeColumns = False
        Me.dgvHints.AllowUserToResizeRows = False
        Me.dgvHints.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvHints.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.dgvHints.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvHints.ColumnHeadersVisible = False
        Me.dgvHints.Location = New System.Drawing.Point(13, 13)
        Me.dgvHints.MultiSelect = False
        Me.dgvHints.Name = "dgvHints"
        Me.dgvHints.ReadOnly = True
        Me.dgvHints.RowHeadersVisible = False
        Me.dgvHints.RowTemplate.Height = 18
        Me.dgvHints.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvHints.Size = New System.Drawing.Size(619, 256)
        Me.dgvHints.TabIndex = 3
        '
        'dlgHints
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackgroundImage = My.Resources.Resources.Background
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(644, 310)
        Me.Controls.Add(Me.dgvHints)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgHints"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " Hints And Tips"
        Me.TopMost = True
        CType(Me.dgvHints, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents SaveTxtFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents dgvHints As System.Windows.Forms.DataGridView
End Class
