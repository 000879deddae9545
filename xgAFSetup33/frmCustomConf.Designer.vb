<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustomConf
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCustomConf))
        Me.grpDataType = New System.Windows.Forms.GroupBox
        Me.CDBDescription = New System.Windows.Forms.TextBox
        Me.CDBDescription_Label = New System.Windows.Forms.Label
        Me.cboCDBName_Label = New System.Windows.Forms.Label
        Me.cboCDBName = New System.Windows.Forms.ComboBox
        Me.grpDBWebLocation = New System.Windows.Forms.GroupBox
        Me.WebURL = New System.Windows.Forms.TextBox
        Me.WebURL_Label = New System.Windows.Forms.Label
        Me.cmdCDBBrowse = New System.Windows.Forms.Button
        Me.CDBLocation = New System.Windows.Forms.TextBox
        Me.CDBLocation_Label = New System.Windows.Forms.Label
        Me.grpTable = New System.Windows.Forms.GroupBox
        Me.cboTableName_Label = New System.Windows.Forms.Label
        Me.cboTableName = New System.Windows.Forms.ComboBox
        Me.grpSearchFields = New System.Windows.Forms.GroupBox
        Me.optK6 = New System.Windows.Forms.RadioButton
        Me.cboField6_Label = New System.Windows.Forms.Label
        Me.cboField6 = New System.Windows.Forms.ComboBox
        Me.optK5 = New System.Windows.Forms.RadioButton
        Me.cboField5_Label = New System.Windows.Forms.Label
        Me.cboField5 = New System.Windows.Forms.ComboBox
        Me.optK4 = New System.Windows.Forms.RadioButton
        Me.cboField4_Label = New System.Windows.Forms.Label
        Me.cboField4 = New System.Windows.Forms.ComboBox
        Me.optK3 = New System.Windows.Forms.RadioButton
        Me.cboField3_Label = New System.Windows.Forms.Label
        Me.cboField3 = New System.Windows.Forms.ComboBox
        Me.optK2 = New System.Windows.Forms.RadioButton
        Me.cboField2_Label = New System.Windows.Forms.Label
        Me.cboField2 = New System.Windows.Forms.ComboBox
        Me.optK1 = New System.Windows.Forms.RadioButton
        Me.Key2_Label = New System.Windows.Forms.Label
        Me.Key1_Label = New System.Windows.Forms.Label
        Me.cboField1_Label = New System.Windows.Forms.Label
        Me.cboField1 = New System.Windows.Forms.ComboBox
        Me.grpSpatialFields = New System.Windows.Forms.GroupBox
        Me.NGRNote_Label = New System.Windows.Forms.Label
        Me.EnvBottomRight_Label = New System.Windows.Forms.Label
        Me.EnvTopLeft_Label = New System.Windows.Forms.Label
        Me.grpFeatureType = New System.Windows.Forms.GroupBox
        Me.optBoth = New System.Windows.Forms.RadioButton
        Me.optEnvelope = New System.Windows.Forms.RadioButton
        Me.optPoint = New System.Windows.Forms.RadioButton
        Me.optNone = New System.Windows.Forms.RadioButton
        Me.cboBRNorthing_Label = New System.Windows.Forms.Label
        Me.cboBRNorthing = New System.Windows.Forms.ComboBox
        Me.cboTLNorthing_Label = New System.Windows.Forms.Label
        Me.cboTLNorthing = New System.Windows.Forms.ComboBox
        Me.cboPNorthing_Label = New System.Windows.Forms.Label
        Me.cboPNorthing = New System.Windows.Forms.ComboBox
        Me.cboBREasting_Label = New System.Windows.Forms.Label
        Me.cboBREasting = New System.Windows.Forms.ComboBox
        Me.cboTLEasting_Label = New System.Windows.Forms.Label
        Me.cboTLEasting = New System.Windows.Forms.ComboBox
        Me.cboPEasting_Label = New System.Windows.Forms.Label
        Me.cboPEasting = New System.Windows.Forms.ComboBox
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdClear = New System.Windows.Forms.Button
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.grpDataType.SuspendLayout()
        Me.grpDBWebLocation.SuspendLayout()
        Me.grpTable.SuspendLayout()
        Me.grpSearchFields.SuspendLayout()
        Me.grpSpatialFields.SuspendLayout()
        Me.grpFeatureType.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDataType
        '
        Me.grpDataType.BackColor = System.Drawing.Color.Transparent
        Me.grpDataType.Controls.Add(Me.CDBDescription)
        Me.grpDataType.Controls.Add(Me.CDBDescription_Label)
        Me.grpDataType.Controls.Add(Me.cboCDBName_Label)
        Me.grpDataType.Controls.Add(Me.cboCDBName)
        Me.grpDataType.Location = New System.Drawing.Point(13, 13)
        Me.grpDataType.Name = "grpDataType"
        Me.grpDataType.Size = New System.Drawing.Size(409, 88)
        Me.grpDataType.TabIndex = 0
        Me.grpDataType.TabStop = False
        Me.grpDataType.Text = "Data Type Definition"
        '
        'CDBDescription
        '
        Me.CDBDescription.Location = New System.Drawing.Point(115, 46)
        Me.CDBDescription.Multiline = True
        Me.CDBDescription.Name = "CDBDescription"
        Me.CDBDescription.Size = New System.Drawing.Size(250, 35)
        Me.CDBDescription.TabIndex = 3
        '
        'CDBDescription_Label
        '
        Me.CDBDescription_Label.AutoSize = True
        Me.CDBDescription_Label.Location = New System.Drawing.Point(11, 49)
        Me.CDBDescription_Label.Name = "CDBDescription_Label"
        Me.CDBDescription_Label.Size = New System.Drawing.Size(66, 13)
        Me.CDBDescription_Label.TabIndex = 2
        Me.CDBDescription_Label.Text = "Description: "
        '
        'cboCDBName_Label
        '
        Me.cboCDBName_Label.AutoSize = True
        Me.cboCDBName_Label.Location = New System.Drawing.Point(9, 22)
        Me.cboCDBName_Label.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.cboCDBName_Label.Name = "cboCDBName_Label"
        Me.cboCDBName_Label.Size = New System.Drawing.Size(41, 13)
        Me.cboCDBName_Label.TabIndex = 1
        Me.cboCDBName_Label.Text = "Name: "
        '
        'cboCDBName
        '
        Me.cboCDBName.FormattingEnabled = True
        Me.cboCDBName.Location = New System.Drawing.Point(115, 19)
        Me.cboCDBName.Name = "cboCDBName"
        Me.cboCDBName.Size = New System.Drawing.Size(250, 21)
        Me.cboCDBName.TabIndex = 0
        '
        'grpDBWebLocation
        '
        Me.grpDBWebLocation.BackColor = System.Drawing.Color.Transparent
        Me.grpDBWebLocation.Controls.Add(Me.WebURL)
        Me.grpDBWebLocation.Controls.Add(Me.WebURL_Label)
        Me.grpDBWebLocation.Controls.Add(Me.cmdCDBBrowse)
        Me.grpDBWebLocation.Controls.Add(Me.CDBLocation)
        Me.grpDBWebLocation.Controls.Add(Me.CDBLocation_Label)
        Me.grpDBWebLocation.Location = New System.Drawing.Point(13, 107)
        Me.grpDBWebLocation.Name = "grpDBWebLocation"
        Me.grpDBWebLocation.Size = New System.Drawing.Size(409, 88)
        Me.grpDBWebLocation.TabIndex = 5
        Me.grpDBWebLocation.TabStop = False
        Me.grpDBWebLocation.Text = "Database and Web Locations"
        '
        'WebURL
        '
        Me.WebURL.Location = New System.Drawing.Point(115, 60)
        Me.WebURL.Name = "WebURL"
        Me.WebURL.Size = New System.Drawing.Size(287, 20)
        Me.WebURL.TabIndex = 6
        '
        'WebURL_Label
        '
        Me.WebURL_Label.AutoSize = True
        Me.WebURL_Label.Location = New System.Drawing.Point(6, 63)
        Me.WebURL_Label.Name = "WebURL_Label"
        Me.WebURL_Label.Size = New System.Drawing.Size(61, 13)
        Me.WebURL_Label.TabIndex = 5
        Me.WebURL_Label.Text = "Web URL: "
        '
        'cmdCDBBrowse
        '
        Me.cmdCDBBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCDBBrowse.Location = New System.Drawing.Point(371, 19)
        Me.cmdCDBBrowse.Name = "cmdCDBBrowse"
        Me.cmdCDBBrowse.Size = New System.Drawing.Size(31, 23)
        Me.cmdCDBBrowse.TabIndex = 4
        Me.cmdCDBBrowse.Text = "..."
        Me.cmdCDBBrowse.UseVisualStyleBackColor = True
        '
        'CDBLocation
        '
        Me.CDBLocation.Location = New System.Drawing.Point(115, 19)
        Me.CDBLocation.Multiline = True
        Me.CDBLocation.Name = "CDBLocation"
        Me.CDBLocation.Size = New System.Drawing.Size(250, 35)
        Me.CDBLocation.TabIndex = 3
        '
        'CDBLocation_Label
        '
        Me.CDBLocation_Label.AutoSize = True
        Me.CDBLocation_Label.Location = New System.Drawing.Point(6, 22)
        Me.CDBLocation_Label.Name = "CDBLocation_Label"
        Me.CDBLocation_Label.Size = New System.Drawing.Size(103, 13)
        Me.CDBLocation_Label.TabIndex = 2
        Me.CDBLocation_Label.Text = "Database Location: "
        '
        'grpTable
        '
        Me.grpTable.BackColor = System.Drawing.Color.Transparent
        Me.grpTable.Controls.Add(Me.cboTableName_Label)
        Me.grpTable.Controls.Add(Me.cboTableName)
        Me.grpTable.Location = New System.Drawing.Point(12, 201)
        Me.grpTable.Name = "grpTable"
        Me.grpTable.Size = New System.Drawing.Size(410, 46)
        Me.grpTable.TabIndex = 6
        Me.grpTable.TabStop = False
        Me.grpTable.Text = "Table"
        '
        'cboTableName_Label
        '
        Me.cboTableName_Label.AutoSize = True
        Me.cboTableName_Label.Location = New System.Drawing.Point(9, 22)
        Me.cboTableName_Label.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.cboTableName_Label.Name = "cboTableName_Label"
        Me.cboTableName_Label.Size = New System.Drawing.Size(71, 13)
        Me.cboTableName_Label.TabIndex = 1
        Me.cboTableName_Label.Text = "Table Name: "
        '
        'cboTableName
        '
        Me.cboTableName.FormattingEnabled = True
        Me.cboTableName.Location = New System.Drawing.Point(115, 19)
        Me.cboTableName.Name = "cboTableName"
        Me.cboTableName.Size = New System.Drawing.Size(250, 21)
        Me.cboTableName.TabIndex = 0
        '
        'grpSearchFields
        '
        Me.grpSearchFields.BackColor = System.Drawing.Color.Transparent
        Me.grpSearchFields.Controls.Add(Me.optK6)
        Me.grpSearchFields.Controls.Add(Me.cboField6_Label)
        Me.grpSearchFields.Controls.Add(Me.cboField6)
        Me.grpSearchFields.Controls.Add(Me.optK5)
        Me.grpSearchFields.Controls.Add(Me.cboField5_Label)
        Me.grpSearchFields.Controls.Add(Me.cboField5)
        Me.grpSearchFields.Controls.Add(Me.optK4)
        Me.grpSearchFields.Controls.Add(Me.cboField4_Label)
        Me.grpSearchFields.Controls.Add(Me.cboField4)
        Me.grpSearchFields.Controls.Add(Me.optK3)
        Me.grpSearchFields.Controls.Add(Me.cboField3_Label)
        Me.grpSearchFields.Controls.Add(Me.cboField3)
        Me.grpSearchFields.Controls.Add(Me.optK2)
        Me.grpSearchFields.Controls.Add(Me.cboField2_Label)
        Me.grpSearchFields.Controls.Add(Me.cboField2)
        Me.grpSearchFields.Controls.Add(Me.optK1)
        Me.grpSearchFields.Controls.Add(Me.Key2_Label)
        Me.grpSearchFields.Controls.Add(Me.Key1_Label)
        Me.grpSearchFields.Controls.Add(Me.cboField1_Label)
        Me.grpSearchFields.Controls.Add(Me.cboField1)
        Me.grpSearchFields.Location = New System.Drawing.Point(12, 253)
        Me.grpSearchFields.Name = "grpSearchFields"
        Me.grpSearchFields.Size = New System.Drawing.Size(410, 118)
        Me.grpSearchFields.TabIndex = 7
        Me.grpSearchFields.TabStop = False
        Me.grpSearchFields.Text = "Search Fields"
        '
        'optK6
        '
        Me.optK6.AutoSize = True
        Me.optK6.Location = New System.Drawing.Point(384, 93)
        Me.optK6.Name = "optK6"
        Me.optK6.Size = New System.Drawing.Size(14, 13)
        Me.optK6.TabIndex = 19
        Me.optK6.TabStop = True
        Me.optK6.UseVisualStyleBackColor = True
        '
        'cboField6_Label
        '
        Me.cboField6_Label.AutoSize = True
        Me.cboField6_Label.Location = New System.Drawing.Point(211, 93)
        Me.cboField6_Label.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.cboField6_Label.Name = "cboField6_Label"
        Me.cboField6_Label.Size = New System.Drawing.Size(44, 13)
        Me.cboField6_Label.TabIndex = 18
        Me.cboField6_Label.Text = "Field 6: "
        '
        'cboField6
        '
        Me.cboField6.FormattingEnabled = True
        Me.cboField6.Location = New System.Drawing.Point(261, 90)
        Me.cboField6.Name = "cboField6"
        Me.cboField6.Size = New System.Drawing.Size(117, 21)
        Me.cboField6.TabIndex = 17
        '
        'optK5
        '
        Me.optK5.AutoSize = True
        Me.optK5.Location = New System.Drawing.Point(384, 66)
        Me.optK5.Name = "optK5"
        Me.optK5.Size = New System.Drawing.Size(14, 13)
        Me.optK5.TabIndex = 16
        Me.optK5.TabStop = True
        Me.optK5.UseVisualStyleBackColor = True
        '
        'cboField5_Label
        '
        Me.cboField5_Label.AutoSize = True
        Me.cboField5_Label.Location = New System.Drawing.Point(211, 66)
        Me.cboField5_Label.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.cboField5_Label.Name = "cboField5_Label"
        Me.cboField5_Label.Size = New System.Drawing.Size(44, 13)
        Me.cboField5_Label.TabIndex = 15
        Me.cboField5_Label.Text = "Field 5: "
        '
        'cboField5
        '
        Me.cboField5.FormattingEnabled = True
        Me.cboField5.Location = New System.Drawing.Point(261, 63)
        Me.cboField5.Name = "cboField5"
        Me.cboField5.Size = New System.Drawing.Size(117, 21)
        Me.cboField5.TabIndex = 14
        '
        'optK4
        '
        Me.optK4.AutoSize = True
        Me.optK4.Location = New System.Drawing.Point(384, 39)
        Me.optK4.Name = "optK4"
        Me.optK4.Size = New System.Drawing.Size(14, 13)
        Me.optK4.TabIndex = 13
        Me.optK4.TabStop = True
        Me.optK4.UseVisualStyleBackColor = True
        '
        'cboField4_Label
        '
        Me.cboField4_Label.AutoSize = True
        Me.cboField4_Label.Location = New System.Drawing.Point(211, 39)
        Me.cboField4_Label.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.cboField4_Label.Name = "cboField4_Label"
        Me.cboField4_Label.Size = New System.Drawing.Size(44, 13)
        Me.cboField4_Label.TabIndex = 12
        Me.cboField4_Label.Text = "Field 4: "
        '
        'cboField4
        '
        Me.cboField4.FormattingEnabled = True
        Me.cboField4.Location = New System.Drawing.Point(261, 36)
        Me.cboField4.Name = "cboField4"
        Me.cboField4.Size = New System.Drawing.Size(117, 21)
        Me.cboField4.TabIndex = 11
        '
        'optK3
        '
        Me.optK3.AutoSize = True
        Me.optK3.Location = New System.Drawing.Point(181, 93)
        Me.optK3.Name = "optK3"
        Me.optK3.Size = New System.Drawing.Size(14, 13)
        Me.optK3.TabIndex = 10
        Me.optK3.TabStop = True
        Me.optK3.UseVisualStyleBackColor = True
        '
        'cboField3_Label
        '
        Me.cboField3_Label.AutoSize = True
        Me.cboField3_Label.Location = New System.Drawing.Point(8, 93)
        Me.cboField3_Label.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.cboField3_Label.Name = "cboField3_Label"
        Me.cboField3_Label.Size = New System.Drawing.Size(44, 13)
        Me.cboField3_Label.TabIndex = 9
        Me.cboField3_Label.Text = "Field 3: "
        '
        'cboField3
        '
        Me.cboField3.FormattingEnabled = True
        Me.cboField3.Location = New System.Drawing.Point(58, 90)
        Me.cboField3.Name = "cboField3"
        Me.cboField3.Size = New System.Drawing.Size(117, 21)
        Me.cboField3.TabIndex = 8
        '
        'optK2
        '
        Me.optK2.AutoSize = True
        Me.optK2.Location = New System.Drawing.Point(181, 66)
        Me.optK2.Name = "optK2"
        Me.optK2.Size = New System.Drawing.Size(14, 13)
        Me.optK2.TabIndex = 7
        Me.optK2.TabStop = True
        Me.optK2.UseVisualStyleBackColor = True
        '
        'cboField2_Label
        '
        Me.cboField2_Label.AutoSize = True
        Me.cboField2_Label.Location = New System.Drawing.Point(8, 66)
        Me.cboField2_Label.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.cboField2_Label.Name = "cboField2_Label"
        Me.cboField2_Label.Size = New System.Drawing.Size(44, 13)
        Me.cboField2_Label.TabIndex = 6
        Me.cboField2_Label.Text = "Field 2: "
        '
        'cboField2
        '
        Me.cboField2.FormattingEnabled = True
        Me.cboField2.Location = New System.Drawing.Point(58, 63)
        Me.cboField2.Name = "cboField2"
        Me.cboField2.Size = New System.Drawing.Size(117, 21)
        Me.cboField2.TabIndex = 5
        '
        'optK1
        '
        Me.optK1.AutoSize = True
        Me.optK1.Location = New System.Drawing.Point(181, 39)
        Me.optK1.Name = "optK1"
        Me.optK1.Size = New System.Drawing.Size(14, 13)
        Me.optK1.TabIndex = 4
        Me.optK1.TabStop = True
        Me.optK1.UseVisualStyleBackColor = True
        '
        'Key2_Label
        '
        Me.Key2_Label.AutoSize = True
        Me.Key2_Label.Location = New System.Drawing.Point(378, 19)
        Me.Key2_Label.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.Key2_Label.Name = "Key2_Label"
        Me.Key2_Label.Size = New System.Drawing.Size(25, 13)
        Me.Key2_Label.TabIndex = 3
        Me.Key2_Label.Text = "Key"
        '
        'Key1_Label
        '
        Me.Key1_Label.AutoSize = True
        Me.Key1_Label.Location = New System.Drawing.Point(175, 19)
        Me.Key1_Label.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.Key1_Label.Name = "Key1_Label"
        Me.Key1_Label.Size = New System.Drawing.Size(25, 13)
        Me.Key1_Label.TabIndex = 2
        Me.Key1_Label.Text = "Key"
        '
        'cboField1_Label
        '
        Me.cboField1_Label.AutoSize = True
        Me.cboField1_Label.Location = New System.Drawing.Point(8, 39)
        Me.cboField1_Label.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.cboField1_Label.Name = "cboField1_Label"
        Me.cboField1_Label.Size = New System.Drawing.Size(44, 13)
        Me.cboField1_Label.TabIndex = 1
        Me.cboField1_Label.Text = "Field 1: "
        '
        'cboField1
        '
        Me.cboField1.FormattingEnabled = True
        Me.cboField1.Location = New System.Drawing.Point(58, 36)
        Me.cboField1.Name = "cboField1"
        Me.cboField1.Size = New System.Drawing.Size(117, 21)
        Me.cboField1.TabIndex = 0
        '
        'grpSpatialFields
        '
        Me.grpSpatialFields.BackColor = System.Drawing.Color.Transparent
        Me.grpSpatialFields.Controls.Add(Me.NGRNote_Label)
        Me.grpSpatialFields.Controls.Add(Me.EnvBottomRight_Label)
        Me.grpSpatialFields.Controls.Add(Me.EnvTopLeft_Label)
        Me.grpSpatialFields.Controls.Add(Me.grpFeatureType)
        Me.grpSpatialFields.Controls.Add(Me.cboBRNorthing_Label)
        Me.grpSpatialFields.Controls.Add(Me.cboBRNorthing)
        Me.grpSpatialFields.Controls.Add(Me.cboTLNorthing_Label)
        Me.grpSpatialFields.Controls.Add(Me.cboTLNorthing)
        Me.grpSpatialFields.Controls.Add(Me.cboPNorthing_Label)
        Me.grpSpatialFields.Controls.Add(Me.cboPNorthing)
        Me.grpSpatialFields.Controls.Add(Me.cboBREasting_Label)
        Me.grpSpatialFields.Controls.Add(Me.cboBREasting)
        Me.grpSpatialFields.Controls.Add(Me.cboTLEasting_Label)
        Me.grpSpatialFields.Controls.Add(Me.cboTLEasting)
        Me.grpSpatialFields.Controls.Add(Me.cboPEasting_Label)
        Me.grpSpatialFields.Controls.Add(Me.cboPEasting)
        Me.grpSpatialFields.Location = New System.Drawing.Point(12, 377)
        Me.grpSpatialFields.Name = "grpSpatialFields"
        Me.grpSpatialFields.Size = New System.Drawing.Size(410, 206)
        Me.grpSpatialFields.TabIndex = 8
        Me.grpSpatialFields.TabStop = False
        Me.grpSpatialFields.Text = "Spatial Fields"
        '
        'NGRNote_Label
        '
        Me.NGRNote_Label.AutoSize = True
        Me.NGRNote_Label.ForeColor = System.Drawing.Color.Blue
        Me.NGRNote_Label.Location = New System.Drawing.Point(6, 185)
        Me.NGRNote_Label.Margin = New System.Windows.Forms.Padding(6, 4, 3, 0)
        Me.NGRNote_Label.Name = "NGRNote_Label"
        Me.NGRNote_Label.Size = New System.Drawing.Size(235, 13)
        Me.NGRNote_Label.TabIndex = 23
        Me.NGRNote_Label.Text = "NOTE: NGRs data MUST be in metre accuracy."
        '
        'EnvBottomRight_Label
        '
        Me.EnvBottomRight_Label.AutoSize = True
        Me.EnvBottomRight_Label.Location = New System.Drawing.Point(7, 141)
        Me.EnvBottomRight_Label.Margin = New System.Windows.Forms.Padding(6, 4, 3, 0)
        Me.EnvBottomRight_Label.Name = "EnvBottomRight_Label"
        Me.EnvBottomRight_Label.Size = New System.Drawing.Size(116, 13)
        Me.EnvBottomRight_Label.TabIndex = 22
        Me.EnvBottomRight_Label.Text = "Envelope Bottom Right"
        '
        'EnvTopLeft_Label
        '
        Me.EnvTopLeft_Label.AutoSize = True
        Me.EnvTopLeft_Label.Location = New System.Drawing.Point(7, 97)
        Me.EnvTopLeft_Label.Margin = New System.Windows.Forms.Padding(6, 4, 3, 0)
        Me.EnvTopLeft_Label.Name = "EnvTopLeft_Label"
        Me.EnvTopLeft_Label.Size = New System.Drawing.Size(98, 13)
        Me.EnvTopLeft_Label.TabIndex = 21
        Me.EnvTopLeft_Label.Text = "Envelope Top Left "
        '
        'grpFeatureType
        '
        Me.grpFeatureType.BackColor = System.Drawing.Color.Transparent
        Me.grpFeatureType.Controls.Add(Me.optBoth)
        Me.grpFeatureType.Controls.Add(Me.optEnvelope)
        Me.grpFeatureType.Controls.Add(Me.optPoint)
        Me.grpFeatureType.Controls.Add(Me.optNone)
        Me.grpFeatureType.Location = New System.Drawing.Point(6, 19)
        Me.grpFeatureType.Name = "grpFeatureType"
        Me.grpFeatureType.Size = New System.Drawing.Size(397, 44)
        Me.grpFeatureType.TabIndex = 20
        Me.grpFeatureType.TabStop = False
        Me.grpFeatureType.Text = "Feature Type"
        '
        'optBoth
        '
        Me.optBoth.AutoSize = True
        Me.optBoth.Location = New System.Drawing.Point(313, 19)
        Me.optBoth.Name = "optBoth"
        Me.optBoth.Size = New System.Drawing.Size(47, 17)
        Me.optBoth.TabIndex = 13
        Me.optBoth.TabStop = True
        Me.optBoth.Text = "Both"
        Me.optBoth.UseVisualStyleBackColor = True
        '
        'optEnvelope
        '
        Me.optEnvelope.AutoSize = True
        Me.optEnvelope.Location = New System.Drawing.Point(208, 19)
        Me.optEnvelope.Name = "optEnvelope"
        Me.optEnvelope.Size = New System.Drawing.Size(70, 17)
        Me.optEnvelope.TabIndex = 10
        Me.optEnvelope.TabStop = True
        Me.optEnvelope.Text = "Envelope"
        Me.optEnvelope.UseVisualStyleBackColor = True
        '
        'optPoint
        '
        Me.optPoint.AutoSize = True
        Me.optPoint.Location = New System.Drawing.Point(110, 19)
        Me.optPoint.Name = "optPoint"
        Me.optPoint.Size = New System.Drawing.Size(49, 17)
        Me.optPoint.TabIndex = 7
        Me.optPoint.TabStop = True
        Me.optPoint.Text = "Point"
        Me.optPoint.UseVisualStyleBackColor = True
        '
        'optNone
        '
        Me.optNone.AutoSize = True
        Me.optNone.Location = New System.Drawing.Point(14, 19)
        Me.optNone.Name = "optNone"
        Me.optNone.Size = New System.Drawing.Size(51, 17)
        Me.optNone.TabIndex = 4
        Me.optNone.TabStop = True
        Me.optNone.Text = "None"
        Me.optNone.UseVisualStyleBackColor = True
        '
        'cboBRNorthing_Label
        '
        Me.cboBRNorthing_Label.AutoSize = True
        Me.cboBRNorthing_Label.Location = New System.Drawing.Point(211, 160)
        Me.cboBRNorthing_Label.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.cboBRNorthing_Label.Name = "cboBRNorthing_Label"
        Me.cboBRNorthing_Label.Size = New System.Drawing.Size(53, 13)
        Me.cboBRNorthing_Label.TabIndex = 18
        Me.cboBRNorthing_Label.Text = "Northing: "
        '
        'cboBRNorthing
        '
        Me.cboBRNorthing.FormattingEnabled = True
        Me.cboBRNorthing.Location = New System.Drawing.Point(268, 157)
        Me.cboBRNorthing.Name = "cboBRNorthing"
        Me.cboBRNorthing.Size = New System.Drawing.Size(117, 21)
        Me.cboBRNorthing.TabIndex = 17
        '
        'cboTLNorthing_Label
        '
        Me.cboTLNorthing_Label.AutoSize = True
        Me.cboTLNorthing_Label.Location = New System.Drawing.Point(211, 116)
        Me.cboTLNorthing_Label.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.cboTLNorthing_Label.Name = "cboTLNorthing_Label"
        Me.cboTLNorthing_Label.Size = New System.Drawing.Size(53, 13)
        Me.cboTLNorthing_Label.TabIndex = 15
        Me.cboTLNorthing_Label.Text = "Northing: "
        '
        'cboTLNorthing
        '
        Me.cboTLNorthing.FormattingEnabled = True
        Me.cboTLNorthing.Location = New System.Drawing.Point(270, 113)
        Me.cboTLNorthing.Name = "cboTLNorthing"
        Me.cboTLNorthing.Size = New System.Drawing.Size(117, 21)
        Me.cboTLNorthing.TabIndex = 14
        '
        'cboPNorthing_Label
        '
        Me.cboPNorthing_Label.AutoSize = True
        Me.cboPNorthing_Label.Location = New System.Drawing.Point(211, 72)
        Me.cboPNorthing_Label.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.cboPNorthing_Label.Name = "cboPNorthing_Label"
        Me.cboPNorthing_Label.Size = New System.Drawing.Size(53, 13)
        Me.cboPNorthing_Label.TabIndex = 12
        Me.cboPNorthing_Label.Text = "Northing: "
        '
        'cboPNorthing
        '
        Me.cboPNorthing.FormattingEnabled = True
        Me.cboPNorthing.Location = New System.Drawing.Point(270, 69)
        Me.cboPNorthing.Name = "cboPNorthing"
        Me.cboPNorthing.Size = New System.Drawing.Size(117, 21)
        Me.cboPNorthing.TabIndex = 11
        '
        'cboBREasting_Label
        '
        Me.cboBREasting_Label.AutoSize = True
        Me.cboBREasting_Label.Location = New System.Drawing.Point(17, 160)
        Me.cboBREasting_Label.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.cboBREasting_Label.Name = "cboBREasting_Label"
        Me.cboBREasting_Label.Size = New System.Drawing.Size(48, 13)
        Me.cboBREasting_Label.TabIndex = 9
        Me.cboBREasting_Label.Text = "Easting: "
        '
        'cboBREasting
        '
        Me.cboBREasting.FormattingEnabled = True
        Me.cboBREasting.Location = New System.Drawing.Point(71, 157)
        Me.cboBREasting.Name = "cboBREasting"
        Me.cboBREasting.Size = New System.Drawing.Size(117, 21)
        Me.cboBREasting.TabIndex = 8
        '
        'cboTLEasting_Label
        '
        Me.cboTLEasting_Label.AutoSize = True
        Me.cboTLEasting_Label.Location = New System.Drawing.Point(17, 116)
        Me.cboTLEasting_Label.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.cboTLEasting_Label.Name = "cboTLEasting_Label"
        Me.cboTLEasting_Label.Size = New System.Drawing.Size(48, 13)
        Me.cboTLEasting_Label.TabIndex = 6
        Me.cboTLEasting_Label.Text = "Easting: "
        '
        'cboTLEasting
        '
        Me.cboTLEasting.FormattingEnabled = True
        Me.cboTLEasting.Location = New System.Drawing.Point(71, 113)
        Me.cboTLEasting.Name = "cboTLEasting"
        Me.cboTLEasting.Size = New System.Drawing.Size(117, 21)
        Me.cboTLEasting.TabIndex = 5
        '
        'cboPEasting_Label
        '
        Me.cboPEasting_Label.AutoSize = True
        Me.cboPEasting_Label.Location = New System.Drawing.Point(17, 72)
        Me.cboPEasting_Label.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.cboPEasting_Label.Name = "cboPEasting_Label"
        Me.cboPEasting_Label.Size = New System.Drawing.Size(48, 13)
        Me.cboPEasting_Label.TabIndex = 1
        Me.cboPEasting_Label.Text = "Easting: "
        '
        'cboPEasting
        '
        Me.cboPEasting.FormattingEnabled = True
        Me.cboPEasting.Location = New System.Drawing.Point(71, 69)
        Me.cboPEasting.Name = "cboPEasting"
        Me.cboPEasting.Size = New System.Drawing.Size(117, 21)
        Me.cboPEasting.TabIndex = 0
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(12, 589)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(50, 23)
        Me.cmdDelete.TabIndex = 9
        Me.cmdDelete.Text = "&Delete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(372, 589)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(50, 23)
        Me.cmdClose.TabIndex = 10
        Me.cmdClose.Text = "&Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(316, 589)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(50, 23)
        Me.cmdSave.TabIndex = 11
        Me.cmdSave.Text = "&Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(154, 589)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(50, 23)
        Me.cmdClear.TabIndex = 12
        Me.cmdClear.Text = "Clea&r"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'frmCustomConf
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackgroundImage = My.Resources.Resources.Background
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(434, 624)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdClear)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.grpSpatialFields)
        Me.Controls.Add(Me.grpSearchFields)
        Me.Controls.Add(Me.grpTable)
        Me.Controls.Add(Me.grpDBWebLocation)
        Me.Controls.Add(Me.grpDataType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCustomConf"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Custom Database Definition"
        Me.TopMost = True
        Me.grpDataType.ResumeLayout(False)
        Me.grpDataType.PerformLayout()
        Me.grpDBWebLocation.ResumeLayout(False)
        Me.grpDBWebLocation.PerformLayout()
        Me.grpTable.ResumeLayout(False)
        Me.grpTable.PerformLayout()
        Me.grpSearchFields.ResumeLayout(False)
        Me.grpSearchFields.PerformLayout()
        Me.grpSpatialFields.ResumeLayout(False)
        Me.grpSpatialFields.PerformLayout()
        Me.grpFeatureType.ResumeLayout(False)
        Me.grpFeatureType.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpDataType As System.Windows.Forms.GroupBox
    Friend WithEvents CDBDescription As System.Windows.Forms.TextBox
    Friend WithEvents CDBDescription_Label As System.Windows.Forms.Label
    Friend WithEvents cboCDBName_Label As System.Windows.Forms.Label
    Friend WithEvents cboCDBName As System.Windows.Forms.ComboBox
    Friend WithEvents grpDBWebLocation As System.Windows.Forms.GroupBox
    Friend WithEvents WebURL As System.Windows.Forms.TextBox
    Friend WithEvents WebURL_Label As System.Windows.Forms.Label
    Friend WithEvents cmdCDBBrowse As System.Windows.Forms.Button
    Friend WithEvents CDBLocation As System.Windows.Forms.TextBox
    Friend WithEvents CDBLocation_Label As System.Windows.Forms.Label
    Friend WithEvents grpTable As System.Windows.Forms.GroupBox
    Friend WithEvents cboTableName_Label As System.Windows.Forms.Label
    Friend WithEvents cboTableName As System.Windows.Forms.ComboBox
    Friend WithEvents grpSearchFields As System.Windows.Forms.GroupBox
    Friend WithEvents optK6 As System.Windows.Forms.RadioButton
    Friend WithEvents cboField6_Label As System.Windows.Forms.Label
    Friend WithEvents cboField6 As System.Windows.Forms.ComboBox
    Friend WithEvents optK5 As System.Windows.Forms.RadioButton
    Friend WithEvents cboField5_Label As System.Windows.Forms.Label
    Friend WithEvents cboField5 As System.Windows.Forms.ComboBox
    Friend WithEvents optK4 As System.Windows.Forms.RadioButton
    Friend WithEvents cboField4_Label As System.Windows.Forms.Label
    Friend WithEvents cboField4 As System.Windows.Forms.ComboBox
    Friend WithEvents optK3 As System.Windows.Forms.RadioButton
    Friend WithEvents cboField3_Label As System.Windows.Forms.Label
    Friend WithEvents cboField3 As System.Windows.Forms.ComboBox
    Friend WithEvents optK2 As System.Windows.Forms.RadioButton
    Friend WithEvents cboField2_Label As System.Windows.Forms.Label
    Friend WithEvents cboField2 As System.Windows.Forms.ComboBox
    Friend WithEvents optK1 As System.Windows.Forms.RadioButton
    Friend WithEvents Key2_Label As System.Windows.Forms.Label
    Friend WithEvents Key1_Label As System.Windows.Forms.Label
    Friend WithEvents cboField1_Label As System.Windows.Forms.Label
    Friend WithEvents cboField1 As System.Windows.Forms.ComboBox
    Friend WithEvents grpSpatialFields As System.Windows.Forms.GroupBox
    Friend WithEvents NGRNote_Label As System.Windows.Forms.Label
    Friend WithEvents EnvBottomRight_Label As System.Windows.Forms.Label
    Friend WithEvents EnvTopLeft_Label As System.Windows.Forms.Label
    Friend WithEvents grpFeatureType As System.Windows.Forms.GroupBox
    Friend WithEvents optBoth As System.Windows.Forms.RadioButton
    Friend WithEvents optEnvelope As System.Windows.Forms.RadioButton
    Friend WithEvents optPoint As System.Windows.Forms.RadioButton
    Friend WithEvents optNone As System.Windows.Forms.RadioButton
    Friend WithEvents cboBRNorthing_Label As System.Windows.Forms.Label
    Friend WithEvents cboBRNorthing As System.Windows.Forms.ComboBox
    Friend WithEvents cboTLNorthing_Label As System.Windows.Forms.Label
    Friend WithEvents cboTLNorthing As System.Windows.Forms.ComboBox
    Friend WithEvents cboPNorthing_Label As System.Windows.Forms.Label
    Friend WithEvents cboPNorthing As System.Windows.Forms.ComboBox
    Friend WithEvents cboBREasting_Label As System.Windows.Forms.Label
    Friend WithEvents cboBREasting As System.Windows.Forms.ComboBox
    Friend WithEvents cboTLEasting_Label As System.Windows.Forms.Label
    Friend WithEvents cboTLEasting As System.Windows.Forms.ComboBox
    Friend WithEvents cboPEasting_Label As System.Windows.Forms.Label
    Friend WithEvents cboPEasting As System.Windows.Forms.ComboBox
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
End Class
