<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPreferences
#Region "Windows Form Designer generated code "
	Friend Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPreferences))
		Me.Label1 = New System.Windows.Forms.Label
		Me.txtEditor = New System.Windows.Forms.TextBox
		Me.Button1 = New System.Windows.Forms.Button
		Me.chkViewTable = New System.Windows.Forms.CheckBox
		Me.chkCloseWindow = New System.Windows.Forms.CheckBox
		Me.chkAutoUpdate = New System.Windows.Forms.CheckBox
		Me.chkAutoError = New System.Windows.Forms.CheckBox
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.chkAutoUsage = New System.Windows.Forms.CheckBox
		Me.cmdFont = New System.Windows.Forms.Button
		Me.Label3 = New System.Windows.Forms.Label
		Me.txtFont = New System.Windows.Forms.TextBox
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(4, 12)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(441, 16)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "External text editor command line (use %1 for filename to open)"
		'
		'txtEditor
		'
		Me.txtEditor.Location = New System.Drawing.Point(4, 28)
		Me.txtEditor.Name = "txtEditor"
		Me.txtEditor.Size = New System.Drawing.Size(441, 20)
		Me.txtEditor.TabIndex = 0
		'
		'Button1
		'
		Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Button1.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Button1.Location = New System.Drawing.Point(378, 262)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(68, 24)
		Me.Button1.TabIndex = 5
		Me.Button1.Text = "Ok"
		'
		'chkViewTable
		'
		Me.chkViewTable.Checked = True
		Me.chkViewTable.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkViewTable.Location = New System.Drawing.Point(8, 16)
		Me.chkViewTable.Name = "chkViewTable"
		Me.chkViewTable.Size = New System.Drawing.Size(428, 16)
		Me.chkViewTable.TabIndex = 0
		Me.chkViewTable.Text = "Show output table"
		'
		'chkCloseWindow
		'
		Me.chkCloseWindow.Checked = True
		Me.chkCloseWindow.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkCloseWindow.Location = New System.Drawing.Point(8, 32)
		Me.chkCloseWindow.Name = "chkCloseWindow"
		Me.chkCloseWindow.Size = New System.Drawing.Size(426, 16)
		Me.chkCloseWindow.TabIndex = 1
		Me.chkCloseWindow.Text = "Close import window"
		'
		'chkAutoUpdate
		'
		Me.chkAutoUpdate.Location = New System.Drawing.Point(8, 16)
		Me.chkAutoUpdate.Name = "chkAutoUpdate"
		Me.chkAutoUpdate.Size = New System.Drawing.Size(426, 16)
		Me.chkAutoUpdate.TabIndex = 12
		Me.chkAutoUpdate.Text = "Automatically check for updated versions of Import Wizard."
		'
		'chkAutoError
		'
		Me.chkAutoError.Location = New System.Drawing.Point(8, 32)
		Me.chkAutoError.Name = "chkAutoError"
		Me.chkAutoError.Size = New System.Drawing.Size(426, 20)
		Me.chkAutoError.TabIndex = 13
		Me.chkAutoError.Text = "Automatically send fatal error reports for Import Wizard "
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.chkCloseWindow)
		Me.GroupBox1.Controls.Add(Me.chkViewTable)
		Me.GroupBox1.Location = New System.Drawing.Point(4, 80)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(442, 52)
		Me.GroupBox1.TabIndex = 3
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "On import completion"
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.Label2)
		Me.GroupBox2.Controls.Add(Me.chkAutoUsage)
		Me.GroupBox2.Controls.Add(Me.chkAutoUpdate)
		Me.GroupBox2.Controls.Add(Me.chkAutoError)
		Me.GroupBox2.Location = New System.Drawing.Point(4, 136)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(441, 120)
		Me.GroupBox2.TabIndex = 4
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Automatic Updates"
		'
		'Label2
		'
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.Location = New System.Drawing.Point(4, 76)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(430, 41)
		Me.Label2.TabIndex = 15
		Me.Label2.Text = "vendor.example uses error reports and usage data to improve Import Wizard func"& _
			"tionality, and treads all information as confidential."
		'
		'chkAutoUsage
		'
		Me.chkAutoUsage.Location = New System.Drawing.Point(8, 52)
		Me.chkAutoUsage.Name = "chkAutoUsage"
		Me.chkAutoUsage.Size = New System.Drawing.Size(426, 16)
		Me.chkAutoUsage.TabIndex = 14
		Me.chkAutoUsage.Text = "Automatically send feature usage data for Import Wizard"
		'
		'cmdFont
		'
		Me.cmdFont.Location = New System.Drawing.Point(422, 52)
		Me.cmdFont.Name = "cmdFont"
		Me.cmdFont.Size = New System.Drawing.Size(24, 20)
		Me.cmdFont.TabIndex = 2
		Me.cmdFont.Text = "..."
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(4, 56)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(222, 16)
		Me.Label3.TabIndex = 17
		Me.Label3.Text = "Font for Fixed Design:"
		'
		'txtFont
		'
		Me.txtFont.Location = New System.Drawing.Point(232, 53)
		Me.txtFont.Name = "txtFont"
		Me.txtFont.ReadOnly = True
		Me.txtFont.Size = New System.Drawing.Size(184, 20)
		Me.txtFont.TabIndex = 1
		Me.txtFont.TabStop = False
		'
		'frmPreferences
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(450, 290)
		Me.Controls.Add(Me.txtFont)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.cmdFont)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.txtEditor)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.GroupBox2)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MinimizeBox = False
		Me.Name = "frmPreferences"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Preferences"
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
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
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents txtEditor As System.Windows.Forms.TextBox
	Friend WithEvents chkViewTable As System.Windows.Forms.CheckBox
	Friend WithEvents chkCloseWindow As System.Windows.Forms.CheckBox
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents chkAutoUpdate As System.Windows.Forms.CheckBox
	Friend WithEvents chkAutoError As System.Windows.Forms.CheckBox
	Friend WithEvents chkAutoUsage As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdFont As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtFont As System.Windows.Forms.TextBox
#End Region
End Class
