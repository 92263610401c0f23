<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class iwiDelim_frmDesign
    Inherits System.Windows.Forms.Form

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents txtTextQual As System.Windows.Forms.ComboBox
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents txtDelimiter As System.Windows.Forms.ComboBox
    Friend WithEvents lblDelim_txtFileDelimiter_FR As System.Windows.Forms.Label
    Friend WithEvents lblDelim_txtFileDelimTextQual_FR As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents PanelRight As System.Windows.Forms.Panel
    Friend WithEvents txtHelp As System.Windows.Forms.TextBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents ctlModel As iwiBase_ctlModel
    Friend WithEvents ctlFile As iwiDelim_ctlFile
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFieldNameCase As System.Windows.Forms.ComboBox
    Friend WithEvents txtFieldNameChars As System.Windows.Forms.ComboBox
    Friend WithEvents txtFieldNameLine As System.Windows.Forms.NumericUpDown

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(iwiDelim_frmDesign))
        Me.txtTextQual = New System.Windows.Forms.ComboBox
        Me.cmdApply = New System.Windows.Forms.Button
        Me.txtDelimiter = New System.Windows.Forms.ComboBox
        Me.lblDelim_txtFileDelimiter_FR = New System.Windows.Forms.Label
        Me.lblDelim_txtFileDelimTextQual_FR = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.txtFieldNameLine = New System.Windows.Forms.NumericUpDown
        Me.txtFieldNameCase = New System.Windows.Forms.ComboBox
        Me.txtFieldNameChars = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.PanelRight = New System.Windows.Forms.Panel
        Me.ctlFile = New IW2019MAIN.iwiDelim_ctlFile
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.txtHelp = New System.Windows.Forms.TextBox
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.ctlModel = New IW2019MAIN.iwiBase_ctlModel
        Me.Panel3.SuspendLayout()
        CType(Me.txtFieldNameLine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtTextQual
        '
        Me.txtTextQual.BackColor = System.Drawing.SystemColors.Window
        Me.txtTextQual.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtTextQual.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTextQual.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTextQual.Items.AddRange(New Object() {"""", "'", "{NONE}", "Or enter own..."})
        Me.txtTextQual.Location = New System.Drawing.Point(344, 12)
        Me.txtTextQual.Name = "txtTextQual"
        Me.txtTextQual.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTextQual.Size = New System.Drawing.Size(92, 22)
        Me.txtTextQual.TabIndex = 25
        Me.txtTextQual.Text = """"
        '
        'cmdApply
        '
        Me.cmdApply.BackColor = System.Drawing.SystemColors.Control
        Me.cmdApply.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdApply.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdApply.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdApply.Location = New System.Drawing.Point(440, 20)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdApply.Size = New System.Drawing.Size(84, 25)
        Me.cmdApply.TabIndex = 27
        Me.cmdApply.Text = "Build Model"
        '
        'txtDelimiter
        '
        Me.txtDelimiter.BackColor = System.Drawing.SystemColors.Window
        Me.txtDelimiter.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtDelimiter.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDelimiter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDelimiter.Items.AddRange(New Object() {"{COMMA}", "{TAB}", "{SPACE}", "{SEMICOLON}", "{COLON}", "Or enter own..."})
        Me.txtDelimiter.Location = New System.Drawing.Point(116, 12)
        Me.txtDelimiter.Name = "txtDelimiter"
        Me.txtDelimiter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDelimiter.Size = New System.Drawing.Size(89, 22)
        Me.txtDelimiter.TabIndex = 24
        Me.txtDelimiter.Text = ","
        '
        'lblDelim_txtFileDelimiter_FR
        '
        Me.lblDelim_txtFileDelimiter_FR.BackColor = System.Drawing.Color.Transparent
        Me.lblDelim_txtFileDelimiter_FR.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDelim_txtFileDelimiter_FR.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDelim_txtFileDelimiter_FR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDelim_txtFileDelimiter_FR.Location = New System.Drawing.Point(32, 16)
        Me.lblDelim_txtFileDelimiter_FR.Name = "lblDelim_txtFileDelimiter_FR"
        Me.lblDelim_txtFileDelimiter_FR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDelim_txtFileDelimiter_FR.Size = New System.Drawing.Size(81, 17)
        Me.lblDelim_txtFileDelimiter_FR.TabIndex = 29
        Me.lblDelim_txtFileDelimiter_FR.Text = "Delimiter: "
        Me.lblDelim_txtFileDelimiter_FR.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDelim_txtFileDelimTextQual_FR
        '
        Me.lblDelim_txtFileDelimTextQual_FR.BackColor = System.Drawing.SystemColors.Control
        Me.lblDelim_txtFileDelimTextQual_FR.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDelim_txtFileDelimTextQual_FR.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDelim_txtFileDelimTextQual_FR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDelim_txtFileDelimTextQual_FR.Location = New System.Drawing.Point(224, 16)
        Me.lblDelim_txtFileDelimTextQual_FR.Name = "lblDelim_txtFileDelimTextQual_FR"
        Me.lblDelim_txtFileDelimTextQual_FR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDelim_txtFileDelimTextQual_FR.Size = New System.Drawing.Size(117, 17)
        Me.lblDelim_txtFileDelimTextQual_FR.TabIndex = 28
        Me.lblDelim_txtFileDelimTextQual_FR.Text = "Text Qualifier: "
        Me.lblDelim_txtFileDelimTextQual_FR.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.txtFieldNameLine)
        Me.Panel3.Controls.Add(Me.txtFieldNameCase)
        Me.Panel3.Controls.Add(Me.txtFieldNameChars)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.txtTextQual)
        Me.Panel3.Controls.Add(Me.lblDelim_txtFileDelimTextQual_FR)
        Me.Panel3.Controls.Add(Me.txtDelimiter)
        Me.Panel3.Controls.Add(Me.lblDelim_txtFileDelimiter_FR)
        Me.Panel3.Controls.Add(Me.cmdApply)
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 47)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(530, 65)
        Me.Panel3.TabIndex = 33
        '
        'txtFieldNameLine
        '
        Me.txtFieldNameLine.Location = New System.Drawing.Point(140, 40)
        Me.txtFieldNameLine.Maximum = New Decimal(New Integer() {1000000000, 0, 0, 0})
        Me.txtFieldNameLine.Name = "txtFieldNameLine"
        Me.txtFieldNameLine.Size = New System.Drawing.Size(44, 20)
        Me.txtFieldNameLine.TabIndex = 30
        Me.txtFieldNameLine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtFieldNameCase
        '
        Me.txtFieldNameCase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtFieldNameCase.Items.AddRange(New Object() {"keep case", "lower case", "UPPER CASE", "Proper Case"})
        Me.txtFieldNameCase.Location = New System.Drawing.Point(204, 40)
        Me.txtFieldNameCase.Name = "txtFieldNameCase"
        Me.txtFieldNameCase.Size = New System.Drawing.Size(92, 21)
        Me.txtFieldNameCase.TabIndex = 34
        '
        'txtFieldNameChars
        '
        Me.txtFieldNameChars.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtFieldNameChars.Items.AddRange(New Object() {"keep special chars", "remove special chars", "replace with underscore", "replace with space"})
        Me.txtFieldNameChars.Location = New System.Drawing.Point(296, 40)
        Me.txtFieldNameChars.Name = "txtFieldNameChars"
        Me.txtFieldNameChars.Size = New System.Drawing.Size(140, 21)
        Me.txtFieldNameChars.TabIndex = 33
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 16)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Get field names from line"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(180, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(28, 16)
        Me.Label2.TabIndex = 32
        Me.Label2.Text = "and"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PanelRight
        '
        Me.PanelRight.Controls.Add(Me.ctlFile)
        Me.PanelRight.Controls.Add(Me.Panel3)
        Me.PanelRight.Controls.Add(Me.Splitter2)
        Me.PanelRight.Controls.Add(Me.txtHelp)
        Me.PanelRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelRight.Location = New System.Drawing.Point(3, 3)
        Me.PanelRight.Name = "PanelRight"
        Me.PanelRight.Size = New System.Drawing.Size(530, 535)
        Me.PanelRight.TabIndex = 34
        '
        'ctlFile
        '
        Me.ctlFile.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.ctlFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlFile.DockPadding.All = 1
        Me.ctlFile.Location = New System.Drawing.Point(0, 112)
        Me.ctlFile.Name = "ctlFile"
        Me.ctlFile.Size = New System.Drawing.Size(530, 423)
        Me.ctlFile.TabIndex = 37
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Location = New System.Drawing.Point(0, 44)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(530, 3)
        Me.Splitter2.TabIndex = 36
        Me.Splitter2.TabStop = False
        '
        'txtHelp
        '
        Me.txtHelp.BackColor = System.Drawing.SystemColors.Control
        Me.txtHelp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtHelp.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtHelp.Location = New System.Drawing.Point(0, 0)
        Me.txtHelp.Multiline = True
        Me.txtHelp.Name = "txtHelp"
        Me.txtHelp.ReadOnly = True
        Me.txtHelp.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtHelp.Size = New System.Drawing.Size(530, 44)
        Me.txtHelp.TabIndex = 34
        Me.txtHelp.Text = "Help Text goes here..."
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(533, 3)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(6, 535)
        Me.Splitter1.TabIndex = 36
        Me.Splitter1.TabStop = False
        '
        'ctlModel
        '
        Me.ctlModel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ctlModel.Location = New System.Drawing.Point(539, 3)
        Me.ctlModel.Name = "ctlModel"
        Me.ctlModel.Size = New System.Drawing.Size(250, 535)
        Me.ctlModel.TabIndex = 37
        '
        'iwiDelim_frmDesign
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 541)
        Me.Controls.Add(Me.PanelRight)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.ctlModel)
        Me.DockPadding.All = 3
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "iwiDelim_frmDesign"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Delimited Import Design"
        Me.Panel3.ResumeLayout(False)
        CType(Me.txtFieldNameLine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelRight.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
