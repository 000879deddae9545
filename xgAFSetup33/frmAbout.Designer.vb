<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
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
    Friend WithEvents TableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblProductName As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.lblRegistered = New System.Windows.Forms.Label
        Me.lblEmail = New System.Windows.Forms.Label
        Me.lblFax = New System.Windows.Forms.Label
        Me.cmdClose = New System.Windows.Forms.Button
        Me.lblProductName = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblCopyright = New System.Windows.Forms.Label
        Me.lblCompanyTel = New System.Windows.Forms.Label
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.cmdSysInfo = New System.Windows.Forms.Button
        Me.lblWeb = New System.Windows.Forms.LinkLabel
        Me.lblWarning = New System.Windows.Forms.Label
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblAddress1 = New System.Windows.Forms.Label
        Me.lblAddress2 = New System.Windows.Forms.Label
        Me.lblAddress3 = New System.Windows.Forms.Label
        Me.lblPostcode = New System.Windows.Forms.Label
        Me.TableLayoutPanel.SuspendLayout()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel
        '
        Me.TableLayoutPanel.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel.ColumnCount = 2
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.TableLayoutPanel.Controls.Add(Me.lblRegistered, 0, 4)
        Me.TableLayoutPanel.Controls.Add(Me.lblEmail, 0, 11)
        Me.TableLayoutPanel.Controls.Add(Me.lblFax, 0, 10)
        Me.TableLayoutPanel.Controls.Add(Me.cmdClose, 1, 15)
        Me.TableLayoutPanel.Controls.Add(Me.lblProductName, 0, 1)
        Me.TableLayoutPanel.Controls.Add(Me.lblVersion, 0, 2)
        Me.TableLayoutPanel.Controls.Add(Me.lblCopyright, 0, 3)
        Me.TableLayoutPanel.Controls.Add(Me.lblCompanyTel, 0, 9)
        Me.TableLayoutPanel.Controls.Add(Me.picLogo, 0, 0)
        Me.TableLayoutPanel.Controls.Add(Me.cmdSysInfo, 0, 15)
        Me.TableLayoutPanel.Controls.Add(Me.lblWeb, 0, 12)
        Me.TableLayoutPanel.Controls.Add(Me.lblWarning, 0, 14)
        Me.TableLayoutPanel.Controls.Add(Me.lblDescription, 0, 13)
        Me.TableLayoutPanel.Controls.Add(Me.lblAddress1, 0, 5)
        Me.TableLayoutPanel.Controls.Add(Me.lblAddress2, 0, 6)
        Me.TableLayoutPanel.Controls.Add(Me.lblAddress3, 0, 7)
        Me.TableLayoutPanel.Controls.Add(Me.lblPostcode, 0, 8)
        Me.TableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel.Location = New System.Drawing.Point(9, 9)
        Me.TableLayoutPanel.Name = "TableLayoutPanel"
        Me.TableLayoutPanel.RowCount = 16
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel.Size = New System.Drawing.Size(383, 462)
        Me.TableLayoutPanel.TabIndex = 0
        '
        'lblRegistered
        '
        Me.TableLayoutPanel.SetColumnSpan(Me.lblRegistered, 2)
        Me.lblRegistered.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRegistered.Location = New System.Drawing.Point(6, 133)
        Me.lblRegistered.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.lblRegistered.MaximumSize = New System.Drawing.Size(0, 17)
        Me.lblRegistered.Name = "lblRegistered"
        Me.lblRegistered.Size = New System.Drawing.Size(374, 17)
        Me.lblRegistered.TabIndex = 15
        Me.lblRegistered.Text = "Registered to:"
        Me.lblRegistered.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEmail
        '
        Me.TableLayoutPanel.SetColumnSpan(Me.lblEmail, 2)
        Me.lblEmail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblEmail.Location = New System.Drawing.Point(6, 283)
        Me.lblEmail.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.lblEmail.MaximumSize = New System.Drawing.Size(0, 17)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(374, 17)
        Me.lblEmail.TabIndex = 8
        Me.lblEmail.Text = "Email: info@company.example"
        Me.lblEmail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFax
        '
        Me.TableLayoutPanel.SetColumnSpan(Me.lblFax, 2)
        Me.lblFax.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFax.Location = New System.Drawing.Point(6, 263)
        Me.lblFax.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.lblFax.MaximumSize = New System.Drawing.Size(0, 17)
        Me.lblFax.Name = "lblFax"
        Me.lblFax.Size = New System.Drawing.Size(374, 17)
        Me.lblFax.TabIndex = 6
        Me.lblFax.Text = "Fax: 01000 000001"
        Me.lblFax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Location = New System.Drawing.Point(316, 434)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(64, 25)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "&Close"
        '
        'lblProductName
        '
        Me.TableLayoutPanel.SetColumnSpan(Me.lblProductName, 2)
        Me.lblProductName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblProductName.Location = New System.Drawing.Point(6, 73)
        Me.lblProductName.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.lblProductName.MaximumSize = New System.Drawing.Size(0, 17)
        Me.lblProductName.Name = "lblProductName"
        Me.lblProductName.Size = New System.Drawing.Size(374, 17)
        Me.lblProductName.TabIndex = 0
        Me.lblProductName.Text = "Product Name"
        Me.lblProductName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVersion
        '
        Me.TableLayoutPanel.SetColumnSpan(Me.lblVersion, 2)
        Me.lblVersion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblVersion.Location = New System.Drawing.Point(6, 93)
        Me.lblVersion.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.lblVersion.MaximumSize = New System.Drawing.Size(0, 17)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(374, 17)
        Me.lblVersion.TabIndex = 0
        Me.lblVersion.Text = "Version"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCopyright
        '
        Me.TableLayoutPanel.SetColumnSpan(Me.lblCopyright, 2)
        Me.lblCopyright.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCopyright.Location = New System.Drawing.Point(6, 113)
        Me.lblCopyright.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.lblCopyright.MaximumSize = New System.Drawing.Size(0, 17)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(374, 17)
        Me.lblCopyright.TabIndex = 0
        Me.lblCopyright.Text = "Copyright"
        Me.lblCopyright.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCompanyTel
        '
        Me.TableLayoutPanel.SetColumnSpan(Me.lblCompanyTel, 2)
        Me.lblCompanyTel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCompanyTel.Location = New System.Drawing.Point(6, 243)
        Me.lblCompanyTel.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.lblCompanyTel.MaximumSize = New System.Drawing.Size(0, 17)
        Me.lblCompanyTel.Name = "lblCompanyTel"
        Me.lblCompanyTel.Size = New System.Drawing.Size(374, 17)
        Me.lblCompanyTel.TabIndex = 0
        Me.lblCompanyTel.Text = "Tel: 01000 000000"
        Me.lblCompanyTel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picLogo
        '
        Me.picLogo.AccessibleName = "Company Logo"
        Me.picLogo.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel.SetColumnSpan(Me.picLogo, 2)
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.Location = New System.Drawing.Point(3, 3)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(377, 64)
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picLogo.TabIndex = 1
        Me.picLogo.TabStop = False
        '
        'cmdSysInfo
        '
        Me.cmdSysInfo.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmdSysInfo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSysInfo.Location = New System.Drawing.Point(245, 434)
        Me.cmdSysInfo.Name = "cmdSysInfo"
        Me.cmdSysInfo.Size = New System.Drawing.Size(65, 25)
        Me.cmdSysInfo.TabIndex = 4
        Me.cmdSysInfo.Text = "&Sys Info..."
        Me.cmdSysInfo.UseVisualStyleBackColor = True
        '
        'lblWeb
        '
        Me.lblWeb.AutoSize = True
        Me.lblWeb.LinkArea = New System.Windows.Forms.LinkArea(9, 23)
        Me.lblWeb.Location = New System.Drawing.Point(6, 308)
        Me.lblWeb.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.lblWeb.Name = "lblWeb"
        Me.lblWeb.Size = New System.Drawing.Size(137, 17)
        Me.lblWeb.TabIndex = 7
        Me.lblWeb.TabStop = True
        Me.lblWeb.Text = "Website: www.company.example"
        Me.lblWeb.UseCompatibleTextRendering = True
        '
        'lblWarning
        '
        Me.lblWarning.AutoSize = True
        Me.TableLayoutPanel.SetColumnSpan(Me.lblWarning, 2)
        Me.lblWarning.Location = New System.Drawing.Point(3, 381)
        Me.lblWarning.Margin = New System.Windows.Forms.Padding(3)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(365, 39)
        Me.lblWarning.TabIndex = 9
        Me.lblWarning.Text = "Warning : This program is the property of Sample Software Limited. Unauthorised repro" & _
            "duction or distribution of this program, or any portion of it, may result in lega" & _
            "l action."
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.TableLayoutPanel.SetColumnSpan(Me.lblDescription, 2)
        Me.lblDescription.Location = New System.Drawing.Point(6, 328)
        Me.lblDescription.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(63, 13)
        Me.lblDescription.TabIndex = 10
        Me.lblDescription.Text = "Description:"
        '
        'lblAddress1
        '
        Me.lblAddress1.AutoSize = True
        Me.lblAddress1.Location = New System.Drawing.Point(6, 158)
        Me.lblAddress1.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.lblAddress1.Name = "lblAddress1"
        Me.lblAddress1.Size = New System.Drawing.Size(92, 13)
        Me.lblAddress1.TabIndex = 11
        Me.lblAddress1.Text = "Unit 1 Sample Court"
        '
        'lblAddress2
        '
        Me.lblAddress2.AutoSize = True
        Me.lblAddress2.Location = New System.Drawing.Point(6, 178)
        Me.lblAddress2.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.lblAddress2.Name = "lblAddress2"
        Me.lblAddress2.Size = New System.Drawing.Size(60, 13)
        Me.lblAddress2.TabIndex = 12
        Me.lblAddress2.Text = "Sample Road"
        '
        'lblAddress3
        '
        Me.lblAddress3.AutoSize = True
        Me.lblAddress3.Location = New System.Drawing.Point(6, 198)
        Me.lblAddress3.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.lblAddress3.Name = "lblAddress3"
        Me.lblAddress3.Size = New System.Drawing.Size(46, 13)
        Me.lblAddress3.TabIndex = 13
        Me.lblAddress3.Text = "Sampletown"
        '
        'lblPostcode
        '
        Me.lblPostcode.AutoSize = True
        Me.lblPostcode.Location = New System.Drawing.Point(6, 218)
        Me.lblPostcode.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.lblPostcode.Name = "lblPostcode"
        Me.lblPostcode.Size = New System.Drawing.Size(51, 13)
        Me.lblPostcode.TabIndex = 14
        Me.lblPostcode.Text = "AB1 2CD"
        '
        'frmAbout
        '
        Me.AcceptButton = Me.cmdClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackgroundImage = My.Resources.Resources.Background
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(401, 480)
        Me.Controls.Add(Me.TableLayoutPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.Padding = New System.Windows.Forms.Padding(9)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About "
        Me.TableLayoutPanel.ResumeLayout(False)
        Me.TableLayoutPanel.PerformLayout()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdSysInfo As System.Windows.Forms.Button
    Friend WithEvents lblFax As System.Windows.Forms.Label
    Friend WithEvents lblCompanyTel As System.Windows.Forms.Label
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents lblWeb As System.Windows.Forms.LinkLabel
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblAddress1 As System.Windows.Forms.Label
    Friend WithEvents lblAddress2 As System.Windows.Forms.Label
    Friend WithEvents lblAddress3 As System.Windows.Forms.Label
    Friend WithEvents lblPostcode As System.Windows.Forms.Label
    Friend WithEvents lblRegistered As System.Windows.Forms.Label

End Class
