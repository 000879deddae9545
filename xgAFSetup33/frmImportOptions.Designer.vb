<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportOptions))
        Me.grpLogStatus = New System.Windows.Forms.GroupBox
        Me.chkLS8 = New System.Windows.Forms.CheckBox
        Me.chkLS6 = New System.Windows.Forms.CheckBox
        Me.chkLS3 = New System.Windows.Forms.CheckBox
        Me.chkLS1 = New System.Windows.Forms.CheckBox
        Me.chkDefault = New System.Windows.Forms.CheckBox
        Me.grpFormat = New System.Windows.Forms.GroupBox
        Me.optRM = New System.Windows.Forms.RadioButton
        Me.optNLPG = New System.Windows.Forms.RadioButton
        Me.btnOK = New System.Windows.Forms.Button
        Me.grpState = New System.Windows.Forms.GroupBox
        Me.chkState4 = New System.Windows.Forms.CheckBox
        Me.chkState2 = New System.Windows.Forms.CheckBox
        Me.chkState1 = New System.Windows.Forms.CheckBox
        Me.grpLogStatus.SuspendLayout()
        Me.grpFormat.SuspendLayout()
        Me.grpState.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpLogStatus
        '
        Me.grpLogStatus.BackColor = System.Drawing.Color.Transparent
        Me.grpLogStatus.Controls.Add(Me.chkLS8)
        Me.grpLogStatus.Controls.Add(Me.chkLS6)
        Me.grpLogStatus.Controls.Add(Me.chkLS3)
        Me.grpLogStatus.Controls.Add(Me.chkLS1)
        Me.grpLogStatus.Location = New System.Drawing.Point(16, 86)
        Me.grpLogStatus.Name = "grpLogStatus"
        Me.grpLogStatus.Size = New System.Drawing.Size(200, 111)
        Me.grpLogStatus.TabIndex = 0
        Me.grpLogStatus.TabStop = False
        Me.grpLogStatus.Text = "LPI Logical Status"
        '
        'chkLS8
        '
        Me.chkLS8.AutoSize = True
        Me.chkLS8.Location = New System.Drawing.Point(15, 88)
        Me.chkLS8.Name = "chkLS8"
        Me.chkLS8.Size = New System.Drawing.Size(69, 17)
        Me.chkLS8.TabIndex = 3
        Me.chkLS8.Text = "Historical"
        Me.chkLS8.UseVisualStyleBackColor = True
        '
        'chkLS6
        '
        Me.chkLS6.AutoSize = True
        Me.chkLS6.Location = New System.Drawing.Point(15, 65)
        Me.chkLS6.Name = "chkLS6"
        Me.chkLS6.Size = New System.Drawing.Size(77, 17)
        Me.chkLS6.TabIndex = 2
        Me.chkLS6.Text = "Provisional"
        Me.chkLS6.UseVisualStyleBackColor = True
        '
        'chkLS3
        '
        Me.chkLS3.AutoSize = True
        Me.chkLS3.Location = New System.Drawing.Point(15, 42)
        Me.chkLS3.Name = "chkLS3"
        Me.chkLS3.Size = New System.Drawing.Size(76, 17)
        Me.chkLS3.TabIndex = 1
        Me.chkLS3.Text = "Alternative"
        Me.chkLS3.UseVisualStyleBackColor = True
        '
        'chkLS1
        '
        Me.chkLS1.AutoSize = True
        Me.chkLS1.Location = New System.Drawing.Point(15, 19)
        Me.chkLS1.Name = "chkLS1"
        Me.chkLS1.Size = New System.Drawing.Size(72, 17)
        Me.chkLS1.TabIndex = 0
        Me.chkLS1.Text = "Approved"
        Me.chkLS1.UseVisualStyleBackColor = True
        '
        'chkDefault
        '
        Me.chkDefault.AutoSize = True
        Me.chkDefault.BackColor = System.Drawing.Color.Transparent
        Me.chkDefault.Location = New System.Drawing.Point(16, 299)
        Me.chkDefault.Name = "chkDefault"
        Me.chkDefault.Size = New System.Drawing.Size(91, 17)
        Me.chkDefault.TabIndex = 2
        Me.chkDefault.Text = "Set as default"
        Me.chkDefault.UseVisualStyleBackColor = False
        '
        'grpFormat
        '
        Me.grpFormat.BackColor = System.Drawing.Color.Transparent
        Me.grpFormat.Controls.Add(Me.optRM)
        Me.grpFormat.Controls.Add(Me.optNLPG)
        Me.grpFormat.Location = New System.Drawing.Point(16, 12)
        Me.grpFormat.Name = "grpFormat"
        Me.grpFormat.Size = New System.Drawing.Size(200, 68)
        Me.grpFormat.TabIndex = 3
        Me.grpFormat.TabStop = False
        Me.grpFormat.Text = "Address Format"
        '
        'optRM
        '
        Me.optRM.AutoSize = True
        Me.optRM.Location = New System.Drawing.Point(15, 43)
        Me.optRM.Name = "optRM"
        Me.optRM.Size = New System.Drawing.Size(103, 17)
        Me.optRM.TabIndex = 1
        Me.optRM.Text = "Royal Mail (PAF)"
        Me.optRM.UseVisualStyleBackColor = True
        '
        'optNLPG
        '
        Me.optNLPG.AutoSize = True
        Me.optNLPG.Checked = True
        Me.optNLPG.Location = New System.Drawing.Point(15, 20)
        Me.optNLPG.Name = "optNLPG"
        Me.optNLPG.Size = New System.Drawing.Size(54, 17)
        Me.optNLPG.TabIndex = 0
        Me.optNLPG.TabStop = True
        Me.optNLPG.Text = "NLPG"
        Me.optNLPG.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(141, 299)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'grpState
        '
        Me.grpState.BackColor = System.Drawing.Color.Transparent
        Me.grpState.Controls.Add(Me.chkState4)
        Me.grpState.Controls.Add(Me.chkState2)
        Me.grpState.Controls.Add(Me.chkState1)
        Me.grpState.Location = New System.Drawing.Point(16, 203)
        Me.grpState.Name = "grpState"
        Me.grpState.Size = New System.Drawing.Size(200, 90)
        Me.grpState.TabIndex = 5
        Me.grpState.TabStop = False
        Me.grpState.Text = "Street State"
        '
        'chkState4
        '
        Me.chkState4.AutoSize = True
        Me.chkState4.Location = New System.Drawing.Point(15, 65)
        Me.chkState4.Name = "chkState4"
        Me.chkState4.Size = New System.Drawing.Size(119, 17)
        Me.chkState4.TabIndex = 2
        Me.chkState4.Text = "Permanently Closed"
        Me.chkState4.UseVisualStyleBackColor = True
        '
        'chkState2
        '
        Me.chkState2.AutoSize = True
        Me.chkState2.Location = New System.Drawing.Point(15, 42)
        Me.chkState2.Name = "chkState2"
        Me.chkState2.Size = New System.Drawing.Size(52, 17)
        Me.chkState2.TabIndex = 1
        Me.chkState2.Text = "Open"
        Me.chkState2.UseVisualStyleBackColor = True
        '
        'chkState1
        '
        Me.chkState1.AutoSize = True
        Me.chkState1.Location = New System.Drawing.Point(15, 19)
        Me.chkState1.Name = "chkState1"
        Me.chkState1.Size = New System.Drawing.Size(117, 17)
        Me.chkState1.TabIndex = 0
        Me.chkState1.Text = "Under Construction"
        Me.chkState1.UseVisualStyleBackColor = True
        '
        'frmImportOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackgroundImage = Global.xgAFSetup3_3.My.Resources.Resources.Background
        Me.ClientSize = New System.Drawing.Size(235, 339)
        Me.ControlBox = False
        Me.Controls.Add(Me.grpState)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpFormat)
        Me.Controls.Add(Me.chkDefault)
        Me.Controls.Add(Me.grpLogStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Import Options"
        Me.grpLogStatus.ResumeLayout(False)
        Me.grpLogStatus.PerformLayout()
        Me.grpFormat.ResumeLayout(False)
        Me.grpFormat.PerformLayout()
        Me.grpState.ResumeLayout(False)
        Me.grpState.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpLogStatus As System.Windows.Forms.GroupBox
    Friend WithEvents chkLS6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkLS3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkLS1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkDefault As System.Windows.Forms.CheckBox
    Friend WithEvents chkLS8 As System.Windows.Forms.CheckBox
    Friend WithEvents grpFormat As System.Windows.Forms.GroupBox
    Friend WithEvents optRM As System.Windows.Forms.RadioButton
    Friend WithEvents optNLPG As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents grpState As System.Windows.Forms.GroupBox
    Friend WithEvents chkState4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkState2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkState1 As System.Windows.Forms.CheckBox
End Class
