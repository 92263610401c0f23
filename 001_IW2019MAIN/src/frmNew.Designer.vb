Partial Class frmNew
#Region "Windows Form Designer generated code "
	Friend Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNew))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.txtFile = New System.Windows.Forms.TextBox()
		Me.StartBottom_fra = New System.Windows.Forms.GroupBox()
		Me.txtWhole = New System.Windows.Forms.RadioButton()
		Me.txtXml = New System.Windows.Forms.RadioButton()
		Me.txtExcel = New System.Windows.Forms.RadioButton()
		Me.StartBottom_fraButtons = New System.Windows.Forms.Panel()
		Me.StartBottom_cmdNext = New System.Windows.Forms.Button()
		Me.StartBottom_cmdCancel = New System.Windows.Forms.Button()
		Me.StartBottom_cmdHelp = New System.Windows.Forms.Button()
		Me.txtHtml = New System.Windows.Forms.RadioButton()
		Me.txtFixed = New System.Windows.Forms.RadioButton()
		Me.txtDelim = New System.Windows.Forms.RadioButton()
		Me.txtPdf = New System.Windows.Forms.RadioButton()
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
		Me.Label1 = New System.Windows.Forms.Label
		Me.StartBottom_fra.SuspendLayout()
		Me.StartBottom_fraButtons.SuspendLayout()
		Me.SuspendLayout()
		'
		'txtFile
		'
		Me.txtFile.AcceptsReturn = True
		Me.txtFile.BackColor = System.Drawing.SystemColors.Control
		Me.txtFile.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFile.Dock = System.Windows.Forms.DockStyle.Fill
		Me.txtFile.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFile.Location = New System.Drawing.Point(3, 248)
		Me.txtFile.MaxLength = 0
		Me.txtFile.Multiline = True
		Me.txtFile.Name = "txtFile"
		Me.txtFile.ReadOnly = True
		Me.txtFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFile.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.txtFile.Size = New System.Drawing.Size(786, 290)
		Me.txtFile.TabIndex = 3
		Me.txtFile.TabStop = False
		Me.txtFile.WordWrap = False
		'
		'StartBottom_fra
		'
		Me.StartBottom_fra.BackColor = System.Drawing.SystemColors.Control
		Me.StartBottom_fra.Controls.Add(Me.txtWhole)
		Me.StartBottom_fra.Controls.Add(Me.txtXml)
		Me.StartBottom_fra.Controls.Add(Me.txtExcel)
		Me.StartBottom_fra.Controls.Add(Me.StartBottom_fraButtons)
		Me.StartBottom_fra.Controls.Add(Me.txtHtml)
		Me.StartBottom_fra.Controls.Add(Me.txtFixed)
		Me.StartBottom_fra.Controls.Add(Me.txtDelim)
		Me.StartBottom_fra.Controls.Add(Me.txtPdf)
		Me.StartBottom_fra.Dock = System.Windows.Forms.DockStyle.Top
		Me.StartBottom_fra.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.StartBottom_fra.ForeColor = System.Drawing.Color.Blue
		Me.StartBottom_fra.Location = New System.Drawing.Point(3, 3)
		Me.StartBottom_fra.Name = "StartBottom_fra"
		Me.StartBottom_fra.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartBottom_fra.Size = New System.Drawing.Size(786, 229)
		Me.StartBottom_fra.TabIndex = 0
		Me.StartBottom_fra.TabStop = False
		Me.StartBottom_fra.Text = "Select Type of Source File"
		'
		'txtWhole
		'
		Me.txtWhole.BackColor = System.Drawing.SystemColors.Control
		Me.txtWhole.Cursor = System.Windows.Forms.Cursors.Default
		Me.txtWhole.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtWhole.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtWhole.Location = New System.Drawing.Point(28, 160)
		Me.txtWhole.Name = "txtWhole"
		Me.txtWhole.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtWhole.Size = New System.Drawing.Size(517, 29)
		Me.txtWhole.TabIndex = 6
		Me.txtWhole.TabStop = True
		Me.txtWhole.Text = "&Whole File - Import whole files into a field of a database table."
		Me.txtWhole.UseVisualStyleBackColor = False
		'
		'txtXml
		'
		Me.txtXml.BackColor = System.Drawing.SystemColors.Control
		Me.txtXml.Cursor = System.Windows.Forms.Cursors.Default
		Me.txtXml.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtXml.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtXml.Location = New System.Drawing.Point(28, 112)
		Me.txtXml.Name = "txtXml"
		Me.txtXml.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtXml.Size = New System.Drawing.Size(517, 29)
		Me.txtXml.TabIndex = 4
		Me.txtXml.TabStop = True
		Me.txtXml.Text = "&XML"
		Me.txtXml.UseVisualStyleBackColor = False
		'
		'txtExcel
		'
		Me.txtExcel.BackColor = System.Drawing.SystemColors.Control
		Me.txtExcel.Cursor = System.Windows.Forms.Cursors.Default
		Me.txtExcel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtExcel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtExcel.Location = New System.Drawing.Point(28, 88)
		Me.txtExcel.Name = "txtExcel"
		Me.txtExcel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtExcel.Size = New System.Drawing.Size(517, 29)
		Me.txtExcel.TabIndex = 3
		Me.txtExcel.TabStop = True
		Me.txtExcel.Text = "&Excel"
		Me.txtExcel.UseVisualStyleBackColor = False
		'
		'StartBottom_fraButtons
		'
		Me.StartBottom_fraButtons.BackColor = System.Drawing.SystemColors.Control
		Me.StartBottom_fraButtons.Controls.Add(Me.StartBottom_cmdNext)
		Me.StartBottom_fraButtons.Controls.Add(Me.StartBottom_cmdCancel)
		Me.StartBottom_fraButtons.Controls.Add(Me.StartBottom_cmdHelp)
		Me.StartBottom_fraButtons.Cursor = System.Windows.Forms.Cursors.Default
		Me.StartBottom_fraButtons.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.StartBottom_fraButtons.ForeColor = System.Drawing.SystemColors.ControlText
		Me.StartBottom_fraButtons.Location = New System.Drawing.Point(36, 188)
		Me.StartBottom_fraButtons.Name = "StartBottom_fraButtons"
		Me.StartBottom_fraButtons.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartBottom_fraButtons.Size = New System.Drawing.Size(221, 36)
		Me.StartBottom_fraButtons.TabIndex = 7
		Me.StartBottom_fraButtons.Text = "Define Import Model"
		'
		'StartBottom_cmdNext
		'
		Me.StartBottom_cmdNext.BackColor = System.Drawing.SystemColors.Control
		Me.StartBottom_cmdNext.Cursor = System.Windows.Forms.Cursors.Default
		Me.StartBottom_cmdNext.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.StartBottom_cmdNext.ForeColor = System.Drawing.SystemColors.ControlText
		Me.StartBottom_cmdNext.Location = New System.Drawing.Point(148, 8)
		Me.StartBottom_cmdNext.Name = "StartBottom_cmdNext"
		Me.StartBottom_cmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartBottom_cmdNext.Size = New System.Drawing.Size(65, 25)
		Me.StartBottom_cmdNext.TabIndex = 0
		Me.StartBottom_cmdNext.Text = "&Next>"
		Me.StartBottom_cmdNext.UseVisualStyleBackColor = False
		'
		'StartBottom_cmdCancel
		'
		Me.StartBottom_cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.StartBottom_cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.StartBottom_cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.StartBottom_cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.StartBottom_cmdCancel.Location = New System.Drawing.Point(76, 8)
		Me.StartBottom_cmdCancel.Name = "StartBottom_cmdCancel"
		Me.StartBottom_cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartBottom_cmdCancel.Size = New System.Drawing.Size(65, 25)
		Me.StartBottom_cmdCancel.TabIndex = 1
		Me.StartBottom_cmdCancel.Text = "Cancel"
		Me.StartBottom_cmdCancel.UseVisualStyleBackColor = False
		'
		'StartBottom_cmdHelp
		'
		Me.StartBottom_cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.StartBottom_cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.StartBottom_cmdHelp.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.StartBottom_cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.StartBottom_cmdHelp.Location = New System.Drawing.Point(4, 8)
		Me.StartBottom_cmdHelp.Name = "StartBottom_cmdHelp"
		Me.StartBottom_cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartBottom_cmdHelp.Size = New System.Drawing.Size(65, 25)
		Me.StartBottom_cmdHelp.TabIndex = 2
		Me.StartBottom_cmdHelp.Text = "&Help"
		Me.StartBottom_cmdHelp.UseVisualStyleBackColor = False
		'
		'txtHtml
		'
		Me.txtHtml.BackColor = System.Drawing.SystemColors.Control
		Me.txtHtml.Cursor = System.Windows.Forms.Cursors.Default
		Me.txtHtml.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtHtml.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtHtml.Location = New System.Drawing.Point(28, 64)
		Me.txtHtml.Name = "txtHtml"
		Me.txtHtml.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtHtml.Size = New System.Drawing.Size(517, 29)
		Me.txtHtml.TabIndex = 2
		Me.txtHtml.TabStop = True
		Me.txtHtml.Text = "&HTML"
		Me.txtHtml.UseVisualStyleBackColor = False
		'
		'txtFixed
		'
		Me.txtFixed.BackColor = System.Drawing.SystemColors.Control
		Me.txtFixed.Cursor = System.Windows.Forms.Cursors.Default
		Me.txtFixed.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFixed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtFixed.Location = New System.Drawing.Point(28, 16)
		Me.txtFixed.Name = "txtFixed"
		Me.txtFixed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFixed.Size = New System.Drawing.Size(517, 29)
		Me.txtFixed.TabIndex = 0
		Me.txtFixed.TabStop = True
		Me.txtFixed.Text = "&Fixed - A record can span multiple lines and/or have information in headers"
		Me.txtFixed.UseVisualStyleBackColor = False
		'
		'txtDelim
		'
		Me.txtDelim.BackColor = System.Drawing.SystemColors.Control
		Me.txtDelim.Cursor = System.Windows.Forms.Cursors.Default
		Me.txtDelim.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDelim.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtDelim.Location = New System.Drawing.Point(28, 40)
		Me.txtDelim.Name = "txtDelim"
		Me.txtDelim.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDelim.Size = New System.Drawing.Size(517, 29)
		Me.txtDelim.TabIndex = 1
		Me.txtDelim.TabStop = True
		Me.txtDelim.Text = "&Delimited- Each record is on a single line and fields are separated by a characte" & _
			"r such as a comma"
		Me.txtDelim.UseVisualStyleBackColor = False
		'
		'txtPdf
		'
		Me.txtPdf.BackColor = System.Drawing.SystemColors.Control
		Me.txtPdf.Cursor = System.Windows.Forms.Cursors.Default
		Me.txtPdf.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtPdf.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtPdf.Location = New System.Drawing.Point(28, 136)
		Me.txtPdf.Name = "txtPdf"
		Me.txtPdf.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtPdf.Size = New System.Drawing.Size(517, 29)
		Me.txtPdf.TabIndex = 5
		Me.txtPdf.TabStop = True
		Me.txtPdf.Text = "&PDF - Import text from PDF file(s)"
		Me.txtPdf.UseVisualStyleBackColor = False
		'
		'Label1
		'
		Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
		Me.Label1.Location = New System.Drawing.Point(3, 232)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(786, 16)
		Me.Label1.TabIndex = 4
		Me.Label1.Text = "File Preview"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
		'
		'frmNew
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(792, 541)
		Me.Controls.Add(Me.txtFile)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.StartBottom_fra)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.MinimizeBox = False
		Me.Name = "frmNew"
		Me.Padding = New System.Windows.Forms.Padding(3)
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Form1"
		Me.StartBottom_fra.ResumeLayout(False)
		Me.StartBottom_fraButtons.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
    Friend ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents StartBottom_cmdNext As System.Windows.Forms.Button
    Friend WithEvents StartBottom_cmdCancel As System.Windows.Forms.Button
    Friend WithEvents StartBottom_cmdHelp As System.Windows.Forms.Button
    Friend WithEvents StartBottom_fraButtons As System.Windows.Forms.Panel
    Friend WithEvents StartBottom_fra As System.Windows.Forms.GroupBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents txtExcel As System.Windows.Forms.RadioButton
    Friend WithEvents txtHtml As System.Windows.Forms.RadioButton
    Friend WithEvents txtFixed As System.Windows.Forms.RadioButton
    Friend WithEvents txtDelim As System.Windows.Forms.RadioButton
    Friend WithEvents txtXml As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtWhole As System.Windows.Forms.RadioButton
    Friend WithEvents txtPdf As System.Windows.Forms.RadioButton
#End Region
End Class
