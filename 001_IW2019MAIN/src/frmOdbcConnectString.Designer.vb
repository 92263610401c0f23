Partial Friend Class frmOdbcConnectString
#Region "Windows Form Designer generated code "
	Friend Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents _Text1_0 As System.Windows.Forms.TextBox
	Friend WithEvents _Text1_1 As System.Windows.Forms.TextBox
	Friend WithEvents _Text1_2 As System.Windows.Forms.TextBox
	Friend WithEvents _Text1_3 As System.Windows.Forms.TextBox
	Friend WithEvents _Text1_4 As System.Windows.Forms.TextBox
	Friend WithEvents _Text1_5 As System.Windows.Forms.TextBox
	Friend WithEvents _Text2_0 As System.Windows.Forms.TextBox
	Friend WithEvents _Text2_1 As System.Windows.Forms.TextBox
	Friend WithEvents _Text2_2 As System.Windows.Forms.TextBox
	Friend WithEvents _Text2_3 As System.Windows.Forms.TextBox
	Friend WithEvents _Text2_4 As System.Windows.Forms.TextBox
	Friend WithEvents _Text2_5 As System.Windows.Forms.TextBox
	Friend WithEvents _Text1_6 As System.Windows.Forms.TextBox
	Friend WithEvents _Text2_6 As System.Windows.Forms.TextBox
	Friend WithEvents _Text1_7 As System.Windows.Forms.TextBox
	Friend WithEvents _Text2_7 As System.Windows.Forms.TextBox
	Friend WithEvents _Text1_8 As System.Windows.Forms.TextBox
	Friend WithEvents _Text2_8 As System.Windows.Forms.TextBox
	Friend WithEvents txtPrefix As System.Windows.Forms.ComboBox
	Friend WithEvents txtQuickSelect As System.Windows.Forms.ComboBox
	Friend WithEvents txtInfo As System.Windows.Forms.TextBox
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents cmdSave As System.Windows.Forms.Button
	Friend WithEvents cmdTestConnect As System.Windows.Forms.Button
	Friend WithEvents txtConnectStatus As System.Windows.Forms.TextBox
	Friend WithEvents txtConnectString As System.Windows.Forms.TextBox
	Friend WithEvents _Label1_0 As System.Windows.Forms.Label
	Friend WithEvents _Label1_1 As System.Windows.Forms.Label
	Friend WithEvents _Label1_2 As System.Windows.Forms.Label
	Friend WithEvents _Label1_3 As System.Windows.Forms.Label
	Friend WithEvents _Label1_4 As System.Windows.Forms.Label
	Friend WithEvents _Label1_5 As System.Windows.Forms.Label
	Friend WithEvents _Label2_0 As System.Windows.Forms.Label
	Friend WithEvents _Label2_1 As System.Windows.Forms.Label
	Friend WithEvents _Label2_2 As System.Windows.Forms.Label
	Friend WithEvents _Label2_3 As System.Windows.Forms.Label
	Friend WithEvents _Label2_4 As System.Windows.Forms.Label
	Friend WithEvents _Label2_5 As System.Windows.Forms.Label
	Friend WithEvents _Label2_6 As System.Windows.Forms.Label
	Friend WithEvents _Label1_6 As System.Windows.Forms.Label
	Friend WithEvents _Label2_7 As System.Windows.Forms.Label
	Friend WithEvents _Label1_7 As System.Windows.Forms.Label
	Friend WithEvents _Label2_8 As System.Windows.Forms.Label
	Friend WithEvents _Label1_8 As System.Windows.Forms.Label
	Friend WithEvents lblConnectProperties As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents lblConnectPrefix As System.Windows.Forms.Label
	Friend WithEvents lblQuickSelect As System.Windows.Forms.Label
	Friend WithEvents lblConnectString As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container
Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmOdbcConnectString))
Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
Me._Text1_0 = New System.Windows.Forms.TextBox
Me._Text1_1 = New System.Windows.Forms.TextBox
Me._Text1_2 = New System.Windows.Forms.TextBox
Me._Text1_3 = New System.Windows.Forms.TextBox
Me._Text1_4 = New System.Windows.Forms.TextBox
Me._Text1_5 = New System.Windows.Forms.TextBox
Me._Text2_0 = New System.Windows.Forms.TextBox
Me._Text2_1 = New System.Windows.Forms.TextBox
Me._Text2_2 = New System.Windows.Forms.TextBox
Me._Text2_3 = New System.Windows.Forms.TextBox
Me._Text2_4 = New System.Windows.Forms.TextBox
Me._Text2_5 = New System.Windows.Forms.TextBox
Me._Text1_6 = New System.Windows.Forms.TextBox
Me._Text2_6 = New System.Windows.Forms.TextBox
Me._Text1_7 = New System.Windows.Forms.TextBox
Me._Text2_7 = New System.Windows.Forms.TextBox
Me._Text1_8 = New System.Windows.Forms.TextBox
Me._Text2_8 = New System.Windows.Forms.TextBox
Me.txtPrefix = New System.Windows.Forms.ComboBox
Me.txtQuickSelect = New System.Windows.Forms.ComboBox
Me.txtInfo = New System.Windows.Forms.TextBox
Me.cmdCancel = New System.Windows.Forms.Button
Me.cmdSave = New System.Windows.Forms.Button
Me.cmdTestConnect = New System.Windows.Forms.Button
Me.txtConnectStatus = New System.Windows.Forms.TextBox
Me.txtConnectString = New System.Windows.Forms.TextBox
Me._Label1_0 = New System.Windows.Forms.Label
Me._Label1_1 = New System.Windows.Forms.Label
Me._Label1_2 = New System.Windows.Forms.Label
Me._Label1_3 = New System.Windows.Forms.Label
Me._Label1_4 = New System.Windows.Forms.Label
Me._Label1_5 = New System.Windows.Forms.Label
Me._Label2_0 = New System.Windows.Forms.Label
Me._Label2_1 = New System.Windows.Forms.Label
Me._Label2_2 = New System.Windows.Forms.Label
Me._Label2_3 = New System.Windows.Forms.Label
Me._Label2_4 = New System.Windows.Forms.Label
Me._Label2_5 = New System.Windows.Forms.Label
Me._Label2_6 = New System.Windows.Forms.Label
Me._Label1_6 = New System.Windows.Forms.Label
Me._Label2_7 = New System.Windows.Forms.Label
Me._Label1_7 = New System.Windows.Forms.Label
Me._Label2_8 = New System.Windows.Forms.Label
Me._Label1_8 = New System.Windows.Forms.Label
Me.lblConnectProperties = New System.Windows.Forms.Label
Me.Label5 = New System.Windows.Forms.Label
Me.Label6 = New System.Windows.Forms.Label
Me.lblConnectPrefix = New System.Windows.Forms.Label
Me.lblQuickSelect = New System.Windows.Forms.Label
Me.lblConnectString = New System.Windows.Forms.Label
Me.SuspendLayout()
'
'_Text1_0
'
Me._Text1_0.AcceptsReturn = True
Me._Text1_0.AutoSize = False
Me._Text1_0.BackColor = System.Drawing.SystemColors.Window
Me._Text1_0.Cursor = System.Windows.Forms.Cursors.IBeam
Me._Text1_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Text1_0.ForeColor = System.Drawing.SystemColors.WindowText
Me._Text1_0.Location = New System.Drawing.Point(220, 116)
Me._Text1_0.MaxLength = 0
Me._Text1_0.Name = "_Text1_0"
Me._Text1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Text1_0.Size = New System.Drawing.Size(145, 19)
Me._Text1_0.TabIndex = 3
Me._Text1_0.Text = "Text1"
'
'_Text1_1
'
Me._Text1_1.AcceptsReturn = True
Me._Text1_1.AutoSize = False
Me._Text1_1.BackColor = System.Drawing.SystemColors.Window
Me._Text1_1.Cursor = System.Windows.Forms.Cursors.IBeam
Me._Text1_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Text1_1.ForeColor = System.Drawing.SystemColors.WindowText
Me._Text1_1.Location = New System.Drawing.Point(220, 136)
Me._Text1_1.MaxLength = 0
Me._Text1_1.Name = "_Text1_1"
Me._Text1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Text1_1.Size = New System.Drawing.Size(145, 19)
Me._Text1_1.TabIndex = 5
Me._Text1_1.Text = "Text1"
'
'_Text1_2
'
Me._Text1_2.AcceptsReturn = True
Me._Text1_2.AutoSize = False
Me._Text1_2.BackColor = System.Drawing.SystemColors.Window
Me._Text1_2.Cursor = System.Windows.Forms.Cursors.IBeam
Me._Text1_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Text1_2.ForeColor = System.Drawing.SystemColors.WindowText
Me._Text1_2.Location = New System.Drawing.Point(220, 156)
Me._Text1_2.MaxLength = 0
Me._Text1_2.Name = "_Text1_2"
Me._Text1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Text1_2.Size = New System.Drawing.Size(145, 19)
Me._Text1_2.TabIndex = 7
Me._Text1_2.Text = "Text1"
'
'_Text1_3
'
Me._Text1_3.AcceptsReturn = True
Me._Text1_3.AutoSize = False
Me._Text1_3.BackColor = System.Drawing.SystemColors.Window
Me._Text1_3.Cursor = System.Windows.Forms.Cursors.IBeam
Me._Text1_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Text1_3.ForeColor = System.Drawing.SystemColors.WindowText
Me._Text1_3.Location = New System.Drawing.Point(220, 176)
Me._Text1_3.MaxLength = 0
Me._Text1_3.Name = "_Text1_3"
Me._Text1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Text1_3.Size = New System.Drawing.Size(145, 19)
Me._Text1_3.TabIndex = 9
Me._Text1_3.Text = "Text1"
'
'_Text1_4
'
Me._Text1_4.AcceptsReturn = True
Me._Text1_4.AutoSize = False
Me._Text1_4.BackColor = System.Drawing.SystemColors.Window
Me._Text1_4.Cursor = System.Windows.Forms.Cursors.IBeam
Me._Text1_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Text1_4.ForeColor = System.Drawing.SystemColors.WindowText
Me._Text1_4.Location = New System.Drawing.Point(220, 196)
Me._Text1_4.MaxLength = 0
Me._Text1_4.Name = "_Text1_4"
Me._Text1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Text1_4.Size = New System.Drawing.Size(145, 19)
Me._Text1_4.TabIndex = 11
Me._Text1_4.Text = "Text1"
'
'_Text1_5
'
Me._Text1_5.AcceptsReturn = True
Me._Text1_5.AutoSize = False
Me._Text1_5.BackColor = System.Drawing.SystemColors.Window
Me._Text1_5.Cursor = System.Windows.Forms.Cursors.IBeam
Me._Text1_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Text1_5.ForeColor = System.Drawing.SystemColors.WindowText
Me._Text1_5.Location = New System.Drawing.Point(220, 216)
Me._Text1_5.MaxLength = 0
Me._Text1_5.Name = "_Text1_5"
Me._Text1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Text1_5.Size = New System.Drawing.Size(145, 19)
Me._Text1_5.TabIndex = 13
Me._Text1_5.Text = "Text1"
'
'_Text2_0
'
Me._Text2_0.AcceptsReturn = True
Me._Text2_0.AutoSize = False
Me._Text2_0.BackColor = System.Drawing.SystemColors.Window
Me._Text2_0.Cursor = System.Windows.Forms.Cursors.IBeam
Me._Text2_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Text2_0.ForeColor = System.Drawing.SystemColors.WindowText
Me._Text2_0.Location = New System.Drawing.Point(128, 116)
Me._Text2_0.MaxLength = 0
Me._Text2_0.Name = "_Text2_0"
Me._Text2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Text2_0.Size = New System.Drawing.Size(93, 19)
Me._Text2_0.TabIndex = 2
Me._Text2_0.Text = "Text2"
'
'_Text2_1
'
Me._Text2_1.AcceptsReturn = True
Me._Text2_1.AutoSize = False
Me._Text2_1.BackColor = System.Drawing.SystemColors.Window
Me._Text2_1.Cursor = System.Windows.Forms.Cursors.IBeam
Me._Text2_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Text2_1.ForeColor = System.Drawing.SystemColors.WindowText
Me._Text2_1.Location = New System.Drawing.Point(128, 136)
Me._Text2_1.MaxLength = 0
Me._Text2_1.Name = "_Text2_1"
Me._Text2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Text2_1.Size = New System.Drawing.Size(93, 19)
Me._Text2_1.TabIndex = 4
Me._Text2_1.Text = "Text2"
'
'_Text2_2
'
Me._Text2_2.AcceptsReturn = True
Me._Text2_2.AutoSize = False
Me._Text2_2.BackColor = System.Drawing.SystemColors.Window
Me._Text2_2.Cursor = System.Windows.Forms.Cursors.IBeam
Me._Text2_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Text2_2.ForeColor = System.Drawing.SystemColors.WindowText
Me._Text2_2.Location = New System.Drawing.Point(128, 156)
Me._Text2_2.MaxLength = 0
Me._Text2_2.Name = "_Text2_2"
Me._Text2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Text2_2.Size = New System.Drawing.Size(93, 19)
Me._Text2_2.TabIndex = 6
Me._Text2_2.Text = "Text2"
'
'_Text2_3
'
Me._Text2_3.AcceptsReturn = True
Me._Text2_3.AutoSize = False
Me._Text2_3.BackColor = System.Drawing.SystemColors.Window
Me._Text2_3.Cursor = System.Windows.Forms.Cursors.IBeam
Me._Text2_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Text2_3.ForeColor = System.Drawing.SystemColors.WindowText
Me._Text2_3.Location = New System.Drawing.Point(128, 176)
Me._Text2_3.MaxLength = 0
Me._Text2_3.Name = "_Text2_3"
Me._Text2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Text2_3.Size = New System.Drawing.Size(93, 19)
Me._Text2_3.TabIndex = 8
Me._Text2_3.Text = "Text2"
'
'_Text2_4
'
Me._Text2_4.AcceptsReturn = True
Me._Text2_4.AutoSize = False
Me._Text2_4.BackColor = System.Drawing.SystemColors.Window
Me._Text2_4.Cursor = System.Windows.Forms.Cursors.IBeam
Me._Text2_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Text2_4.ForeColor = System.Drawing.SystemColors.WindowText
Me._Text2_4.Location = New System.Drawing.Point(128, 196)
Me._Text2_4.MaxLength = 0
Me._Text2_4.Name = "_Text2_4"
Me._Text2_4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Text2_4.Size = New System.Drawing.Size(93, 19)
Me._Text2_4.TabIndex = 10
Me._Text2_4.Text = "Text2"
'
'_Text2_5
'
Me._Text2_5.AcceptsReturn = True
Me._Text2_5.AutoSize = False
Me._Text2_5.BackColor = System.Drawing.SystemColors.Window
Me._Text2_5.Cursor = System.Windows.Forms.Cursors.IBeam
Me._Text2_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Text2_5.ForeColor = System.Drawing.SystemColors.WindowText
Me._Text2_5.Location = New System.Drawing.Point(128, 216)
Me._Text2_5.MaxLength = 0
Me._Text2_5.Name = "_Text2_5"
Me._Text2_5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Text2_5.Size = New System.Drawing.Size(93, 19)
Me._Text2_5.TabIndex = 12
Me._Text2_5.Text = "Text2"
'
'_Text1_6
'
Me._Text1_6.AcceptsReturn = True
Me._Text1_6.AutoSize = False
Me._Text1_6.BackColor = System.Drawing.SystemColors.Window
Me._Text1_6.Cursor = System.Windows.Forms.Cursors.IBeam
Me._Text1_6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Text1_6.ForeColor = System.Drawing.SystemColors.WindowText
Me._Text1_6.Location = New System.Drawing.Point(220, 236)
Me._Text1_6.MaxLength = 0
Me._Text1_6.Name = "_Text1_6"
Me._Text1_6.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Text1_6.Size = New System.Drawing.Size(145, 19)
Me._Text1_6.TabIndex = 15
Me._Text1_6.Text = "Text1"
'
'_Text2_6
'
Me._Text2_6.AcceptsReturn = True
Me._Text2_6.AutoSize = False
Me._Text2_6.BackColor = System.Drawing.SystemColors.Window
Me._Text2_6.Cursor = System.Windows.Forms.Cursors.IBeam
Me._Text2_6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Text2_6.ForeColor = System.Drawing.SystemColors.WindowText
Me._Text2_6.Location = New System.Drawing.Point(128, 236)
Me._Text2_6.MaxLength = 0
Me._Text2_6.Name = "_Text2_6"
Me._Text2_6.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Text2_6.Size = New System.Drawing.Size(93, 19)
Me._Text2_6.TabIndex = 14
Me._Text2_6.Text = "Text2"
'
'_Text1_7
'
Me._Text1_7.AcceptsReturn = True
Me._Text1_7.AutoSize = False
Me._Text1_7.BackColor = System.Drawing.SystemColors.Window
Me._Text1_7.Cursor = System.Windows.Forms.Cursors.IBeam
Me._Text1_7.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Text1_7.ForeColor = System.Drawing.SystemColors.WindowText
Me._Text1_7.Location = New System.Drawing.Point(220, 256)
Me._Text1_7.MaxLength = 0
Me._Text1_7.Name = "_Text1_7"
Me._Text1_7.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Text1_7.Size = New System.Drawing.Size(145, 19)
Me._Text1_7.TabIndex = 17
Me._Text1_7.Text = "Text1"
'
'_Text2_7
'
Me._Text2_7.AcceptsReturn = True
Me._Text2_7.AutoSize = False
Me._Text2_7.BackColor = System.Drawing.SystemColors.Window
Me._Text2_7.Cursor = System.Windows.Forms.Cursors.IBeam
Me._Text2_7.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Text2_7.ForeColor = System.Drawing.SystemColors.WindowText
Me._Text2_7.Location = New System.Drawing.Point(128, 256)
Me._Text2_7.MaxLength = 0
Me._Text2_7.Name = "_Text2_7"
Me._Text2_7.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Text2_7.Size = New System.Drawing.Size(93, 19)
Me._Text2_7.TabIndex = 16
Me._Text2_7.Text = "Text2"
'
'_Text1_8
'
Me._Text1_8.AcceptsReturn = True
Me._Text1_8.AutoSize = False
Me._Text1_8.BackColor = System.Drawing.SystemColors.Window
Me._Text1_8.Cursor = System.Windows.Forms.Cursors.IBeam
Me._Text1_8.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Text1_8.ForeColor = System.Drawing.SystemColors.WindowText
Me._Text1_8.Location = New System.Drawing.Point(220, 276)
Me._Text1_8.MaxLength = 0
Me._Text1_8.Name = "_Text1_8"
Me._Text1_8.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Text1_8.Size = New System.Drawing.Size(145, 19)
Me._Text1_8.TabIndex = 19
Me._Text1_8.Text = "Text1"
'
'_Text2_8
'
Me._Text2_8.AcceptsReturn = True
Me._Text2_8.AutoSize = False
Me._Text2_8.BackColor = System.Drawing.SystemColors.Window
Me._Text2_8.Cursor = System.Windows.Forms.Cursors.IBeam
Me._Text2_8.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Text2_8.ForeColor = System.Drawing.SystemColors.WindowText
Me._Text2_8.Location = New System.Drawing.Point(128, 276)
Me._Text2_8.MaxLength = 0
Me._Text2_8.Name = "_Text2_8"
Me._Text2_8.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Text2_8.Size = New System.Drawing.Size(93, 19)
Me._Text2_8.TabIndex = 18
Me._Text2_8.Text = "Text2"
'
'txtPrefix
'
Me.txtPrefix.BackColor = System.Drawing.SystemColors.Window
Me.txtPrefix.Cursor = System.Windows.Forms.Cursors.Default
Me.txtPrefix.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtPrefix.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtPrefix.Location = New System.Drawing.Point(128, 72)
Me.txtPrefix.Name = "txtPrefix"
Me.txtPrefix.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtPrefix.Size = New System.Drawing.Size(504, 22)
Me.txtPrefix.Sorted = True
Me.txtPrefix.TabIndex = 1
Me.txtPrefix.Text = "Combo1"
'
'txtQuickSelect
'
Me.txtQuickSelect.BackColor = System.Drawing.SystemColors.Window
Me.txtQuickSelect.Cursor = System.Windows.Forms.Cursors.Default
Me.txtQuickSelect.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtQuickSelect.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtQuickSelect.Location = New System.Drawing.Point(128, 52)
Me.txtQuickSelect.Name = "txtQuickSelect"
Me.txtQuickSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtQuickSelect.Size = New System.Drawing.Size(504, 22)
Me.txtQuickSelect.Sorted = True
Me.txtQuickSelect.TabIndex = 0
Me.txtQuickSelect.Text = "Combo1"
'
'txtInfo
'
Me.txtInfo.AcceptsReturn = True
Me.txtInfo.AutoSize = False
Me.txtInfo.BackColor = System.Drawing.SystemColors.Control
Me.txtInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
Me.txtInfo.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtInfo.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtInfo.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtInfo.Location = New System.Drawing.Point(8, 8)
Me.txtInfo.MaxLength = 0
Me.txtInfo.Multiline = True
Me.txtInfo.Name = "txtInfo"
Me.txtInfo.ReadOnly = True
Me.txtInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtInfo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
Me.txtInfo.Size = New System.Drawing.Size(621, 41)
Me.txtInfo.TabIndex = 9
Me.txtInfo.TabStop = False
Me.txtInfo.Text = ""
'
'cmdCancel
'
Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdCancel.Location = New System.Drawing.Point(500, 344)
Me.cmdCancel.Name = "cmdCancel"
Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdCancel.Size = New System.Drawing.Size(61, 33)
Me.cmdCancel.TabIndex = 24
Me.cmdCancel.Text = "Cancel"
'
'cmdSave
'
Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdSave.DialogResult = System.Windows.Forms.DialogResult.OK
Me.cmdSave.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdSave.Location = New System.Drawing.Point(564, 344)
Me.cmdSave.Name = "cmdSave"
Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdSave.Size = New System.Drawing.Size(65, 33)
Me.cmdSave.TabIndex = 23
Me.cmdSave.Text = "Save"
'
'cmdTestConnect
'
Me.cmdTestConnect.BackColor = System.Drawing.SystemColors.Control
Me.cmdTestConnect.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdTestConnect.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdTestConnect.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdTestConnect.Location = New System.Drawing.Point(424, 344)
Me.cmdTestConnect.Name = "cmdTestConnect"
Me.cmdTestConnect.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdTestConnect.Size = New System.Drawing.Size(73, 33)
Me.cmdTestConnect.TabIndex = 22
Me.cmdTestConnect.Text = "Test Connection"
'
'txtConnectStatus
'
Me.txtConnectStatus.AcceptsReturn = True
Me.txtConnectStatus.AutoSize = False
Me.txtConnectStatus.BackColor = System.Drawing.SystemColors.Window
Me.txtConnectStatus.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtConnectStatus.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtConnectStatus.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtConnectStatus.Location = New System.Drawing.Point(4, 344)
Me.txtConnectStatus.MaxLength = 0
Me.txtConnectStatus.Multiline = True
Me.txtConnectStatus.Name = "txtConnectStatus"
Me.txtConnectStatus.ReadOnly = True
Me.txtConnectStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtConnectStatus.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
Me.txtConnectStatus.Size = New System.Drawing.Size(416, 35)
Me.txtConnectStatus.TabIndex = 21
Me.txtConnectStatus.TabStop = False
Me.txtConnectStatus.Text = ""
'
'txtConnectString
'
Me.txtConnectString.AcceptsReturn = True
Me.txtConnectString.AutoSize = False
Me.txtConnectString.BackColor = System.Drawing.SystemColors.Window
Me.txtConnectString.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtConnectString.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtConnectString.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtConnectString.Location = New System.Drawing.Point(128, 296)
Me.txtConnectString.MaxLength = 0
Me.txtConnectString.Multiline = True
Me.txtConnectString.Name = "txtConnectString"
Me.txtConnectString.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtConnectString.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
Me.txtConnectString.Size = New System.Drawing.Size(505, 41)
Me.txtConnectString.TabIndex = 20
Me.txtConnectString.Text = ""
'
'_Label1_0
'
Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
Me._Label1_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
Me._Label1_0.Location = New System.Drawing.Point(4, 120)
Me._Label1_0.Name = "_Label1_0"
Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label1_0.Size = New System.Drawing.Size(120, 17)
Me._Label1_0.TabIndex = 57
Me._Label1_0.Text = "Label1"
Me._Label1_0.TextAlign = System.Drawing.ContentAlignment.TopRight
'
'_Label1_1
'
Me._Label1_1.BackColor = System.Drawing.SystemColors.Control
Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
Me._Label1_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
Me._Label1_1.Location = New System.Drawing.Point(4, 140)
Me._Label1_1.Name = "_Label1_1"
Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label1_1.Size = New System.Drawing.Size(120, 17)
Me._Label1_1.TabIndex = 56
Me._Label1_1.Text = "Label1"
Me._Label1_1.TextAlign = System.Drawing.ContentAlignment.TopRight
'
'_Label1_2
'
Me._Label1_2.BackColor = System.Drawing.SystemColors.Control
Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
Me._Label1_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Label1_2.ForeColor = System.Drawing.SystemColors.ControlText
Me._Label1_2.Location = New System.Drawing.Point(4, 160)
Me._Label1_2.Name = "_Label1_2"
Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label1_2.Size = New System.Drawing.Size(120, 17)
Me._Label1_2.TabIndex = 55
Me._Label1_2.Text = "Label1"
Me._Label1_2.TextAlign = System.Drawing.ContentAlignment.TopRight
'
'_Label1_3
'
Me._Label1_3.BackColor = System.Drawing.SystemColors.Control
Me._Label1_3.Cursor = System.Windows.Forms.Cursors.Default
Me._Label1_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Label1_3.ForeColor = System.Drawing.SystemColors.ControlText
Me._Label1_3.Location = New System.Drawing.Point(4, 180)
Me._Label1_3.Name = "_Label1_3"
Me._Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label1_3.Size = New System.Drawing.Size(120, 17)
Me._Label1_3.TabIndex = 54
Me._Label1_3.Text = "Label1"
Me._Label1_3.TextAlign = System.Drawing.ContentAlignment.TopRight
'
'_Label1_4
'
Me._Label1_4.BackColor = System.Drawing.SystemColors.Control
Me._Label1_4.Cursor = System.Windows.Forms.Cursors.Default
Me._Label1_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Label1_4.ForeColor = System.Drawing.SystemColors.ControlText
Me._Label1_4.Location = New System.Drawing.Point(4, 200)
Me._Label1_4.Name = "_Label1_4"
Me._Label1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label1_4.Size = New System.Drawing.Size(120, 17)
Me._Label1_4.TabIndex = 53
Me._Label1_4.Text = "Label1"
Me._Label1_4.TextAlign = System.Drawing.ContentAlignment.TopRight
'
'_Label1_5
'
Me._Label1_5.BackColor = System.Drawing.SystemColors.Control
Me._Label1_5.Cursor = System.Windows.Forms.Cursors.Default
Me._Label1_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Label1_5.ForeColor = System.Drawing.SystemColors.ControlText
Me._Label1_5.Location = New System.Drawing.Point(4, 220)
Me._Label1_5.Name = "_Label1_5"
Me._Label1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label1_5.Size = New System.Drawing.Size(120, 17)
Me._Label1_5.TabIndex = 52
Me._Label1_5.Text = "Label1"
Me._Label1_5.TextAlign = System.Drawing.ContentAlignment.TopRight
'
'_Label2_0
'
Me._Label2_0.BackColor = System.Drawing.SystemColors.Control
Me._Label2_0.Cursor = System.Windows.Forms.Cursors.Default
Me._Label2_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Label2_0.ForeColor = System.Drawing.SystemColors.ControlText
Me._Label2_0.Location = New System.Drawing.Point(368, 120)
Me._Label2_0.Name = "_Label2_0"
Me._Label2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label2_0.Size = New System.Drawing.Size(309, 17)
Me._Label2_0.TabIndex = 51
Me._Label2_0.Text = "Label2"
'
'_Label2_1
'
Me._Label2_1.BackColor = System.Drawing.SystemColors.Control
Me._Label2_1.Cursor = System.Windows.Forms.Cursors.Default
Me._Label2_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Label2_1.ForeColor = System.Drawing.SystemColors.ControlText
Me._Label2_1.Location = New System.Drawing.Point(368, 140)
Me._Label2_1.Name = "_Label2_1"
Me._Label2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label2_1.Size = New System.Drawing.Size(309, 17)
Me._Label2_1.TabIndex = 50
Me._Label2_1.Text = "Label2"
'
'_Label2_2
'
Me._Label2_2.BackColor = System.Drawing.SystemColors.Control
Me._Label2_2.Cursor = System.Windows.Forms.Cursors.Default
Me._Label2_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Label2_2.ForeColor = System.Drawing.SystemColors.ControlText
Me._Label2_2.Location = New System.Drawing.Point(368, 160)
Me._Label2_2.Name = "_Label2_2"
Me._Label2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label2_2.Size = New System.Drawing.Size(309, 17)
Me._Label2_2.TabIndex = 49
Me._Label2_2.Text = "Label2"
'
'_Label2_3
'
Me._Label2_3.BackColor = System.Drawing.SystemColors.Control
Me._Label2_3.Cursor = System.Windows.Forms.Cursors.Default
Me._Label2_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Label2_3.ForeColor = System.Drawing.SystemColors.ControlText
Me._Label2_3.Location = New System.Drawing.Point(368, 180)
Me._Label2_3.Name = "_Label2_3"
Me._Label2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label2_3.Size = New System.Drawing.Size(309, 17)
Me._Label2_3.TabIndex = 48
Me._Label2_3.Text = "Label2"
'
'_Label2_4
'
Me._Label2_4.BackColor = System.Drawing.SystemColors.Control
Me._Label2_4.Cursor = System.Windows.Forms.Cursors.Default
Me._Label2_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Label2_4.ForeColor = System.Drawing.SystemColors.ControlText
Me._Label2_4.Location = New System.Drawing.Point(368, 200)
Me._Label2_4.Name = "_Label2_4"
Me._Label2_4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label2_4.Size = New System.Drawing.Size(309, 17)
Me._Label2_4.TabIndex = 47
Me._Label2_4.Text = "Label2"
'
'_Label2_5
'
Me._Label2_5.BackColor = System.Drawing.SystemColors.Control
Me._Label2_5.Cursor = System.Windows.Forms.Cursors.Default
Me._Label2_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Label2_5.ForeColor = System.Drawing.SystemColors.ControlText
Me._Label2_5.Location = New System.Drawing.Point(368, 220)
Me._Label2_5.Name = "_Label2_5"
Me._Label2_5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label2_5.Size = New System.Drawing.Size(309, 17)
Me._Label2_5.TabIndex = 46
Me._Label2_5.Text = "Label2"
'
'_Label2_6
'
Me._Label2_6.BackColor = System.Drawing.SystemColors.Control
Me._Label2_6.Cursor = System.Windows.Forms.Cursors.Default
Me._Label2_6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Label2_6.ForeColor = System.Drawing.SystemColors.ControlText
Me._Label2_6.Location = New System.Drawing.Point(368, 240)
Me._Label2_6.Name = "_Label2_6"
Me._Label2_6.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label2_6.Size = New System.Drawing.Size(309, 17)
Me._Label2_6.TabIndex = 45
Me._Label2_6.Text = "Label2"
'
'_Label1_6
'
Me._Label1_6.BackColor = System.Drawing.SystemColors.Control
Me._Label1_6.Cursor = System.Windows.Forms.Cursors.Default
Me._Label1_6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Label1_6.ForeColor = System.Drawing.SystemColors.ControlText
Me._Label1_6.Location = New System.Drawing.Point(4, 240)
Me._Label1_6.Name = "_Label1_6"
Me._Label1_6.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label1_6.Size = New System.Drawing.Size(120, 17)
Me._Label1_6.TabIndex = 44
Me._Label1_6.Text = "Label1"
Me._Label1_6.TextAlign = System.Drawing.ContentAlignment.TopRight
'
'_Label2_7
'
Me._Label2_7.BackColor = System.Drawing.SystemColors.Control
Me._Label2_7.Cursor = System.Windows.Forms.Cursors.Default
Me._Label2_7.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Label2_7.ForeColor = System.Drawing.SystemColors.ControlText
Me._Label2_7.Location = New System.Drawing.Point(368, 260)
Me._Label2_7.Name = "_Label2_7"
Me._Label2_7.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label2_7.Size = New System.Drawing.Size(309, 17)
Me._Label2_7.TabIndex = 43
Me._Label2_7.Text = "Label2"
'
'_Label1_7
'
Me._Label1_7.BackColor = System.Drawing.SystemColors.Control
Me._Label1_7.Cursor = System.Windows.Forms.Cursors.Default
Me._Label1_7.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Label1_7.ForeColor = System.Drawing.SystemColors.ControlText
Me._Label1_7.Location = New System.Drawing.Point(4, 260)
Me._Label1_7.Name = "_Label1_7"
Me._Label1_7.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label1_7.Size = New System.Drawing.Size(120, 17)
Me._Label1_7.TabIndex = 42
Me._Label1_7.Text = "Label1"
Me._Label1_7.TextAlign = System.Drawing.ContentAlignment.TopRight
'
'_Label2_8
'
Me._Label2_8.BackColor = System.Drawing.SystemColors.Control
Me._Label2_8.Cursor = System.Windows.Forms.Cursors.Default
Me._Label2_8.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Label2_8.ForeColor = System.Drawing.SystemColors.ControlText
Me._Label2_8.Location = New System.Drawing.Point(368, 280)
Me._Label2_8.Name = "_Label2_8"
Me._Label2_8.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label2_8.Size = New System.Drawing.Size(309, 17)
Me._Label2_8.TabIndex = 41
Me._Label2_8.Text = "Label2"
'
'_Label1_8
'
Me._Label1_8.BackColor = System.Drawing.SystemColors.Control
Me._Label1_8.Cursor = System.Windows.Forms.Cursors.Default
Me._Label1_8.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._Label1_8.ForeColor = System.Drawing.SystemColors.ControlText
Me._Label1_8.Location = New System.Drawing.Point(4, 280)
Me._Label1_8.Name = "_Label1_8"
Me._Label1_8.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._Label1_8.Size = New System.Drawing.Size(120, 17)
Me._Label1_8.TabIndex = 40
Me._Label1_8.Text = "Label1"
Me._Label1_8.TextAlign = System.Drawing.ContentAlignment.TopRight
'
'lblConnectProperties
'
Me.lblConnectProperties.BackColor = System.Drawing.SystemColors.Control
Me.lblConnectProperties.Cursor = System.Windows.Forms.Cursors.Default
Me.lblConnectProperties.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblConnectProperties.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblConnectProperties.Location = New System.Drawing.Point(8, 100)
Me.lblConnectProperties.Name = "lblConnectProperties"
Me.lblConnectProperties.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblConnectProperties.Size = New System.Drawing.Size(113, 13)
Me.lblConnectProperties.TabIndex = 39
Me.lblConnectProperties.Text = "Connect Properties"
'
'Label5
'
Me.Label5.BackColor = System.Drawing.SystemColors.Control
Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
Me.Label5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label5.Location = New System.Drawing.Point(140, 100)
Me.Label5.Name = "Label5"
Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label5.Size = New System.Drawing.Size(49, 17)
Me.Label5.TabIndex = 38
Me.Label5.Text = "Name"
'
'Label6
'
Me.Label6.BackColor = System.Drawing.SystemColors.Control
Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
Me.Label6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label6.Location = New System.Drawing.Point(232, 100)
Me.Label6.Name = "Label6"
Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label6.Size = New System.Drawing.Size(49, 17)
Me.Label6.TabIndex = 37
Me.Label6.Text = "Value"
'
'lblConnectPrefix
'
Me.lblConnectPrefix.BackColor = System.Drawing.SystemColors.Control
Me.lblConnectPrefix.Cursor = System.Windows.Forms.Cursors.Default
Me.lblConnectPrefix.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblConnectPrefix.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblConnectPrefix.Location = New System.Drawing.Point(8, 76)
Me.lblConnectPrefix.Name = "lblConnectPrefix"
Me.lblConnectPrefix.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblConnectPrefix.Size = New System.Drawing.Size(117, 17)
Me.lblConnectPrefix.TabIndex = 11
Me.lblConnectPrefix.Text = "Connect Prefix"
Me.lblConnectPrefix.TextAlign = System.Drawing.ContentAlignment.TopRight
'
'lblQuickSelect
'
Me.lblQuickSelect.BackColor = System.Drawing.SystemColors.Control
Me.lblQuickSelect.Cursor = System.Windows.Forms.Cursors.Default
Me.lblQuickSelect.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblQuickSelect.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblQuickSelect.Location = New System.Drawing.Point(0, 56)
Me.lblQuickSelect.Name = "lblQuickSelect"
Me.lblQuickSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblQuickSelect.Size = New System.Drawing.Size(125, 17)
Me.lblQuickSelect.TabIndex = 10
Me.lblQuickSelect.Text = "Quick Select"
Me.lblQuickSelect.TextAlign = System.Drawing.ContentAlignment.TopRight
'
'lblConnectString
'
Me.lblConnectString.BackColor = System.Drawing.SystemColors.Control
Me.lblConnectString.Cursor = System.Windows.Forms.Cursors.Default
Me.lblConnectString.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblConnectString.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblConnectString.Location = New System.Drawing.Point(8, 296)
Me.lblConnectString.Name = "lblConnectString"
Me.lblConnectString.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblConnectString.Size = New System.Drawing.Size(117, 17)
Me.lblConnectString.TabIndex = 7
Me.lblConnectString.Text = "Connect String"
Me.lblConnectString.TextAlign = System.Drawing.ContentAlignment.TopRight
'
'frmOdbcConnectString
'
Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
Me.BackColor = System.Drawing.SystemColors.Control
Me.CancelButton = Me.cmdCancel
Me.ClientSize = New System.Drawing.Size(632, 382)
Me.Controls.Add(Me._Text1_0)
Me.Controls.Add(Me._Text1_1)
Me.Controls.Add(Me._Text1_2)
Me.Controls.Add(Me._Text1_3)
Me.Controls.Add(Me._Text1_4)
Me.Controls.Add(Me._Text1_5)
Me.Controls.Add(Me._Text2_0)
Me.Controls.Add(Me._Text2_1)
Me.Controls.Add(Me._Text2_2)
Me.Controls.Add(Me._Text2_3)
Me.Controls.Add(Me._Text2_4)
Me.Controls.Add(Me._Text2_5)
Me.Controls.Add(Me._Text1_6)
Me.Controls.Add(Me._Text2_6)
Me.Controls.Add(Me._Text1_7)
Me.Controls.Add(Me._Text2_7)
Me.Controls.Add(Me._Text1_8)
Me.Controls.Add(Me._Text2_8)
Me.Controls.Add(Me.txtPrefix)
Me.Controls.Add(Me.txtQuickSelect)
Me.Controls.Add(Me.txtInfo)
Me.Controls.Add(Me.cmdCancel)
Me.Controls.Add(Me.cmdSave)
Me.Controls.Add(Me.cmdTestConnect)
Me.Controls.Add(Me.txtConnectStatus)
Me.Controls.Add(Me.txtConnectString)
Me.Controls.Add(Me._Label1_0)
Me.Controls.Add(Me._Label1_1)
Me.Controls.Add(Me._Label1_2)
Me.Controls.Add(Me._Label1_3)
Me.Controls.Add(Me._Label1_4)
Me.Controls.Add(Me._Label1_5)
Me.Controls.Add(Me._Label2_0)
Me.Controls.Add(Me._Label2_1)
Me.Controls.Add(Me._Label2_2)
Me.Controls.Add(Me._Label2_3)
Me.Controls.Add(Me._Label2_4)
Me.Controls.Add(Me._Label2_5)
Me.Controls.Add(Me._Label2_6)
Me.Controls.Add(Me._Label1_6)
Me.Controls.Add(Me._Label2_7)
Me.Controls.Add(Me._Label1_7)
Me.Controls.Add(Me._Label2_8)
Me.Controls.Add(Me._Label1_8)
Me.Controls.Add(Me.lblConnectProperties)
Me.Controls.Add(Me.Label5)
Me.Controls.Add(Me.Label6)
Me.Controls.Add(Me.lblConnectPrefix)
Me.Controls.Add(Me.lblQuickSelect)
Me.Controls.Add(Me.lblConnectString)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
Me.Location = New System.Drawing.Point(4, 30)
Me.MinimizeBox = False
Me.Name = "frmOdbcConnectString"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.ShowInTaskbar = False
Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
Me.ResumeLayout(False)

End Sub
#End Region
End Class
