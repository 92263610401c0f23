Partial Class iwiHtml_frmDesign
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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

    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents PanelRight As System.Windows.Forms.Panel
    Friend WithEvents txtHelp As System.Windows.Forms.TextBox
    Friend WithEvents ctlModel As iwiBase_ctlModel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents txtStripTags As System.Windows.Forms.CheckBox
    Friend WithEvents cmdBuild As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ctlFile As iwiDelim_ctlFile
    Friend WithEvents PanelTables As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PanelBuildModel As System.Windows.Forms.Panel
    Friend WithEvents PanelTablePreview As System.Windows.Forms.Panel
    Friend WithEvents PanelTables_and_Preview As System.Windows.Forms.Panel
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents DataGridPreview As System.Windows.Forms.DataGrid
    Friend WithEvents txtFieldNameLine As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtFieldNameCase As System.Windows.Forms.ComboBox
    Friend WithEvents txtFieldNameChars As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(iwiHtml_frmDesign))
        Me.PanelBuildModel = New System.Windows.Forms.Panel
        Me.txtStripTags = New System.Windows.Forms.CheckBox
        Me.cmdBuild = New System.Windows.Forms.Button
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.Label1 = New System.Windows.Forms.Label
        Me.ctlModel = New iwiBase_ctlModel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.PanelRight = New System.Windows.Forms.Panel
        Me.ctlFile = New iwiDelim_ctlFile
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.PanelTables_and_Preview = New System.Windows.Forms.Panel
        Me.PanelTablePreview = New System.Windows.Forms.Panel
        Me.DataGridPreview = New System.Windows.Forms.DataGrid
        Me.Label2 = New System.Windows.Forms.Label
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.PanelTables = New System.Windows.Forms.Panel
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.txtHelp = New System.Windows.Forms.TextBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.txtFieldNameLine = New System.Windows.Forms.NumericUpDown
        Me.txtFieldNameCase = New System.Windows.Forms.ComboBox
        Me.txtFieldNameChars = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.PanelBuildModel.SuspendLayout()
        Me.PanelRight.SuspendLayout()
        Me.PanelTables_and_Preview.SuspendLayout()
        Me.PanelTablePreview.SuspendLayout()
        CType(Me.DataGridPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelTables.SuspendLayout()
        CType(Me.txtFieldNameLine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelBuildModel
        '
        Me.PanelBuildModel.Controls.Add(Me.txtFieldNameLine)
        Me.PanelBuildModel.Controls.Add(Me.txtFieldNameCase)
        Me.PanelBuildModel.Controls.Add(Me.txtFieldNameChars)
        Me.PanelBuildModel.Controls.Add(Me.Label3)
        Me.PanelBuildModel.Controls.Add(Me.Label4)
        Me.PanelBuildModel.Controls.Add(Me.txtStripTags)
        Me.PanelBuildModel.Controls.Add(Me.cmdBuild)
        Me.PanelBuildModel.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelBuildModel.Location = New System.Drawing.Point(0, 234)
        Me.PanelBuildModel.Name = "PanelBuildModel"
        Me.PanelBuildModel.Size = New System.Drawing.Size(530, 50)
        Me.PanelBuildModel.TabIndex = 10
        '
        'txtStripTags
        '
        Me.txtStripTags.Location = New System.Drawing.Point(4, 28)
        Me.txtStripTags.Name = "txtStripTags"
        Me.txtStripTags.Size = New System.Drawing.Size(188, 16)
        Me.txtStripTags.TabIndex = 28
        Me.txtStripTags.Text = "Preview with HTML tags stripped"
        '
        'cmdBuild
        '
        Me.cmdBuild.Location = New System.Drawing.Point(436, 4)
        Me.cmdBuild.Name = "cmdBuild"
        Me.cmdBuild.Size = New System.Drawing.Size(92, 20)
        Me.cmdBuild.TabIndex = 2
        Me.cmdBuild.Text = "Build Model"
        '
        'TreeView1
        '
        Me.TreeView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.ImageIndex = -1
        Me.TreeView1.Location = New System.Drawing.Point(0, 21)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = -1
        Me.TreeView1.Size = New System.Drawing.Size(252, 163)
        Me.TreeView1.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(252, 21)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Tables in HTML File"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ctlModel
        '
        Me.ctlModel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ctlModel.Location = New System.Drawing.Point(539, 3)
        Me.ctlModel.Name = "ctlModel"
        Me.ctlModel.Size = New System.Drawing.Size(250, 535)
        Me.ctlModel.TabIndex = 11
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(533, 3)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(6, 535)
        Me.Splitter1.TabIndex = 12
        Me.Splitter1.TabStop = False
        '
        'PanelRight
        '
        Me.PanelRight.Controls.Add(Me.ctlFile)
        Me.PanelRight.Controls.Add(Me.PanelBuildModel)
        Me.PanelRight.Controls.Add(Me.Splitter2)
        Me.PanelRight.Controls.Add(Me.PanelTables_and_Preview)
        Me.PanelRight.Controls.Add(Me.Splitter3)
        Me.PanelRight.Controls.Add(Me.txtHelp)
        Me.PanelRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelRight.Location = New System.Drawing.Point(3, 3)
        Me.PanelRight.Name = "PanelRight"
        Me.PanelRight.Size = New System.Drawing.Size(530, 535)
        Me.PanelRight.TabIndex = 13
        '
        'ctlFile
        '
        Me.ctlFile.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.ctlFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlFile.DockPadding.All = 1
        Me.ctlFile.Location = New System.Drawing.Point(0, 284)
        Me.ctlFile.Name = "ctlFile"
        Me.ctlFile.Size = New System.Drawing.Size(530, 251)
        Me.ctlFile.TabIndex = 14
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Location = New System.Drawing.Point(0, 231)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(530, 3)
        Me.Splitter2.TabIndex = 12
        Me.Splitter2.TabStop = False
        '
        'PanelTables_and_Preview
        '
        Me.PanelTables_and_Preview.Controls.Add(Me.PanelTablePreview)
        Me.PanelTables_and_Preview.Controls.Add(Me.Splitter4)
        Me.PanelTables_and_Preview.Controls.Add(Me.PanelTables)
        Me.PanelTables_and_Preview.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTables_and_Preview.Location = New System.Drawing.Point(0, 47)
        Me.PanelTables_and_Preview.Name = "PanelTables_and_Preview"
        Me.PanelTables_and_Preview.Size = New System.Drawing.Size(530, 184)
        Me.PanelTables_and_Preview.TabIndex = 17
        '
        'PanelTablePreview
        '
        Me.PanelTablePreview.Controls.Add(Me.DataGridPreview)
        Me.PanelTablePreview.Controls.Add(Me.Label2)
        Me.PanelTablePreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTablePreview.Location = New System.Drawing.Point(255, 0)
        Me.PanelTablePreview.Name = "PanelTablePreview"
        Me.PanelTablePreview.Size = New System.Drawing.Size(275, 184)
        Me.PanelTablePreview.TabIndex = 16
        '
        'DataGridPreview
        '
        Me.DataGridPreview.AllowSorting = False
        Me.DataGridPreview.BackColor = System.Drawing.Color.PowderBlue
        Me.DataGridPreview.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridPreview.CaptionVisible = False
        Me.DataGridPreview.DataMember = ""
        Me.DataGridPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridPreview.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGridPreview.Location = New System.Drawing.Point(0, 21)
        Me.DataGridPreview.Name = "DataGridPreview"
        Me.DataGridPreview.ParentRowsVisible = False
        Me.DataGridPreview.ReadOnly = True
        Me.DataGridPreview.RowHeadersVisible = False
        Me.DataGridPreview.RowHeaderWidth = 10
        Me.DataGridPreview.Size = New System.Drawing.Size(275, 163)
        Me.DataGridPreview.TabIndex = 10
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(275, 21)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Selected Table Preview"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Splitter4
        '
        Me.Splitter4.Location = New System.Drawing.Point(252, 0)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(3, 184)
        Me.Splitter4.TabIndex = 16
        Me.Splitter4.TabStop = False
        '
        'PanelTables
        '
        Me.PanelTables.Controls.Add(Me.TreeView1)
        Me.PanelTables.Controls.Add(Me.Label1)
        Me.PanelTables.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelTables.Location = New System.Drawing.Point(0, 0)
        Me.PanelTables.Name = "PanelTables"
        Me.PanelTables.Size = New System.Drawing.Size(252, 184)
        Me.PanelTables.TabIndex = 15
        '
        'Splitter3
        '
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter3.Location = New System.Drawing.Point(0, 44)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(530, 3)
        Me.Splitter3.TabIndex = 13
        Me.Splitter3.TabStop = False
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
        Me.txtHelp.TabIndex = 11
        Me.txtHelp.Text = "Help Text goes here..."
        '
        'txtFieldNameLine
        '
        Me.txtFieldNameLine.Location = New System.Drawing.Point(136, 4)
        Me.txtFieldNameLine.Maximum = New Decimal(New Integer() {1000000000, 0, 0, 0})
        Me.txtFieldNameLine.Name = "txtFieldNameLine"
        Me.txtFieldNameLine.Size = New System.Drawing.Size(44, 20)
        Me.txtFieldNameLine.TabIndex = 40
        Me.txtFieldNameLine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtFieldNameCase
        '
        Me.txtFieldNameCase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtFieldNameCase.Items.AddRange(New Object() {"keep case", "lower case", "UPPER CASE", "Proper Case"})
        Me.txtFieldNameCase.Location = New System.Drawing.Point(200, 4)
        Me.txtFieldNameCase.Name = "txtFieldNameCase"
        Me.txtFieldNameCase.Size = New System.Drawing.Size(92, 21)
        Me.txtFieldNameCase.TabIndex = 44
        '
        'txtFieldNameChars
        '
        Me.txtFieldNameChars.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtFieldNameChars.Items.AddRange(New Object() {"keep special chars", "remove special chars", "replace with underscore", "replace with space"})
        Me.txtFieldNameChars.Location = New System.Drawing.Point(292, 4)
        Me.txtFieldNameChars.Name = "txtFieldNameChars"
        Me.txtFieldNameChars.Size = New System.Drawing.Size(140, 21)
        Me.txtFieldNameChars.TabIndex = 43
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(4, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 16)
        Me.Label3.TabIndex = 41
        Me.Label3.Text = "Get field names from line"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(176, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(28, 16)
        Me.Label4.TabIndex = 42
        Me.Label4.Text = "and"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'iwiHtml_frmDesign
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 541)
        Me.Controls.Add(Me.PanelRight)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.ctlModel)
        Me.DockPadding.All = 3
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "iwiHtml_frmDesign"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "HTML Table Import Design"
        Me.PanelBuildModel.ResumeLayout(False)
        Me.PanelRight.ResumeLayout(False)
        Me.PanelTables_and_Preview.ResumeLayout(False)
        Me.PanelTablePreview.ResumeLayout(False)
        CType(Me.DataGridPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelTables.ResumeLayout(False)
        CType(Me.txtFieldNameLine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
