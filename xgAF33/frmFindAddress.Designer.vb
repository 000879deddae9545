<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFindAddress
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFindAddress))
        Me.mnuMain = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSettings = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDisplayStreets = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMarkLocation = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHintsTips = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.statusBar = New System.Windows.Forms.StatusStrip
        Me.statusHint = New System.Windows.Forms.ToolStripStatusLabel
        Me.statusMatches = New System.Windows.Forms.ToolStripStatusLabel
        Me.statusZoom = New System.Windows.Forms.ToolStripStatusLabel
        Me.SearchType_Label = New System.Windows.Forms.Label
        Me.cmdSearch = New System.Windows.Forms.Button
        Me.btnStreetMode = New System.Windows.Forms.Button
        Me.btnAddressMode = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.Records_Label = New System.Windows.Forms.Label
        Me.For_Label = New System.Windows.Forms.Label
        Me.Search_Label = New System.Windows.Forms.Label
        Me.cboDataType = New System.Windows.Forms.ComboBox
        Me.txtCriteria = New System.Windows.Forms.TextBox
        Me.picStartImage = New System.Windows.Forms.PictureBox
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog
        Me.PostcodeFormat_Label = New System.Windows.Forms.Label
        Me.lstDBResults = New System.Windows.Forms.ListBox
        Me.StreetSearchInfo_Label = New System.Windows.Forms.Label
        Me.mnuMain.SuspendLayout()
        Me.statusBar.SuspendLayout()
        CType(Me.picStartImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.BackgroundImage = CType(resources.GetObject("mnuMain.BackgroundImage"), System.Drawing.Image)
        Me.mnuMain.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuView, Me.HelpToolStripMenuItem})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(558, 24)
        Me.mnuMain.TabIndex = 0
        Me.mnuMain.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSaveAs, Me.mnuSettings, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "&File"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Name = "mnuSaveAs"
        Me.mnuSaveAs.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSaveAs.Size = New System.Drawing.Size(154, 22)
        Me.mnuSaveAs.Text = "Save As"
        '
        'mnuSettings
        '
        Me.mnuSettings.Name = "mnuSettings"
        Me.mnuSettings.Size = New System.Drawing.Size(154, 22)
        Me.mnuSettings.Text = "&Settings"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(154, 22)
        Me.mnuExit.Text = "E&xit"
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDisplayStreets, Me.mnuMarkLocation})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(44, 20)
        Me.mnuView.Text = "&View"
        '
        'mnuDisplayStreets
        '
        Me.mnuDisplayStreets.Name = "mnuDisplayStreets"
        Me.mnuDisplayStreets.Size = New System.Drawing.Size(194, 22)
        Me.mnuDisplayStreets.Text = "&Display Only Streets"
        '
        'mnuMarkLocation
        '
        Me.mnuMarkLocation.Name = "mnuMarkLocation"
        Me.mnuMarkLocation.Size = New System.Drawing.Size(194, 22)
        Me.mnuMarkLocation.Text = "&Mark Location on Map"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHintsTips, Me.mnuAbout})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'mnuHintsTips
        '
        Me.mnuHintsTips.Name = "mnuHintsTips"
        Me.mnuHintsTips.Size = New System.Drawing.Size(150, 22)
        Me.mnuHintsTips.Text = "Hints and &Tips"
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(150, 22)
        Me.mnuAbout.Text = "&About"
        '
        'statusBar
        '
        Me.statusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusHint, Me.statusMatches, Me.statusZoom})
        Me.statusBar.Location = New System.Drawing.Point(0, 198)
        Me.statusBar.Name = "statusBar"
        Me.statusBar.Size = New System.Drawing.Size(558, 24)
        Me.statusBar.TabIndex = 1
        Me.statusBar.Text = "StatusBar"
        '
        'statusHint
        '
        Me.statusHint.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.statusHint.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenInner
        Me.statusHint.Name = "statusHint"
        Me.statusHint.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.statusHint.Size = New System.Drawing.Size(369, 19)
        Me.statusHint.Spring = True
        Me.statusHint.Text = "Hint"
        Me.statusHint.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'statusMatches
        '
        Me.statusMatches.AutoSize = False
        Me.statusMatches.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.statusMatches.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenInner
        Me.statusMatches.Name = "statusMatches"
        Me.statusMatches.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.statusMatches.Size = New System.Drawing.Size(100, 19)
        Me.statusMatches.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'statusZoom
        '
        Me.statusZoom.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.statusZoom.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenInner
        Me.statusZoom.ForeColor = System.Drawing.SystemColors.Control
        Me.statusZoom.Name = "statusZoom"
        Me.statusZoom.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.statusZoom.Size = New System.Drawing.Size(43, 19)
        Me.statusZoom.Text = "Zoom"
        Me.statusZoom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SearchType_Label
        '
        Me.SearchType_Label.AutoSize = True
        Me.SearchType_Label.BackColor = System.Drawing.Color.Transparent
        Me.SearchType_Label.ForeColor = System.Drawing.Color.Red
        Me.SearchType_Label.Location = New System.Drawing.Point(12, 34)
        Me.SearchType_Label.MaximumSize = New System.Drawing.Size(170, 0)
        Me.SearchType_Label.Name = "SearchType_Label"
        Me.SearchType_Label.Size = New System.Drawing.Size(164, 13)
        Me.SearchType_Label.TabIndex = 2
        Me.SearchType_Label.Text = "Search ONLY STREETS records"
        '
        'cmdSearch
        '
        Me.cmdSearch.Image = CType(resources.GetObject("cmdSearch.Image"), System.Drawing.Image)
        Me.cmdSearch.Location = New System.Drawing.Point(495, 54)
        Me.cmdSearch.Margin = New System.Windows.Forms.Padding(1)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(26, 26)
        Me.cmdSearch.TabIndex = 3
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'btnStreetMode
        '
        Me.btnStreetMode.Image = My.Resources.Resources.Street
        Me.btnStreetMode.Location = New System.Drawing.Point(523, 54)
        Me.btnStreetMode.Margin = New System.Windows.Forms.Padding(1)
        Me.btnStreetMode.Name = "btnStreetMode"
        Me.btnStreetMode.Size = New System.Drawing.Size(26, 26)
        Me.btnStreetMode.TabIndex = 4
        Me.btnStreetMode.UseVisualStyleBackColor = True
        '
        'btnAddressMode
        '
        Me.btnAddressMode.Image = My.Resources.Resources.Address
        Me.btnAddressMode.Location = New System.Drawing.Point(523, 54)
        Me.btnAddressMode.Margin = New System.Windows.Forms.Padding(1)
        Me.btnAddressMode.Name = "btnAddressMode"
        Me.btnAddressMode.Size = New System.Drawing.Size(26, 26)
        Me.btnAddressMode.TabIndex = 5
        Me.btnAddressMode.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Image = CType(resources.GetObject("cmdClose.Image"), System.Drawing.Image)
        Me.cmdClose.Location = New System.Drawing.Point(523, 26)
        Me.cmdClose.Margin = New System.Windows.Forms.Padding(1)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(26, 26)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'Records_Label
        '
        Me.Records_Label.AutoSize = True
        Me.Records_Label.BackColor = System.Drawing.Color.Transparent
        Me.Records_Label.Location = New System.Drawing.Point(449, 34)
        Me.Records_Label.MaximumSize = New System.Drawing.Size(170, 0)
        Me.Records_Label.Name = "Records_Label"
        Me.Records_Label.Size = New System.Drawing.Size(42, 13)
        Me.Records_Label.TabIndex = 7
        Me.Records_Label.Text = "records"
        '
        'For_Label
        '
        Me.For_Label.AutoSize = True
        Me.For_Label.BackColor = System.Drawing.Color.Transparent
        Me.For_Label.Location = New System.Drawing.Point(114, 62)
        Me.For_Label.MaximumSize = New System.Drawing.Size(170, 0)
        Me.For_Label.Name = "For_Label"
        Me.For_Label.Size = New System.Drawing.Size(19, 13)
        Me.For_Label.TabIndex = 8
        Me.For_Label.Text = "for"
        '
        'Search_Label
        '
        Me.Search_Label.AutoSize = True
        Me.Search_Label.BackColor = System.Drawing.Color.Transparent
        Me.Search_Label.Location = New System.Drawing.Point(196, 34)
        Me.Search_Label.MaximumSize = New System.Drawing.Size(170, 0)
        Me.Search_Label.Name = "Search_Label"
        Me.Search_Label.Size = New System.Drawing.Size(41, 13)
        Me.Search_Label.TabIndex = 9
        Me.Search_Label.Text = "Search"
        '
        'cboDataType
        '
        Me.cboDataType.Enabled = False
        Me.cboDataType.FormattingEnabled = True
        Me.cboDataType.Location = New System.Drawing.Point(243, 31)
        Me.cboDataType.Name = "cboDataType"
        Me.cboDataType.Size = New System.Drawing.Size(200, 21)
        Me.cboDataType.TabIndex = 10
        '
        'txtCriteria
        '
        Me.txtCriteria.Location = New System.Drawing.Point(141, 58)
        Me.txtCriteria.Name = "txtCriteria"
        Me.txtCriteria.Size = New System.Drawing.Size(350, 20)
        Me.txtCriteria.TabIndex = 11
        '
        'picStartImage
        '
        Me.picStartImage.BackColor = System.Drawing.Color.Transparent
        Me.picStartImage.Image = My.Resources.Resources.StartImage
        Me.picStartImage.Location = New System.Drawing.Point(12, 104)
        Me.picStartImage.Name = "picStartImage"
        Me.picStartImage.Size = New System.Drawing.Size(534, 80)
        Me.picStartImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picStartImage.TabIndex = 13
        Me.picStartImage.TabStop = False
        '
        'dlgSave
        '
        Me.dlgSave.DefaultExt = "txt"
        Me.dlgSave.Filter = "Text Files|*.txt"
        Me.dlgSave.Title = "Save results to"
        '
        'PostcodeFormat_Label
        '
        Me.PostcodeFormat_Label.AutoSize = True
        Me.PostcodeFormat_Label.BackColor = System.Drawing.Color.Transparent
        Me.PostcodeFormat_Label.Location = New System.Drawing.Point(138, 81)
        Me.PostcodeFormat_Label.MaximumSize = New System.Drawing.Size(340, 0)
        Me.PostcodeFormat_Label.Name = "PostcodeFormat_Label"
        Me.PostcodeFormat_Label.Size = New System.Drawing.Size(317, 13)
        Me.PostcodeFormat_Label.TabIndex = 15
        Me.PostcodeFormat_Label.Text = "NB: Full postcodes must be entered with no spaces e.g. LD30AH."
        '
        'lstDBResults
        '
        Me.lstDBResults.FormattingEnabled = True
        Me.lstDBResults.Location = New System.Drawing.Point(12, 104)
        Me.lstDBResults.Name = "lstDBResults"
        Me.lstDBResults.Size = New System.Drawing.Size(534, 82)
        Me.lstDBResults.TabIndex = 16
        Me.lstDBResults.Visible = False
        '
        'StreetSearchInfo_Label
        '
        Me.StreetSearchInfo_Label.AutoSize = True
        Me.StreetSearchInfo_Label.BackColor = System.Drawing.Color.Transparent
        Me.StreetSearchInfo_Label.Location = New System.Drawing.Point(138, 81)
        Me.StreetSearchInfo_Label.MaximumSize = New System.Drawing.Size(340, 0)
        Me.StreetSearchInfo_Label.Name = "StreetSearchInfo_Label"
        Me.StreetSearchInfo_Label.Size = New System.Drawing.Size(236, 13)
        Me.StreetSearchInfo_Label.TabIndex = 17
        Me.StreetSearchInfo_Label.Text = "NB: Search using Street Name, Locality or Town"
        Me.StreetSearchInfo_Label.Visible = False
        '
        'frmFindAddress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackgroundImage = My.Resources.Resources.Background
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(558, 222)
        Me.ControlBox = False
        Me.Controls.Add(Me.PostcodeFormat_Label)
        Me.Controls.Add(Me.txtCriteria)
        Me.Controls.Add(Me.cboDataType)
        Me.Controls.Add(Me.Search_Label)
        Me.Controls.Add(Me.For_Label)
        Me.Controls.Add(Me.Records_Label)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.btnAddressMode)
        Me.Controls.Add(Me.btnStreetMode)
        Me.Controls.Add(Me.cmdSearch)
        Me.Controls.Add(Me.SearchType_Label)
        Me.Controls.Add(Me.statusBar)
        Me.Controls.Add(Me.mnuMain)
        Me.Controls.Add(Me.lstDBResults)
        Me.Controls.Add(Me.picStartImage)
        Me.Controls.Add(Me.StreetSearchInfo_Label)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.mnuMain
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFindAddress"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Find Address/Street"
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.statusBar.ResumeLayout(False)
        Me.statusBar.PerformLayout()
        CType(Me.picStartImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDisplayStreets As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMarkLocation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHintsTips As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents statusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents SearchType_Label As System.Windows.Forms.Label
    Friend WithEvents cmdSearch As System.Windows.Forms.Button
    Friend WithEvents btnStreetMode As System.Windows.Forms.Button
    Friend WithEvents btnAddressMode As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents Records_Label As System.Windows.Forms.Label
    Friend WithEvents For_Label As System.Windows.Forms.Label
    Friend WithEvents Search_Label As System.Windows.Forms.Label
    Friend WithEvents cboDataType As System.Windows.Forms.ComboBox
    Friend WithEvents txtCriteria As System.Windows.Forms.TextBox
    Friend WithEvents picStartImage As System.Windows.Forms.PictureBox
    Friend WithEvents statusHint As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statusMatches As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statusZoom As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents PostcodeFormat_Label As System.Windows.Forms.Label
    Friend WithEvents lstDBResults As System.Windows.Forms.ListBox
    Friend WithEvents StreetSearchInfo_Label As System.Windows.Forms.Label
End Class
