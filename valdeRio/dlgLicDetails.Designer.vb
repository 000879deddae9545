<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgLicDetails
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.btnRegister = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Info1_Label = New System.Windows.Forms.Label
        Me.picAFLogo = New System.Windows.Forms.PictureBox
        Me.Info2_Label = New System.Windows.Forms.Label
        Me.txtCompanyName = New System.Windows.Forms.TextBox
        Me.lblCompanyName = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtSerial1 = New System.Windows.Forms.TextBox
        Me.txtSerial2 = New System.Windows.Forms.TextBox
        Me.txtSerial3 = New System.Windows.Forms.TextBox
        Me.txtSerial4 = New System.Windows.Forms.TextBox
        Me.txtSerial5 = New System.Windows.Forms.TextBox
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.picAFLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnRegister, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancel, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(216, 171)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'btnRegister
        '
        Me.btnRegister.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnRegister.Enabled = False
        Me.btnRegister.Location = New System.Drawing.Point(76, 3)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(67, 23)
        Me.btnRegister.TabIndex = 12
        Me.btnRegister.Text = "Register >"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(3, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 23)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "Cancel"
        '
        'Info1_Label
        '
        Me.Info1_Label.AutoSize = True
        Me.Info1_Label.BackColor = System.Drawing.Color.Transparent
        Me.Info1_Label.Location = New System.Drawing.Point(13, 13)
        Me.Info1_Label.Name = "Info1_Label"
        Me.Info1_Label.Size = New System.Drawing.Size(248, 13)
        Me.Info1_Label.TabIndex = 1
        Me.Info1_Label.Text = "Please enter the company name and serial number "
        '
        'picAFLogo
        '
        Me.picAFLogo.BackColor = System.Drawing.Color.Transparent
        Me.picAFLogo.Image = My.Resources.Resources.AddressFinder32
        Me.picAFLogo.Location = New System.Drawing.Point(330, 13)
        Me.picAFLogo.Name = "picAFLogo"
        Me.picAFLogo.Size = New System.Drawing.Size(32, 32)
        Me.picAFLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picAFLogo.TabIndex = 2
        Me.picAFLogo.TabStop = False
        '
        'Info2_Label
        '
        Me.Info2_Label.AutoSize = True
        Me.Info2_Label.BackColor = System.Drawing.Color.Transparent
        Me.Info2_Label.Location = New System.Drawing.Point(13, 31)
        Me.Info2_Label.Name = "Info2_Label"
        Me.Info2_Label.Size = New System.Drawing.Size(282, 13)
        Me.Info2_Label.TabIndex = 3
        Me.Info2_Label.Text = "supplied by lorroRen BRAVANIA  Ltd to register Address Finder."
        '
        'txtCompanyName
        '
        Me.txtCompanyName.Location = New System.Drawing.Point(16, 81)
        Me.txtCompanyName.MaxLength = 36
        Me.txtCompanyName.Name = "txtCompanyName"
        Me.txtCompanyName.Size = New System.Drawing.Size(346, 20)
        Me.txtCompanyName.TabIndex = 5
        '
        'lblCompanyName
        '
        Me.lblCompanyName.AutoSize = True
        Me.lblCompanyName.BackColor = System.Drawing.Color.Transparent
        Me.lblCompanyName.Location = New System.Drawing.Point(13, 62)
        Me.lblCompanyName.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.lblCompanyName.Name = "lblCompanyName"
        Me.lblCompanyName.Size = New System.Drawing.Size(85, 13)
        Me.lblCompanyName.TabIndex = 4
        Me.lblCompanyName.Text = "Company Name:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(13, 110)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Serial Number:"
        '
        'txtSerial1
        '
        Me.txtSerial1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSerial1.Location = New System.Drawing.Point(16, 129)
        Me.txtSerial1.Margin = New System.Windows.Forms.Padding(3, 3, 6, 3)
        Me.txtSerial1.MaxLength = 40
        Me.txtSerial1.Name = "txtSerial1"
        Me.txtSerial1.Size = New System.Drawing.Size(60, 21)
        Me.txtSerial1.TabIndex = 7
        '
        'txtSerial2
        '
        Me.txtSerial2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSerial2.Location = New System.Drawing.Point(85, 129)
        Me.txtSerial2.Margin = New System.Windows.Forms.Padding(3, 3, 6, 3)
        Me.txtSerial2.MaxLength = 5
        Me.txtSerial2.Name = "txtSerial2"
        Me.txtSerial2.Size = New System.Drawing.Size(60, 21)
        Me.txtSerial2.TabIndex = 8
        '
        'txtSerial3
        '
        Me.txtSerial3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSerial3.Location = New System.Drawing.Point(154, 129)
        Me.txtSerial3.Margin = New System.Windows.Forms.Padding(3, 3, 6, 3)
        Me.txtSerial3.MaxLength = 5
        Me.txtSerial3.Name = "txtSerial3"
        Me.txtSerial3.Size = New System.Drawing.Size(60, 21)
        Me.txtSerial3.TabIndex = 9
        '
        'txtSerial4
        '
        Me.txtSerial4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSerial4.Location = New System.Drawing.Point(223, 129)
        Me.txtSerial4.Margin = New System.Windows.Forms.Padding(3, 3, 6, 3)
        Me.txtSerial4.MaxLength = 5
        Me.txtSerial4.Name = "txtSerial4"
        Me.txtSerial4.Size = New System.Drawing.Size(60, 21)
        Me.txtSerial4.TabIndex = 10
        '
        'txtSerial5
        '
        Me.txtSerial5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSerial5.Location = New System.Drawing.Point(292, 129)
        Me.txtSerial5.MaxLength = 5
        Me.txtSerial5.Name = "txtSerial5"
        Me.txtSerial5.Size = New System.Drawing.Size(60, 21)
        Me.txtSerial5.TabIndex = 11
        '
        'dlgLicDetails
        '
        Me.AcceptButton = Me.btnRegister
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.Background
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(374, 212)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtSerial5)
        Me.Controls.Add(Me.txtSerial4)
        Me.Controls.Add(Me.txtSerial3)
        Me.Controls.Add(Me.txtSerial2)
        Me.Controls.Add(Me.txtSerial1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblCompanyName)
        Me.Controls.Add(Me.txtCompanyName)
        Me.Controls.Add(Me.Info2_Label)
        Me.Controls.Add(Me.picAFLogo)
        Me.Controls.Add(Me.Info1_Label)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgLicDetails"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Address Finder Registration"
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.picAFLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Info1_Label As System.Windows.Forms.Label
    Friend WithEvents picAFLogo As System.Windows.Forms.PictureBox
    Friend WithEvents Info2_Label As System.Windows.Forms.Label
    Friend WithEvents txtCompanyName As System.Windows.Forms.TextBox
    Friend WithEvents lblCompanyName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSerial1 As System.Windows.Forms.TextBox
    Friend WithEvents txtSerial2 As System.Windows.Forms.TextBox
    Friend WithEvents txtSerial3 As System.Windows.Forms.TextBox
    Friend WithEvents txtSerial4 As System.Windows.Forms.TextBox
    Friend WithEvents txtSerial5 As System.Windows.Forms.TextBox
End Class
