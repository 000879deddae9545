<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetup))
        Me.mnuMain = New System.Windows.Forms.MenuStrip
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.grpImport = New System.Windows.Forms.GroupBox
        Me.optAddLayer = New System.Windows.Forms.RadioButton
        Me.cboAB_FileType = New System.Windows.Forms.ComboBox
        Me.cboAL_Type = New System.Windows.Forms.ComboBox
        Me.cboAB_Type = New System.Windows.Forms.ComboBox
        Me.cboAP_Type = New System.Windows.Forms.ComboBox
        Me.cboCustomDB = New System.Windows.Forms.ComboBox
        Me.chkIndex = New System.Windows.Forms.CheckBox
        Me.optCustom = New System.Windows.Forms.RadioButton
        Me.optNLPG_DTF = New System.Windows.Forms.RadioButton
        Me.optAddLayer2 = New System.Windows.Forms.RadioButton
        Me.optMI_BS7666 = New System.Windows.Forms.RadioButton
        Me.optAddPt = New System.Windows.Forms.RadioButton
        Me.optAddBase = New System.Windows.Forms.RadioButton
        Me.cmdImport = New System.Windows.Forms.Button
        Me.grpDBEntries = New System.Windows.Forms.GroupBox
        Me.noDBRecords = New System.Windows.Forms.Label
        Me.noDBRecords_Label = New System.Windows.Forms.Label
        Me.grpCommands = New System.Windows.Forms.GroupBox
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdConfigCustom = New System.Windows.Forms.Button
        Me.cmdCreatePoints = New System.Windows.Forms.Button
        Me.cmdIndexData = New System.Windows.Forms.Button
        Me.statusBar = New System.Windows.Forms.StatusStrip
        Me.statusText = New System.Windows.Forms.ToolStripStatusLabel
        Me.progBar = New System.Windows.Forms.ProgressBar
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog
        Me.mnuMain.SuspendLayout()
        Me.grpImport.SuspendLayout()
        Me.grpDBEntries.SuspendLayout()
        Me.grpCommands.SuspendLayout()
        Me.statusBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.BackgroundImage = My.Resources.Resources.MenuBar
        Me.mnuMain.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(240, 24)
        Me.mnuMain.TabIndex = 0
        Me.mnuMain.Text = "MenuStrip1"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuHelp.Text = "&Help"
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(107, 22)
        Me.mnuAbout.Text = "&About"
        '
        'grpImport
        '
        Me.grpImport.BackColor = System.Drawing.Color.Transparent
        Me.grpImport.Controls.Add(Me.optAddLayer)
        Me.grpImport.Controls.Add(Me.cboAB_FileType)
        Me.grpImport.Controls.Add(Me.cboAL_Type)
        Me.grpImport.Controls.Add(Me.cboAB_Type)
        Me.grpImport.Controls.Add(Me.cboAP_Type)
        Me.grpImport.Controls.Add(Me.cboCustomDB)
        Me.grpImport.Controls.Add(Me.chkIndex)
        Me.grpImport.Controls.Add(Me.optCustom)
        Me.grpImport.Controls.Add(Me.optNLPG_DTF)
        Me.grpImport.Controls.Add(Me.optAddLayer2)
        Me.grpImport.Controls.Add(Me.optMI_BS7666)
        Me.grpImport.Controls.Add(Me.optAddPt)
        Me.grpImport.Controls.Add(Me.optAddBase)
        Me.grpImport.Controls.Add(Me.cmdImport)
        Me.grpImport.Location = New System.Drawing.Point(10, 27)
        Me.grpImport.Name = "grpImport"
        Me.grpImport.Size = New System.Drawing.Size(220, 298)
        Me.grpImport.TabIndex = 1
        Me.grpImport.TabStop = False
        '
        'optAddLayer
        '
        Me.optAddLayer.AutoSize = True
        Me.optAddLayer.Location = New System.Drawing.Point(11, 96)
        Me.optAddLayer.Name = "optAddLayer"
        Me.optAddLayer.Size = New System.Drawing.Size(92, 17)
        Me.optAddLayer.TabIndex = 14
        Me.optAddLayer.Text = "Address Layer"
        Me.optAddLayer.UseVisualStyleBackColor = True
        '
        'cboAB_FileType
        '
        Me.cboAB_FileType.FormattingEnabled = True
        Me.cboAB_FileType.Items.AddRange(New Object() {"CSV", "GML"})
        Me.cboAB_FileType.Location = New System.Drawing.Point(146, 69)
        Me.cboAB_FileType.Name = "cboAB_FileType"
        Me.cboAB_FileType.Size = New System.Drawing.Size(66, 21)
        Me.cboAB_FileType.TabIndex = 13
        Me.cboAB_FileType.Text = "CSV"
        '
        'cboAL_Type
        '
        Me.cboAL_Type.Enabled = False
        Me.cboAL_Type.FormattingEnabled = True
        Me.cboAL_Type.Items.AddRange(New Object() {"GML", "CSV"})
        Me.cboAL_Type.Location = New System.Drawing.Point(146, 117)
        Me.cboAL_Type.Name = "cboAL_Type"
        Me.cboAL_Type.Size = New System.Drawing.Size(66, 21)
        Me.cboAL_Type.TabIndex = 11
        Me.cboAL_Type.Text = "GML"
        '
        'cboAB_Type
        '
        Me.cboAB_Type.FormattingEnabled = True
        Me.cboAB_Type.Items.AddRange(New Object() {"Basic", "Plus", "Premium"})
        Me.cboAB_Type.Location = New System.Drawing.Point(30, 69)
        Me.cboAB_Type.Name = "cboAB_Type"
        Me.cboAB_Type.Size = New System.Drawing.Size(110, 21)
        Me.cboAB_Type.TabIndex = 10
        Me.cboAB_Type.Text = "Basic"
        '
        'cboAP_Type
        '
        Me.cboAP_Type.FormattingEnabled = True
        Me.cboAP_Type.Items.AddRange(New Object() {"CSV", "NTF"})
        Me.cboAP_Type.Location = New System.Drawing.Point(146, 140)
        Me.cboAP_Type.Name = "cboAP_Type"
        Me.cboAP_Type.Size = New System.Drawing.Size(66, 21)
        Me.cboAP_Type.TabIndex = 9
        Me.cboAP_Type.Text = "CSV"
        '
        'cboCustomDB
        '
        Me.cboCustomDB.FormattingEnabled = True
        Me.cboCustomDB.Location = New System.Drawing.Point(30, 234)
        Me.cboCustomDB.Name = "cboCustomDB"
        Me.cboCustomDB.Size = New System.Drawing.Size(182, 21)
        Me.cboCustomDB.TabIndex = 8
        '
        'chkIndex
        '
        Me.chkIndex.AutoSize = True
        Me.chkIndex.Location = New System.Drawing.Point(11, 261)
        Me.chkIndex.MaximumSize = New System.Drawing.Size(170, 30)
        Me.chkIndex.MinimumSize = New System.Drawing.Size(0, 30)
        Me.chkIndex.Name = "chkIndex"
        Me.chkIndex.Size = New System.Drawing.Size(170, 30)
        Me.chkIndex.TabIndex = 7
        Me.chkIndex.Text = "Automatically build indexes after import"
        Me.chkIndex.UseVisualStyleBackColor = True
        '
        'optCustom
        '
        Me.optCustom.AutoSize = True
        Me.optCustom.Location = New System.Drawing.Point(11, 211)
        Me.optCustom.Name = "optCustom"
        Me.optCustom.Size = New System.Drawing.Size(112, 17)
        Me.optCustom.TabIndex = 6
        Me.optCustom.Text = "Custom Database:"
        Me.optCustom.UseVisualStyleBackColor = True
        '
        'optNLPG_DTF
        '
        Me.optNLPG_DTF.AutoSize = True
        Me.optNLPG_DTF.Location = New System.Drawing.Point(11, 188)
        Me.optNLPG_DTF.Name = "optNLPG_DTF"
        Me.optNLPG_DTF.Size = New System.Drawing.Size(78, 17)
        Me.optNLPG_DTF.TabIndex = 5
        Me.optNLPG_DTF.Text = "NLPG DTF"
        Me.optNLPG_DTF.UseVisualStyleBackColor = True
        '
        'optAddLayer2
        '
        Me.optAddLayer2.AutoSize = True
        Me.optAddLayer2.Location = New System.Drawing.Point(11, 119)
        Me.optAddLayer2.Name = "optAddLayer2"
        Me.optAddLayer2.Size = New System.Drawing.Size(104, 17)
        Me.optAddLayer2.TabIndex = 4
        Me.optAddLayer2.Text = "Address Layer 2:"
        Me.optAddLayer2.UseVisualStyleBackColor = True
        '
        'optMI_BS7666
        '
        Me.optMI_BS7666.AutoSize = True
        Me.optMI_BS7666.Location = New System.Drawing.Point(11, 165)
        Me.optMI_BS7666.Name = "optMI_BS7666"
        Me.optMI_BS7666.Size = New System.Drawing.Size(105, 17)
        Me.optMI_BS7666.TabIndex = 3
        Me.optMI_BS7666.Text = "MapInfo BS7666"
        Me.optMI_BS7666.UseVisualStyleBackColor = True
        '
        'optAddPt
        '
        Me.optAddPt.AutoSize = True
        Me.optAddPt.Location = New System.Drawing.Point(11, 142)
        Me.optAddPt.Name = "optAddPt"
        Me.optAddPt.Size = New System.Drawing.Size(93, 17)
        Me.optAddPt.TabIndex = 2
        Me.optAddPt.Text = "Address Point:"
        Me.optAddPt.UseVisualStyleBackColor = True
        '
        'optAddBase
        '
        Me.optAddBase.AutoSize = True
        Me.optAddBase.Checked = True
        Me.optAddBase.Location = New System.Drawing.Point(11, 49)
        Me.optAddBase.Name = "optAddBase"
        Me.optAddBase.Size = New System.Drawing.Size(93, 17)
        Me.optAddBase.TabIndex = 1
        Me.optAddBase.TabStop = True
        Me.optAddBase.Text = "Address Base:"
        Me.optAddBase.UseVisualStyleBackColor = True
        '
        'cmdImport
        '
        Me.cmdImport.Location = New System.Drawing.Point(6, 19)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Size = New System.Drawing.Size(206, 23)
        Me.cmdImport.TabIndex = 0
        Me.cmdImport.Text = "&Import Data File(s)"
        Me.cmdImport.UseVisualStyleBackColor = True
        '
        'grpDBEntries
        '
        Me.grpDBEntries.BackColor = System.Drawing.Color.Transparent
        Me.grpDBEntries.Controls.Add(Me.noDBRecords)
        Me.grpDBEntries.Controls.Add(Me.noDBRecords_Label)
        Me.grpDBEntries.Location = New System.Drawing.Point(10, 494)
        Me.grpDBEntries.Name = "grpDBEntries"
        Me.grpDBEntries.Size = New System.Drawing.Size(220, 41)
        Me.grpDBEntries.TabIndex = 3
        Me.grpDBEntries.TabStop = False
        '
        'noDBRecords
        '
        Me.noDBRecords.AutoSize = True
        Me.noDBRecords.Location = New System.Drawing.Point(112, 16)
        Me.noDBRecords.Name = "noDBRecords"
        Me.noDBRecords.Size = New System.Drawing.Size(0, 13)
        Me.noDBRecords.TabIndex = 1
        '
        'noDBRecords_Label
        '
        Me.noDBRecords_Label.AutoSize = True
        Me.noDBRecords_Label.Location = New System.Drawing.Point(4, 16)
        Me.noDBRecords_Label.Name = "noDBRecords_Label"
        Me.noDBRecords_Label.Size = New System.Drawing.Size(100, 13)
        Me.noDBRecords_Label.TabIndex = 0
        Me.noDBRecords_Label.Text = "Entries in database:"
        '
        'grpCommands
        '
        Me.grpCommands.BackColor = System.Drawing.Color.Transparent
        Me.grpCommands.Controls.Add(Me.cmdClose)
        Me.grpCommands.Controls.Add(Me.cmdDelete)
        Me.grpCommands.Controls.Add(Me.cmdConfigCustom)
        Me.grpCommands.Controls.Add(Me.cmdCreatePoints)
        Me.grpCommands.Controls.Add(Me.cmdIndexData)
        Me.grpCommands.Location = New System.Drawing.Point(10, 324)
        Me.grpCommands.Name = "grpCommands"
        Me.grpCommands.Size = New System.Drawing.Size(220, 171)
        Me.grpCommands.TabIndex = 4
        Me.grpCommands.TabStop = False
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(6, 135)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(206, 23)
        Me.cmdClose.TabIndex = 5
        Me.cmdClose.Text = "&Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(6, 106)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(206, 23)
        Me.cmdDelete.TabIndex = 4
        Me.cmdDelete.Text = "&Delete ALL Data"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdConfigCustom
        '
        Me.cmdConfigCustom.Location = New System.Drawing.Point(6, 77)
        Me.cmdConfigCustom.Name = "cmdConfigCustom"
        Me.cmdConfigCustom.Size = New System.Drawing.Size(206, 23)
        Me.cmdConfigCustom.TabIndex = 3
        Me.cmdConfigCustom.Text = "Con&figure Custom Import"
        Me.cmdConfigCustom.UseVisualStyleBackColor = True
        '
        'cmdCreatePoints
        '
        Me.cmdCreatePoints.Location = New System.Drawing.Point(6, 48)
        Me.cmdCreatePoints.Name = "cmdCreatePoints"
        Me.cmdCreatePoints.Size = New System.Drawing.Size(206, 23)
        Me.cmdCreatePoints.TabIndex = 2
        Me.cmdCreatePoints.Text = "Create &MapInfo Points"
        Me.cmdCreatePoints.UseVisualStyleBackColor = True
        '
        'cmdIndexData
        '
        Me.cmdIndexData.Location = New System.Drawing.Point(6, 19)
        Me.cmdIndexData.Name = "cmdIndexData"
        Me.cmdIndexData.Size = New System.Drawing.Size(206, 23)
        Me.cmdIndexData.TabIndex = 1
        Me.cmdIndexData.Text = "Inde&x Address Finder Data"
        Me.cmdIndexData.UseVisualStyleBackColor = True
        '
        'statusBar
        '
        Me.statusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusText})
        Me.statusBar.Location = New System.Drawing.Point(0, 559)
        Me.statusBar.Name = "statusBar"
        Me.statusBar.Size = New System.Drawing.Size(240, 22)
        Me.statusBar.TabIndex = 5
        '
        'statusText
        '
        Me.statusText.Name = "statusText"
        Me.statusText.Size = New System.Drawing.Size(0, 17)
        '
        'progBar
        '
        Me.progBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.progBar.Location = New System.Drawing.Point(0, 544)
        Me.progBar.Margin = New System.Windows.Forms.Padding(5)
        Me.progBar.Name = "progBar"
        Me.progBar.Size = New System.Drawing.Size(240, 15)
        Me.progBar.Step = 1
        Me.progBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.progBar.TabIndex = 6
        Me.progBar.Value = 50
        Me.progBar.Visible = False
        '
        'dlgOpen
        '
        Me.dlgOpen.DefaultExt = "*"
        Me.dlgOpen.Multiselect = True
        '
        'frmSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackgroundImage = My.Resources.Resources.Background
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(240, 581)
        Me.ControlBox = False
        Me.Controls.Add(Me.progBar)
        Me.Controls.Add(Me.statusBar)
        Me.Controls.Add(Me.grpImport)
        Me.Controls.Add(Me.mnuMain)
        Me.Controls.Add(Me.grpCommands)
        Me.Controls.Add(Me.grpDBEntries)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "frmSetup"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Setup Address Finder"
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.grpImport.ResumeLayout(False)
        Me.grpImport.PerformLayout()
        Me.grpDBEntries.ResumeLayout(False)
        Me.grpDBEntries.PerformLayout()
        Me.grpCommands.ResumeLayout(False)
        Me.statusBar.ResumeLayout(False)
        Me.statusBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grpImport As System.Windows.Forms.GroupBox
    Friend WithEvents cboCustomDB As System.Windows.Forms.ComboBox
    Friend WithEvents chkIndex As System.Windows.Forms.CheckBox
    Friend WithEvents optCustom As System.Windows.Forms.RadioButton
    Friend WithEvents optNLPG_DTF As System.Windows.Forms.RadioButton
    Friend WithEvents optAddLayer2 As System.Windows.Forms.RadioButton
    Friend WithEvents optMI_BS7666 As System.Windows.Forms.RadioButton
    Friend WithEvents optAddPt As System.Windows.Forms.RadioButton
    Friend WithEvents optAddBase As System.Windows.Forms.RadioButton
    Friend WithEvents cmdImport As System.Windows.Forms.Button
    Friend WithEvents grpDBEntries As System.Windows.Forms.GroupBox
    Friend WithEvents noDBRecords As System.Windows.Forms.Label
    Friend WithEvents noDBRecords_Label As System.Windows.Forms.Label
    Friend WithEvents grpCommands As System.Windows.Forms.GroupBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdConfigCustom As System.Windows.Forms.Button
    Friend WithEvents cmdCreatePoints As System.Windows.Forms.Button
    Friend WithEvents cmdIndexData As System.Windows.Forms.Button
    Friend WithEvents statusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents progBar As System.Windows.Forms.ProgressBar
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents statusText As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cboAB_Type As System.Windows.Forms.ComboBox
    Friend WithEvents cboAB_FileType As System.Windows.Forms.ComboBox
    Friend WithEvents cboAL_Type As System.Windows.Forms.ComboBox
    Friend WithEvents cboAP_Type As System.Windows.Forms.ComboBox
    Friend WithEvents optAddLayer As System.Windows.Forms.RadioButton

End Class
