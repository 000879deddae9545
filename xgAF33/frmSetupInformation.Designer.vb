<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetupInformation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetupInformation))
        Me.DBName_Label = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Threshold_Label = New System.Windows.Forms.Label
        Me.ProgressMsg = New System.Windows.Forms.Label
        Me.NoRecords = New System.Windows.Forms.Label
        Me.ProgressMsg_Label = New System.Windows.Forms.Label
        Me.Metres_Label = New System.Windows.Forms.Label
        Me.Zoom_Label = New System.Windows.Forms.Label
        Me.MaxHits_Label = New System.Windows.Forms.Label
        Me.NoRecords_Label = New System.Windows.Forms.Label
        Me.StreetTypes = New System.Windows.Forms.Label
        Me.DBName = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.streetTypes_Label = New System.Windows.Forms.Label
        Me.Threshold = New System.Windows.Forms.NumericUpDown
        Me.MaxHits = New System.Windows.Forms.NumericUpDown
        Me.Zoom = New System.Windows.Forms.NumericUpDown
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.Threshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxHits, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Zoom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DBName_Label
        '
        Me.DBName_Label.AutoSize = True
        Me.DBName_Label.BackColor = System.Drawing.Color.Transparent
        Me.DBName_Label.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DBName_Label.Location = New System.Drawing.Point(6, 7)
        Me.DBName_Label.Margin = New System.Windows.Forms.Padding(3)
        Me.DBName_Label.Name = "DBName_Label"
        Me.DBName_Label.Size = New System.Drawing.Size(156, 13)
        Me.DBName_Label.TabIndex = 0
        Me.DBName_Label.Text = "Database Name:"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 58.60927!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 41.39073!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Threshold_Label, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.ProgressMsg, 1, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.NoRecords, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.ProgressMsg_Label, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.Metres_Label, 2, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.Zoom_Label, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.MaxHits_Label, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.NoRecords_Label, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.StreetTypes, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.DBName, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cmdOK, 1, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.DBName_Label, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.streetTypes_Label, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Threshold, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.MaxHits, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Zoom, 1, 7)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(5, 10)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(5)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(3)
        Me.TableLayoutPanel1.RowCount = 10
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(321, 445)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'Threshold_Label
        '
        Me.Threshold_Label.AutoSize = True
        Me.Threshold_Label.BackColor = System.Drawing.Color.Transparent
        Me.Threshold_Label.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Threshold_Label.Location = New System.Drawing.Point(6, 321)
        Me.Threshold_Label.Margin = New System.Windows.Forms.Padding(3)
        Me.Threshold_Label.Name = "Threshold_Label"
        Me.Threshold_Label.Size = New System.Drawing.Size(156, 13)
        Me.Threshold_Label.TabIndex = 23
        Me.Threshold_Label.Text = "Quick Search Trigger Level:"
        '
        'ProgressMsg
        '
        Me.ProgressMsg.AutoSize = True
        Me.ProgressMsg.BackColor = System.Drawing.Color.Transparent
        Me.ProgressMsg.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ProgressMsg.Location = New System.Drawing.Point(168, 396)
        Me.ProgressMsg.Margin = New System.Windows.Forms.Padding(3)
        Me.ProgressMsg.Name = "ProgressMsg"
        Me.ProgressMsg.Size = New System.Drawing.Size(108, 13)
        Me.ProgressMsg.TabIndex = 13
        '
        'NoRecords
        '
        Me.NoRecords.AutoSize = True
        Me.NoRecords.BackColor = System.Drawing.Color.Transparent
        Me.NoRecords.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NoRecords.Location = New System.Drawing.Point(168, 296)
        Me.NoRecords.Margin = New System.Windows.Forms.Padding(3)
        Me.NoRecords.Name = "NoRecords"
        Me.NoRecords.Size = New System.Drawing.Size(108, 13)
        Me.NoRecords.TabIndex = 12
        '
        'ProgressMsg_Label
        '
        Me.ProgressMsg_Label.AutoSize = True
        Me.ProgressMsg_Label.BackColor = System.Drawing.Color.Transparent
        Me.ProgressMsg_Label.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ProgressMsg_Label.Location = New System.Drawing.Point(6, 396)
        Me.ProgressMsg_Label.Margin = New System.Windows.Forms.Padding(3)
        Me.ProgressMsg_Label.Name = "ProgressMsg_Label"
        Me.ProgressMsg_Label.Size = New System.Drawing.Size(156, 13)
        Me.ProgressMsg_Label.TabIndex = 11
        Me.ProgressMsg_Label.Text = "Display Progress Messages:"
        '
        'Metres_Label
        '
        Me.Metres_Label.AutoSize = True
        Me.Metres_Label.BackColor = System.Drawing.Color.Transparent
        Me.Metres_Label.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Metres_Label.Location = New System.Drawing.Point(282, 371)
        Me.Metres_Label.Margin = New System.Windows.Forms.Padding(3)
        Me.Metres_Label.Name = "Metres_Label"
        Me.Metres_Label.Size = New System.Drawing.Size(33, 13)
        Me.Metres_Label.TabIndex = 10
        Me.Metres_Label.Text = "m"
        '
        'Zoom_Label
        '
        Me.Zoom_Label.AutoSize = True
        Me.Zoom_Label.BackColor = System.Drawing.Color.Transparent
        Me.Zoom_Label.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Zoom_Label.Location = New System.Drawing.Point(6, 371)
        Me.Zoom_Label.Margin = New System.Windows.Forms.Padding(3)
        Me.Zoom_Label.Name = "Zoom_Label"
        Me.Zoom_Label.Size = New System.Drawing.Size(156, 13)
        Me.Zoom_Label.TabIndex = 9
        Me.Zoom_Label.Text = "Locate Window Width:"
        '
        'MaxHits_Label
        '
        Me.MaxHits_Label.AutoSize = True
        Me.MaxHits_Label.BackColor = System.Drawing.Color.Transparent
        Me.MaxHits_Label.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MaxHits_Label.Location = New System.Drawing.Point(6, 346)
        Me.MaxHits_Label.Margin = New System.Windows.Forms.Padding(3)
        Me.MaxHits_Label.Name = "MaxHits_Label"
        Me.MaxHits_Label.Size = New System.Drawing.Size(156, 13)
        Me.MaxHits_Label.TabIndex = 8
        Me.MaxHits_Label.Text = "Record Display Limit:"
        '
        'NoRecords_Label
        '
        Me.NoRecords_Label.AutoSize = True
        Me.NoRecords_Label.BackColor = System.Drawing.Color.Transparent
        Me.NoRecords_Label.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NoRecords_Label.Location = New System.Drawing.Point(6, 296)
        Me.NoRecords_Label.Margin = New System.Windows.Forms.Padding(3)
        Me.NoRecords_Label.Name = "NoRecords_Label"
        Me.NoRecords_Label.Size = New System.Drawing.Size(156, 13)
        Me.NoRecords_Label.TabIndex = 6
        Me.NoRecords_Label.Text = "No. Records In Database:"
        '
        'StreetTypes
        '
        Me.StreetTypes.AutoSize = True
        Me.StreetTypes.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.SetColumnSpan(Me.StreetTypes, 3)
        Me.StreetTypes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StreetTypes.Location = New System.Drawing.Point(6, 96)
        Me.StreetTypes.Margin = New System.Windows.Forms.Padding(3, 3, 3, 6)
        Me.StreetTypes.Name = "StreetTypes"
        Me.StreetTypes.Size = New System.Drawing.Size(309, 185)
        Me.StreetTypes.TabIndex = 5
        Me.StreetTypes.Text = "Street Types here"
        '
        'DBName
        '
        Me.DBName.AutoSize = True
        Me.DBName.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.SetColumnSpan(Me.DBName, 3)
        Me.DBName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DBName.Location = New System.Drawing.Point(6, 26)
        Me.DBName.Margin = New System.Windows.Forms.Padding(3, 3, 3, 6)
        Me.DBName.Name = "DBName"
        Me.DBName.Size = New System.Drawing.Size(309, 41)
        Me.DBName.TabIndex = 3
        Me.DBName.Text = "DB Name here"
        '
        'cmdOK
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.cmdOK, 2)
        Me.cmdOK.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmdOK.Location = New System.Drawing.Point(240, 415)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 24)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'streetTypes_Label
        '
        Me.streetTypes_Label.AutoSize = True
        Me.streetTypes_Label.BackColor = System.Drawing.Color.Transparent
        Me.streetTypes_Label.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.streetTypes_Label.Location = New System.Drawing.Point(6, 77)
        Me.streetTypes_Label.Margin = New System.Windows.Forms.Padding(3)
        Me.streetTypes_Label.Name = "streetTypes_Label"
        Me.streetTypes_Label.Size = New System.Drawing.Size(156, 13)
        Me.streetTypes_Label.TabIndex = 4
        Me.streetTypes_Label.Text = "Street Types Defined:"
        '
        'Threshold
        '
        Me.Threshold.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.Threshold.Location = New System.Drawing.Point(168, 315)
        Me.Threshold.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Threshold.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.Threshold.Name = "Threshold"
        Me.Threshold.Size = New System.Drawing.Size(108, 20)
        Me.Threshold.TabIndex = 24
        Me.Threshold.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'MaxHits
        '
        Me.MaxHits.Location = New System.Drawing.Point(168, 340)
        Me.MaxHits.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.MaxHits.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.MaxHits.Name = "MaxHits"
        Me.MaxHits.Size = New System.Drawing.Size(108, 20)
        Me.MaxHits.TabIndex = 25
        Me.MaxHits.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Zoom
        '
        Me.Zoom.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Zoom.Location = New System.Drawing.Point(168, 365)
        Me.Zoom.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Zoom.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Zoom.Name = "Zoom"
        Me.Zoom.Size = New System.Drawing.Size(108, 20)
        Me.Zoom.TabIndex = 26
        Me.Zoom.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'frmSetupInformation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackgroundImage = My.Resources.Resources.Background
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(331, 465)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSetupInformation"
        Me.Padding = New System.Windows.Forms.Padding(5, 10, 5, 10)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "INI File Settings"
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.Threshold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxHits, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Zoom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DBName_Label As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ProgressMsg As System.Windows.Forms.Label
    Friend WithEvents NoRecords As System.Windows.Forms.Label
    Friend WithEvents ProgressMsg_Label As System.Windows.Forms.Label
    Friend WithEvents Metres_Label As System.Windows.Forms.Label
    Friend WithEvents Zoom_Label As System.Windows.Forms.Label
    Friend WithEvents MaxHits_Label As System.Windows.Forms.Label
    Friend WithEvents NoRecords_Label As System.Windows.Forms.Label
    Friend WithEvents StreetTypes As System.Windows.Forms.Label
    Friend WithEvents DBName As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents streetTypes_Label As System.Windows.Forms.Label
    Friend WithEvents Threshold_Label As System.Windows.Forms.Label
    Friend WithEvents Threshold As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxHits As System.Windows.Forms.NumericUpDown
    Friend WithEvents Zoom As System.Windows.Forms.NumericUpDown
End Class
