<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImport
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Friend Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Friend WithEvents Timer1 As System.Windows.Forms.Timer
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents lblTop As System.Windows.Forms.Label
	Friend WithEvents lblProgress As System.Windows.Forms.Label
	Friend WithEvents chkCloseWindow As System.Windows.Forms.CheckBox
	Friend WithEvents txtMessages As Global.System.Windows.Forms.DataGrid
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	Friend WithEvents cmdTable As System.Windows.Forms.Button

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents chkViewTable As System.Windows.Forms.CheckBox
	Friend WithEvents PanelOnCompletion As System.Windows.Forms.Panel
	Friend WithEvents lblMessages As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImport))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cmdTable = New System.Windows.Forms.Button()
		Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.lblTop = New System.Windows.Forms.Label()
		Me.lblProgress = New System.Windows.Forms.Label()
		Me.chkCloseWindow = New System.Windows.Forms.CheckBox()
		Me.lblMessages = New System.Windows.Forms.Label()
		Me.txtMessages = New System.Windows.Forms.DataGrid()
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.PanelOnCompletion = New System.Windows.Forms.Panel()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.chkViewTable = New System.Windows.Forms.CheckBox()
		Me.Panel2 = New System.Windows.Forms.Panel()
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
		CType(Me.txtMessages, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel1.SuspendLayout()
		Me.PanelOnCompletion.SuspendLayout()
		Me.Panel2.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdTable
		'
		Me.cmdTable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdTable.BackColor = System.Drawing.SystemColors.Control
		Me.cmdTable.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdTable.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdTable.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdTable.Location = New System.Drawing.Point(460, 8)
		Me.cmdTable.Name = "cmdTable"
		Me.cmdTable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTable.Size = New System.Drawing.Size(77, 24)
		Me.cmdTable.TabIndex = 6
		Me.cmdTable.Text = "Table"
		Me.ToolTip1.SetToolTip(Me.cmdTable, "View output table")
		Me.cmdTable.UseVisualStyleBackColor = False
		'
		'Timer1
		'
		Me.Timer1.Interval = 1
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(544, 8)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(77, 24)
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'lblTop
		'
		Me.lblTop.BackColor = System.Drawing.SystemColors.Control
		Me.lblTop.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTop.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblTop.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTop.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTop.Location = New System.Drawing.Point(0, 0)
		Me.lblTop.Name = "lblTop"
		Me.lblTop.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTop.Size = New System.Drawing.Size(626, 21)
		Me.lblTop.TabIndex = 3
		Me.lblTop.Text = "lblTop"
		'
		'lblProgress
		'
		Me.lblProgress.BackColor = System.Drawing.SystemColors.Control
		Me.lblProgress.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblProgress.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblProgress.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblProgress.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblProgress.Location = New System.Drawing.Point(0, 41)
		Me.lblProgress.Name = "lblProgress"
		Me.lblProgress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblProgress.Size = New System.Drawing.Size(626, 78)
		Me.lblProgress.TabIndex = 2
		Me.lblProgress.Text = "lblProgress"
		'
		'chkCloseWindow
		'
		Me.chkCloseWindow.Checked = True
		Me.chkCloseWindow.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkCloseWindow.Location = New System.Drawing.Point(279, 8)
		Me.chkCloseWindow.Name = "chkCloseWindow"
		Me.chkCloseWindow.Size = New System.Drawing.Size(168, 16)
		Me.chkCloseWindow.TabIndex = 5
		Me.chkCloseWindow.Text = "Close this window"
		'
		'lblMessages
		'
		Me.lblMessages.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblMessages.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMessages.Location = New System.Drawing.Point(0, 119)
		Me.lblMessages.Name = "lblMessages"
		Me.lblMessages.Size = New System.Drawing.Size(626, 16)
		Me.lblMessages.TabIndex = 6
		Me.lblMessages.Text = "Messages"
		'
		'txtMessages
		'
		Me.txtMessages.CaptionVisible = False
		Me.txtMessages.DataMember = ""
		Me.txtMessages.Dock = System.Windows.Forms.DockStyle.Fill
		Me.txtMessages.HeaderForeColor = System.Drawing.SystemColors.ControlText
		Me.txtMessages.Location = New System.Drawing.Point(3, 143)
		Me.txtMessages.Name = "txtMessages"
		Me.txtMessages.Size = New System.Drawing.Size(626, 272)
		Me.txtMessages.TabIndex = 7
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.PanelOnCompletion)
		Me.Panel1.Controls.Add(Me.cmdTable)
		Me.Panel1.Controls.Add(Me.cmdCancel)
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.Panel1.Location = New System.Drawing.Point(3, 415)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(626, 36)
		Me.Panel1.TabIndex = 8
		'
		'PanelOnCompletion
		'
		Me.PanelOnCompletion.Controls.Add(Me.chkCloseWindow)
		Me.PanelOnCompletion.Controls.Add(Me.Label2)
		Me.PanelOnCompletion.Controls.Add(Me.chkViewTable)
		Me.PanelOnCompletion.Location = New System.Drawing.Point(4, 4)
		Me.PanelOnCompletion.Name = "PanelOnCompletion"
		Me.PanelOnCompletion.Size = New System.Drawing.Size(450, 28)
		Me.PanelOnCompletion.TabIndex = 9
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(4, 8)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(101, 16)
		Me.Label2.TabIndex = 8
		Me.Label2.Text = "On completion:"
		'
		'chkViewTable
		'
		Me.chkViewTable.Checked = True
		Me.chkViewTable.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkViewTable.Location = New System.Drawing.Point(111, 8)
		Me.chkViewTable.Name = "chkViewTable"
		Me.chkViewTable.Size = New System.Drawing.Size(162, 16)
		Me.chkViewTable.TabIndex = 7
		Me.chkViewTable.Text = "Show output table"
		'
		'Panel2
		'
		Me.Panel2.Controls.Add(Me.lblMessages)
		Me.Panel2.Controls.Add(Me.lblProgress)
		Me.Panel2.Controls.Add(Me.ProgressBar1)
		Me.Panel2.Controls.Add(Me.lblTop)
		Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
		Me.Panel2.Location = New System.Drawing.Point(3, 3)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(626, 140)
		Me.Panel2.TabIndex = 9
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Top
		Me.ProgressBar1.Location = New System.Drawing.Point(0, 21)
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(626, 20)
		Me.ProgressBar1.Step = 1
		Me.ProgressBar1.TabIndex = 7
		'
		'frmImport
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(632, 454)
		Me.Controls.Add(Me.txtMessages)
		Me.Controls.Add(Me.Panel2)
		Me.Controls.Add(Me.Panel1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 29)
		Me.MinimizeBox = False
		Me.Name = "frmImport"
		Me.Padding = New System.Windows.Forms.Padding(3)
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Importing"
		CType(Me.txtMessages, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel1.ResumeLayout(False)
		Me.PanelOnCompletion.ResumeLayout(False)
		Me.Panel2.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
