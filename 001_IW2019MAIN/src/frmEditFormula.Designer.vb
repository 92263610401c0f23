Partial Class frmEditFormula
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtFormula As System.Windows.Forms.TextBox
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Timers.Timer
    Friend WithEvents FieldGrid As System.Windows.Forms.DataGrid
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DataGrid2 As System.Windows.Forms.DataGrid
    Friend WithEvents lblCmd As System.Windows.Forms.Label
    Friend WithEvents lblCmdHelp As System.Windows.Forms.TextBox
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmdPreview As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents PanelBottomFiller As System.Windows.Forms.Panel
    Friend WithEvents PanelFormulaFunctions As System.Windows.Forms.Panel
    Friend WithEvents PanelFormulaFields As System.Windows.Forms.Panel
    Friend WithEvents PanelFormulaFieldsAndFunctions As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents PanelFormula As System.Windows.Forms.Panel
    Friend WithEvents PanelRegex As System.Windows.Forms.Panel
    Friend WithEvents txtMatchString As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtRegexResults As System.Windows.Forms.TextBox
    Friend WithEvents lblFormula As System.Windows.Forms.Label
    Friend WithEvents txtHelp As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtFieldNo As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkIgnoreCase As System.Windows.Forms.CheckBox
    Friend WithEvents chkMultiline As System.Windows.Forms.CheckBox
    Friend WithEvents chkSingleLine As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmEditFormula))
        Me.txtFormula = New System.Windows.Forms.TextBox
        Me.PanelBottom = New System.Windows.Forms.Panel
        Me.PanelBottomFiller = New System.Windows.Forms.Panel
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdPreview = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.Timer1 = New System.Timers.Timer
        Me.FieldGrid = New System.Windows.Forms.DataGrid
        Me.lblFormula = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.DataGrid2 = New System.Windows.Forms.DataGrid
        Me.lblCmd = New System.Windows.Forms.Label
        Me.PanelFormulaFunctions = New System.Windows.Forms.Panel
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblCmdHelp = New System.Windows.Forms.TextBox
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.Label4 = New System.Windows.Forms.Label
        Me.PanelFormulaFields = New System.Windows.Forms.Panel
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.PanelFormulaFieldsAndFunctions = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.PanelFormula = New System.Windows.Forms.Panel
        Me.PanelRegex = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtFieldNo = New System.Windows.Forms.NumericUpDown
        Me.chkIgnoreCase = New System.Windows.Forms.CheckBox
        Me.chkMultiline = New System.Windows.Forms.CheckBox
        Me.chkSingleLine = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtMatchString = New System.Windows.Forms.TextBox
        Me.txtRegexResults = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtHelp = New System.Windows.Forms.TextBox
        Me.PanelBottom.SuspendLayout()
        Me.PanelBottomFiller.SuspendLayout()
        CType(Me.Timer1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FieldGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelFormulaFunctions.SuspendLayout()
        Me.PanelFormulaFields.SuspendLayout()
        Me.PanelFormulaFieldsAndFunctions.SuspendLayout()
        Me.PanelFormula.SuspendLayout()
        Me.PanelRegex.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.txtFieldNo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtFormula
        '
        Me.txtFormula.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtFormula.HideSelection = False
        Me.txtFormula.Location = New System.Drawing.Point(3, 72)
        Me.txtFormula.Multiline = True
        Me.txtFormula.Name = "txtFormula"
        Me.txtFormula.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtFormula.Size = New System.Drawing.Size(626, 52)
        Me.txtFormula.TabIndex = 2
        Me.txtFormula.Text = ""
        '
        'PanelBottom
        '
        Me.PanelBottom.Controls.Add(Me.PanelBottomFiller)
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBottom.Location = New System.Drawing.Point(3, 411)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Size = New System.Drawing.Size(626, 32)
        Me.PanelBottom.TabIndex = 3
        '
        'PanelBottomFiller
        '
        Me.PanelBottomFiller.Controls.Add(Me.cmdOk)
        Me.PanelBottomFiller.Controls.Add(Me.cmdHelp)
        Me.PanelBottomFiller.Controls.Add(Me.cmdPreview)
        Me.PanelBottomFiller.Controls.Add(Me.cmdCancel)
        Me.PanelBottomFiller.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelBottomFiller.Location = New System.Drawing.Point(314, 0)
        Me.PanelBottomFiller.Name = "PanelBottomFiller"
        Me.PanelBottomFiller.Size = New System.Drawing.Size(312, 32)
        Me.PanelBottomFiller.TabIndex = 0
        '
        'cmdOk
        '
        Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOk.Location = New System.Drawing.Point(236, 4)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(72, 24)
        Me.cmdOk.TabIndex = 3
        Me.cmdOk.Text = "Ok"
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(84, 4)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(72, 24)
        Me.cmdHelp.TabIndex = 2
        Me.cmdHelp.Text = "&Help"
        '
        'cmdPreview
        '
        Me.cmdPreview.Location = New System.Drawing.Point(8, 4)
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Size = New System.Drawing.Size(72, 24)
        Me.cmdPreview.TabIndex = 1
        Me.cmdPreview.Text = "&Preview"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(160, 4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "Cancel"
        '
        'txtResult
        '
        Me.txtResult.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtResult.Location = New System.Drawing.Point(0, 24)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.ReadOnly = True
        Me.txtResult.Size = New System.Drawing.Size(600, 20)
        Me.txtResult.TabIndex = 6
        Me.txtResult.Text = ""
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.SynchronizingObject = Me
        '
        'FieldGrid
        '
        Me.FieldGrid.BackgroundColor = System.Drawing.SystemColors.Control
        Me.FieldGrid.CaptionVisible = False
        Me.FieldGrid.DataMember = ""
        Me.FieldGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FieldGrid.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.FieldGrid.Location = New System.Drawing.Point(0, 20)
        Me.FieldGrid.Name = "FieldGrid"
        Me.FieldGrid.Size = New System.Drawing.Size(281, 76)
        Me.FieldGrid.TabIndex = 8
        '
        'lblFormula
        '
        Me.lblFormula.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFormula.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormula.Location = New System.Drawing.Point(3, 47)
        Me.lblFormula.Name = "lblFormula"
        Me.lblFormula.Size = New System.Drawing.Size(626, 25)
        Me.lblFormula.TabIndex = 10
        Me.lblFormula.Text = "Formula"
        Me.lblFormula.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(600, 24)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Formula Result (using field values, press Preview to see actual results)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'DataGrid2
        '
        Me.DataGrid2.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGrid2.CaptionVisible = False
        Me.DataGrid2.DataMember = ""
        Me.DataGrid2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid2.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid2.Location = New System.Drawing.Point(0, 20)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.ReadOnly = True
        Me.DataGrid2.Size = New System.Drawing.Size(316, 16)
        Me.DataGrid2.TabIndex = 12
        '
        'lblCmd
        '
        Me.lblCmd.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblCmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCmd.Location = New System.Drawing.Point(0, 36)
        Me.lblCmd.Name = "lblCmd"
        Me.lblCmd.Size = New System.Drawing.Size(316, 16)
        Me.lblCmd.TabIndex = 13
        Me.lblCmd.UseMnemonic = False
        '
        'PanelFormulaFunctions
        '
        Me.PanelFormulaFunctions.Controls.Add(Me.DataGrid2)
        Me.PanelFormulaFunctions.Controls.Add(Me.Label5)
        Me.PanelFormulaFunctions.Controls.Add(Me.lblCmd)
        Me.PanelFormulaFunctions.Controls.Add(Me.lblCmdHelp)
        Me.PanelFormulaFunctions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelFormulaFunctions.Location = New System.Drawing.Point(284, 0)
        Me.PanelFormulaFunctions.Name = "PanelFormulaFunctions"
        Me.PanelFormulaFunctions.Size = New System.Drawing.Size(316, 96)
        Me.PanelFormulaFunctions.TabIndex = 15
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(316, 20)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Functions and Operators"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblCmdHelp
        '
        Me.lblCmdHelp.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblCmdHelp.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblCmdHelp.Location = New System.Drawing.Point(0, 52)
        Me.lblCmdHelp.Multiline = True
        Me.lblCmdHelp.Name = "lblCmdHelp"
        Me.lblCmdHelp.ReadOnly = True
        Me.lblCmdHelp.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lblCmdHelp.Size = New System.Drawing.Size(316, 44)
        Me.lblCmdHelp.TabIndex = 13
        Me.lblCmdHelp.Text = ""
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Location = New System.Drawing.Point(3, 124)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(626, 3)
        Me.Splitter2.TabIndex = 17
        Me.Splitter2.TabStop = False
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(281, 20)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Fields and Field Values"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PanelFormulaFields
        '
        Me.PanelFormulaFields.Controls.Add(Me.FieldGrid)
        Me.PanelFormulaFields.Controls.Add(Me.Label4)
        Me.PanelFormulaFields.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelFormulaFields.Location = New System.Drawing.Point(0, 0)
        Me.PanelFormulaFields.Name = "PanelFormulaFields"
        Me.PanelFormulaFields.Size = New System.Drawing.Size(281, 96)
        Me.PanelFormulaFields.TabIndex = 19
        '
        'PanelFormulaFieldsAndFunctions
        '
        Me.PanelFormulaFieldsAndFunctions.Controls.Add(Me.PanelFormulaFunctions)
        Me.PanelFormulaFieldsAndFunctions.Controls.Add(Me.Splitter1)
        Me.PanelFormulaFieldsAndFunctions.Controls.Add(Me.PanelFormulaFields)
        Me.PanelFormulaFieldsAndFunctions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelFormulaFieldsAndFunctions.Location = New System.Drawing.Point(0, 44)
        Me.PanelFormulaFieldsAndFunctions.Name = "PanelFormulaFieldsAndFunctions"
        Me.PanelFormulaFieldsAndFunctions.Size = New System.Drawing.Size(600, 96)
        Me.PanelFormulaFieldsAndFunctions.TabIndex = 20
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(281, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 96)
        Me.Splitter1.TabIndex = 20
        Me.Splitter1.TabStop = False
        '
        'PanelFormula
        '
        Me.PanelFormula.Controls.Add(Me.PanelFormulaFieldsAndFunctions)
        Me.PanelFormula.Controls.Add(Me.txtResult)
        Me.PanelFormula.Controls.Add(Me.Label3)
        Me.PanelFormula.Location = New System.Drawing.Point(16, 120)
        Me.PanelFormula.Name = "PanelFormula"
        Me.PanelFormula.Size = New System.Drawing.Size(600, 140)
        Me.PanelFormula.TabIndex = 21
        '
        'PanelRegex
        '
        Me.PanelRegex.Controls.Add(Me.GroupBox2)
        Me.PanelRegex.Controls.Add(Me.GroupBox1)
        Me.PanelRegex.Location = New System.Drawing.Point(0, 268)
        Me.PanelRegex.Name = "PanelRegex"
        Me.PanelRegex.Size = New System.Drawing.Size(632, 136)
        Me.PanelRegex.TabIndex = 22
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.txtFieldNo)
        Me.GroupBox2.Controls.Add(Me.chkIgnoreCase)
        Me.GroupBox2.Controls.Add(Me.chkMultiline)
        Me.GroupBox2.Controls.Add(Me.chkSingleLine)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(624, 52)
        Me.GroupBox2.TabIndex = 13
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Regex Options"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(10, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 16)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Regex Field"
        '
        'txtFieldNo
        '
        Me.txtFieldNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFieldNo.Location = New System.Drawing.Point(104, 18)
        Me.txtFieldNo.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.txtFieldNo.Name = "txtFieldNo"
        Me.txtFieldNo.Size = New System.Drawing.Size(48, 20)
        Me.txtFieldNo.TabIndex = 13
        '
        'chkIgnoreCase
        '
        Me.chkIgnoreCase.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIgnoreCase.Location = New System.Drawing.Point(172, 20)
        Me.chkIgnoreCase.Name = "chkIgnoreCase"
        Me.chkIgnoreCase.Size = New System.Drawing.Size(100, 20)
        Me.chkIgnoreCase.TabIndex = 9
        Me.chkIgnoreCase.Text = "Ignore Case"
        '
        'chkMultiline
        '
        Me.chkMultiline.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMultiline.Location = New System.Drawing.Point(296, 20)
        Me.chkMultiline.Name = "chkMultiline"
        Me.chkMultiline.Size = New System.Drawing.Size(88, 20)
        Me.chkMultiline.TabIndex = 10
        Me.chkMultiline.Text = "Multi Line"
        '
        'chkSingleLine
        '
        Me.chkSingleLine.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSingleLine.Location = New System.Drawing.Point(412, 20)
        Me.chkSingleLine.Name = "chkSingleLine"
        Me.chkSingleLine.Size = New System.Drawing.Size(92, 20)
        Me.chkSingleLine.TabIndex = 11
        Me.chkSingleLine.Text = "Single Line"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtMatchString)
        Me.GroupBox1.Controls.Add(Me.txtRegexResults)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(4, 60)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(624, 136)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Regex Tester"
        '
        'txtMatchString
        '
        Me.txtMatchString.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMatchString.Location = New System.Drawing.Point(104, 20)
        Me.txtMatchString.Name = "txtMatchString"
        Me.txtMatchString.Size = New System.Drawing.Size(512, 20)
        Me.txtMatchString.TabIndex = 3
        Me.txtMatchString.Text = "Enter test string to match here"
        '
        'txtRegexResults
        '
        Me.txtRegexResults.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRegexResults.Location = New System.Drawing.Point(8, 68)
        Me.txtRegexResults.Multiline = True
        Me.txtRegexResults.Name = "txtRegexResults"
        Me.txtRegexResults.ReadOnly = True
        Me.txtRegexResults.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtRegexResults.Size = New System.Drawing.Size(608, 64)
        Me.txtRegexResults.TabIndex = 11
        Me.txtRegexResults.Text = ""
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(8, 52)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(548, 16)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Regex Result (using string to match as input,  press Preview to see actual results)"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 16)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "String to match"
        '
        'txtHelp
        '
        Me.txtHelp.BackColor = System.Drawing.SystemColors.Control
        Me.txtHelp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtHelp.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtHelp.Location = New System.Drawing.Point(3, 3)
        Me.txtHelp.Multiline = True
        Me.txtHelp.Name = "txtHelp"
        Me.txtHelp.ReadOnly = True
        Me.txtHelp.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtHelp.Size = New System.Drawing.Size(626, 44)
        Me.txtHelp.TabIndex = 35
        Me.txtHelp.Text = "Help Text goes here..."
        '
        'frmEditFormula
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 446)
        Me.Controls.Add(Me.PanelRegex)
        Me.Controls.Add(Me.PanelFormula)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.txtFormula)
        Me.Controls.Add(Me.lblFormula)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.txtHelp)
        Me.DockPadding.All = 3
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "frmEditFormula"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Formula Builder"
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelBottomFiller.ResumeLayout(False)
        CType(Me.Timer1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FieldGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelFormulaFunctions.ResumeLayout(False)
        Me.PanelFormulaFields.ResumeLayout(False)
        Me.PanelFormulaFieldsAndFunctions.ResumeLayout(False)
        Me.PanelFormula.ResumeLayout(False)
        Me.PanelRegex.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.txtFieldNo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
