Partial Friend Class iwiBase_frmDesign
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents txtHelp As System.Windows.Forms.TextBox
    Friend WithEvents ctlModel As IW2019MAIN.iwiBase_ctlModel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(iwiBase_frmDesign))
        Me.ctlModel = New IW2019MAIN.iwiBase_ctlModel()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.txtHelp = New System.Windows.Forms.TextBox()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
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
        'iwiBase_frmDesign
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 541)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.txtHelp)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.ctlModel)
        Me.DockPadding.All = 3
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "iwiBase_frmDesign"
        Me.ResumeLayout(False)

    End Sub

End Class
