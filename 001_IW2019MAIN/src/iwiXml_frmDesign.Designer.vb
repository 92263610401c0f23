Partial Class iwiXml_frmDesign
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
    Friend WithEvents ctlModel As iwiBase_ctlModel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Filetree As System.Windows.Forms.TreeView
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents cmdBuildModel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(iwiXml_frmDesign))
        Me.ctlModel = New iwiBase_ctlModel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.txtHelp = New System.Windows.Forms.TextBox
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Filetree = New System.Windows.Forms.TreeView
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.cmdBuildModel = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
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
        'Filetree
        '
        Me.Filetree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Filetree.HideSelection = False
        Me.Filetree.ImageIndex = -1
        Me.Filetree.Location = New System.Drawing.Point(3, 110)
        Me.Filetree.Name = "Filetree"
        Me.Filetree.SelectedImageIndex = -1
        Me.Filetree.Size = New System.Drawing.Size(530, 412)
        Me.Filetree.TabIndex = 5
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(3, 522)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(530, 16)
        Me.StatusBar1.TabIndex = 6
        '
        'cmdBuildModel
        '
        Me.cmdBuildModel.Location = New System.Drawing.Point(8, 8)
        Me.cmdBuildModel.Name = "cmdBuildModel"
        Me.cmdBuildModel.Size = New System.Drawing.Size(76, 28)
        Me.cmdBuildModel.TabIndex = 7
        Me.cmdBuildModel.Text = "Build Model"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmdBuildModel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(3, 50)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(530, 40)
        Me.Panel1.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(3, 90)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(530, 20)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "XML File Structure"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'iwiXml_frmDesign
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 541)
        Me.Controls.Add(Me.Filetree)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.txtHelp)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.ctlModel)
        Me.DockPadding.All = 3
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "iwiXml_frmDesign"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
