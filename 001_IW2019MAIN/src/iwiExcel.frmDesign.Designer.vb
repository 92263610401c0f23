<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class iwiExcel_frmDesign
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
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents txtHelp As System.Windows.Forms.TextBox
    Friend WithEvents ctlModel As IW2019MAIN.iwiBase_ctlModel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdBuild As System.Windows.Forms.Button
    Friend WithEvents txtExcelRange As System.Windows.Forms.ComboBox
    Friend WithEvents ctlFile As IW2019MAIN.iwiDelim_ctlFile
    Friend WithEvents txtFieldNameLine As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtFieldNameCase As System.Windows.Forms.ComboBox
    Friend WithEvents txtFieldNameChars As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(iwiExcel_frmDesign))
        Me.ctlModel = New IW2019MAIN.iwiBase_ctlModel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.txtHelp = New System.Windows.Forms.TextBox
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.txtFieldNameLine = New System.Windows.Forms.NumericUpDown
        Me.txtFieldNameCase = New System.Windows.Forms.ComboBox
        Me.txtFieldNameChars = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdBuild = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtExcelRange = New System.Windows.Forms.ComboBox
        Me.ctlFile = New IW2019MAIN.iwiDelim_ctlFile
        Me.Panel1.SuspendLayout()
        CType(Me.txtFieldNameLine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ctlModel
        '
        Me.ctlModel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ctlModel.Location = New System.Drawing.Point(539, 3)
        Me.ctlModel.Name = "ctlModel"
        Me.ctlModel.Size = New System.Drawing.Size(250, 535)
        Me.ctlModel.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(533, 3)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(6, 535)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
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
        Me.txtHelp.Size = New System.Drawing.Size(530, 44)
        Me.txtHelp.TabIndex = 3
        Me.txtHelp.Text = "Help Text goes here..."
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Location = New System.Drawing.Point(3, 47)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(530, 3)
        Me.Splitter2.TabIndex = 4
        Me.Splitter2.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtFieldNameLine)
        Me.Panel1.Controls.Add(Me.txtFieldNameCase)
        Me.Panel1.Controls.Add(Me.txtFieldNameChars)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.cmdBuild)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.txtExcelRange)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(3, 50)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(530, 70)
        Me.Panel1.TabIndex = 5
        '
        'txtFieldNameLine
        '
        Me.txtFieldNameLine.Location = New System.Drawing.Point(140, 40)
        Me.txtFieldNameLine.Maximum = New Decimal(New Integer() {1000000000, 0, 0, 0})
        Me.txtFieldNameLine.Name = "txtFieldNameLine"
        Me.txtFieldNameLine.Size = New System.Drawing.Size(44, 20)
        Me.txtFieldNameLine.TabIndex = 35
        Me.txtFieldNameLine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtFieldNameCase
        '
        Me.txtFieldNameCase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtFieldNameCase.Items.AddRange(New Object() {"keep case", "lower case", "UPPER CASE", "Proper Case"})
        Me.txtFieldNameCase.Location = New System.Drawing.Point(204, 40)
        Me.txtFieldNameCase.Name = "txtFieldNameCase"
        Me.txtFieldNameCase.Size = New System.Drawing.Size(92, 21)
        Me.txtFieldNameCase.TabIndex = 39
        '
        'txtFieldNameChars
        '
        Me.txtFieldNameChars.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtFieldNameChars.Items.AddRange(New Object() {"keep special chars", "remove special chars", "replace with underscore", "replace with space"})
        Me.txtFieldNameChars.Location = New System.Drawing.Point(296, 40)
        Me.txtFieldNameChars.Name = "txtFieldNameChars"
        Me.txtFieldNameChars.Size = New System.Drawing.Size(140, 21)
        Me.txtFieldNameChars.TabIndex = 38
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(136, 16)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Get field names from line"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(180, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(28, 16)
        Me.Label3.TabIndex = 37
        Me.Label3.Text = "and"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdBuild
        '
        Me.cmdBuild.Location = New System.Drawing.Point(440, 24)
        Me.cmdBuild.Name = "cmdBuild"
        Me.cmdBuild.Size = New System.Drawing.Size(84, 24)
        Me.cmdBuild.TabIndex = 28
        Me.cmdBuild.Text = "Build Model"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(132, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Sheet or Rangename"
        '
        'txtExcelRange
        '
        Me.txtExcelRange.Location = New System.Drawing.Point(140, 12)
        Me.txtExcelRange.Name = "txtExcelRange"
        Me.txtExcelRange.Size = New System.Drawing.Size(296, 21)
        Me.txtExcelRange.TabIndex = 0
        '
        'ctlFile
        '
        Me.ctlFile.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.ctlFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlFile.DockPadding.All = 1
        Me.ctlFile.Location = New System.Drawing.Point(3, 120)
        Me.ctlFile.Name = "ctlFile"
        Me.ctlFile.Size = New System.Drawing.Size(530, 418)
        Me.ctlFile.TabIndex = 6
        '
        'iwiExcel_frmDesign
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 541)
        Me.Controls.Add(Me.ctlFile)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.txtHelp)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.ctlModel)
        Me.DockPadding.All = 3
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "iwiExcel_frmDesign"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Excel Import Design"
        Me.Panel1.ResumeLayout(False)
        CType(Me.txtFieldNameLine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
