<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPasswordChange
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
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
	Friend WithEvents txtPwdOpen2 As System.Windows.Forms.TextBox
	Friend WithEvents cmdHelp As System.Windows.Forms.Button
	Friend WithEvents cmdOk As System.Windows.Forms.Button
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents txtPwdOpen1 As System.Windows.Forms.TextBox
	Friend WithEvents txtPwdOpenOld As System.Windows.Forms.TextBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents txtPwdModifyOld As System.Windows.Forms.TextBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents txtPwdModify2 As System.Windows.Forms.TextBox
	Friend WithEvents txtPwdModify1 As System.Windows.Forms.TextBox
	Friend WithEvents lblPwdRepeat2 As System.Windows.Forms.Label
	Friend WithEvents lblPwdModify As System.Windows.Forms.Label
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents lblError As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPasswordChange))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtPwdOpen2 = New System.Windows.Forms.TextBox()
        Me.txtPwdOpen1 = New System.Windows.Forms.TextBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.txtPwdOpenOld = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtPwdModifyOld = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPwdModify2 = New System.Windows.Forms.TextBox()
        Me.txtPwdModify1 = New System.Windows.Forms.TextBox()
        Me.lblPwdRepeat2 = New System.Windows.Forms.Label()
        Me.lblPwdModify = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblError = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtPwdOpen2
        '
        Me.txtPwdOpen2.AcceptsReturn = True
        Me.txtPwdOpen2.BackColor = System.Drawing.SystemColors.Window
        Me.txtPwdOpen2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPwdOpen2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPwdOpen2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPwdOpen2.Location = New System.Drawing.Point(188, 68)
        Me.txtPwdOpen2.MaxLength = 0
        Me.txtPwdOpen2.Name = "txtPwdOpen2"
        Me.txtPwdOpen2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwdOpen2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPwdOpen2.Size = New System.Drawing.Size(136, 20)
        Me.txtPwdOpen2.TabIndex = 14
        '
        'txtPwdOpen1
        '
        Me.txtPwdOpen1.AcceptsReturn = True
        Me.txtPwdOpen1.BackColor = System.Drawing.SystemColors.Window
        Me.txtPwdOpen1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPwdOpen1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPwdOpen1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPwdOpen1.Location = New System.Drawing.Point(188, 44)
        Me.txtPwdOpen1.MaxLength = 0
        Me.txtPwdOpen1.Name = "txtPwdOpen1"
        Me.txtPwdOpen1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwdOpen1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPwdOpen1.Size = New System.Drawing.Size(136, 20)
        Me.txtPwdOpen1.TabIndex = 13
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(136, 224)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(65, 20)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = False
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(272, 224)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(65, 20)
        Me.cmdOk.TabIndex = 6
        Me.cmdOk.Text = "&Ok"
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(204, 224)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(65, 20)
        Me.cmdCancel.TabIndex = 20
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'txtPwdOpenOld
        '
        Me.txtPwdOpenOld.AcceptsReturn = True
        Me.txtPwdOpenOld.BackColor = System.Drawing.SystemColors.Window
        Me.txtPwdOpenOld.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPwdOpenOld.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPwdOpenOld.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPwdOpenOld.Location = New System.Drawing.Point(188, 20)
        Me.txtPwdOpenOld.MaxLength = 0
        Me.txtPwdOpenOld.Name = "txtPwdOpenOld"
        Me.txtPwdOpenOld.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwdOpenOld.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPwdOpenOld.Size = New System.Drawing.Size(136, 20)
        Me.txtPwdOpenOld.TabIndex = 22
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(173, 17)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Current Password"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(8, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(176, 17)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "Repeat New Password"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(8, 44)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(173, 17)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "New Password"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtPwdModifyOld)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtPwdModify2)
        Me.GroupBox1.Controls.Add(Me.txtPwdModify1)
        Me.GroupBox1.Controls.Add(Me.lblPwdRepeat2)
        Me.GroupBox1.Controls.Add(Me.lblPwdModify)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(4, 104)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(332, 96)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Change Modify Password"
        '
        'txtPwdModifyOld
        '
        Me.txtPwdModifyOld.AcceptsReturn = True
        Me.txtPwdModifyOld.BackColor = System.Drawing.SystemColors.Window
        Me.txtPwdModifyOld.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPwdModifyOld.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPwdModifyOld.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPwdModifyOld.Location = New System.Drawing.Point(188, 16)
        Me.txtPwdModifyOld.MaxLength = 0
        Me.txtPwdModifyOld.Name = "txtPwdModifyOld"
        Me.txtPwdModifyOld.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwdModifyOld.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPwdModifyOld.Size = New System.Drawing.Size(136, 20)
        Me.txtPwdModifyOld.TabIndex = 30
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(173, 17)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Current Password"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtPwdModify2
        '
        Me.txtPwdModify2.AcceptsReturn = True
        Me.txtPwdModify2.BackColor = System.Drawing.SystemColors.Window
        Me.txtPwdModify2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPwdModify2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPwdModify2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPwdModify2.Location = New System.Drawing.Point(188, 64)
        Me.txtPwdModify2.MaxLength = 0
        Me.txtPwdModify2.Name = "txtPwdModify2"
        Me.txtPwdModify2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwdModify2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPwdModify2.Size = New System.Drawing.Size(136, 20)
        Me.txtPwdModify2.TabIndex = 27
        '
        'txtPwdModify1
        '
        Me.txtPwdModify1.AcceptsReturn = True
        Me.txtPwdModify1.BackColor = System.Drawing.SystemColors.Window
        Me.txtPwdModify1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPwdModify1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPwdModify1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPwdModify1.Location = New System.Drawing.Point(188, 40)
        Me.txtPwdModify1.MaxLength = 0
        Me.txtPwdModify1.Name = "txtPwdModify1"
        Me.txtPwdModify1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwdModify1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPwdModify1.Size = New System.Drawing.Size(136, 20)
        Me.txtPwdModify1.TabIndex = 26
        '
        'lblPwdRepeat2
        '
        Me.lblPwdRepeat2.BackColor = System.Drawing.SystemColors.Control
        Me.lblPwdRepeat2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPwdRepeat2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPwdRepeat2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPwdRepeat2.Location = New System.Drawing.Point(8, 68)
        Me.lblPwdRepeat2.Name = "lblPwdRepeat2"
        Me.lblPwdRepeat2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPwdRepeat2.Size = New System.Drawing.Size(176, 17)
        Me.lblPwdRepeat2.TabIndex = 28
        Me.lblPwdRepeat2.Text = "Repeat New Password"
        Me.lblPwdRepeat2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblPwdModify
        '
        Me.lblPwdModify.BackColor = System.Drawing.SystemColors.Control
        Me.lblPwdModify.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPwdModify.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPwdModify.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPwdModify.Location = New System.Drawing.Point(8, 44)
        Me.lblPwdModify.Name = "lblPwdModify"
        Me.lblPwdModify.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPwdModify.Size = New System.Drawing.Size(173, 17)
        Me.lblPwdModify.TabIndex = 25
        Me.lblPwdModify.Text = "New Password"
        Me.lblPwdModify.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtPwdOpenOld)
        Me.GroupBox2.Controls.Add(Me.txtPwdOpen1)
        Me.GroupBox2.Controls.Add(Me.txtPwdOpen2)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(332, 96)
        Me.GroupBox2.TabIndex = 31
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Change Open Password"
        '
        'lblError
        '
        Me.lblError.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Location = New System.Drawing.Point(8, 204)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(328, 20)
        Me.lblError.TabIndex = 32
        Me.lblError.Text = "lblError"
        '
        'frmPasswordChange
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(341, 253)
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.GroupBox2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MinimizeBox = False
        Me.Name = "frmPasswordChange"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "v"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
