Partial Class iwiBase_ctlModel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lblProperties = New System.Windows.Forms.Label
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid
        Me.PaneltxtModelFrame = New System.Windows.Forms.Panel
        Me.txtModel = New System.Windows.Forms.TreeView
        Me.TabMarker = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.LabelImportDefinition = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.PanelBottomButtons = New System.Windows.Forms.Panel
        Me.PanelBottomButtonsRight = New System.Windows.Forms.Panel
        Me.btnPreview = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.PanelButtons = New System.Windows.Forms.Panel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelImportDefinition = New System.Windows.Forms.Panel
        Me.PaneltxtModelFrame.SuspendLayout()
        Me.TabMarker.SuspendLayout()
        Me.PanelBottomButtons.SuspendLayout()
        Me.PanelBottomButtonsRight.SuspendLayout()
        Me.PanelImportDefinition.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblProperties
        '
        Me.lblProperties.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProperties.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProperties.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProperties.Location = New System.Drawing.Point(0, 263)
        Me.lblProperties.Name = "lblProperties"
        Me.lblProperties.Size = New System.Drawing.Size(250, 20)
        Me.lblProperties.TabIndex = 10
        Me.lblProperties.Text = "Properties"
        Me.lblProperties.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.CommandsVisibleIfAvailable = True
        Me.PropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGrid1.LargeButtons = False
        Me.PropertyGrid1.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.PropertyGrid1.Location = New System.Drawing.Point(0, 283)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.PropertySort = System.Windows.Forms.PropertySort.Categorized
        Me.PropertyGrid1.Size = New System.Drawing.Size(250, 224)
        Me.PropertyGrid1.TabIndex = 15
        Me.PropertyGrid1.Text = "PropertyGrid1"
        Me.PropertyGrid1.ToolbarVisible = False
        Me.PropertyGrid1.ViewBackColor = System.Drawing.SystemColors.Window
        Me.PropertyGrid1.ViewForeColor = System.Drawing.SystemColors.WindowText
        '
        'PaneltxtModelFrame
        '
        Me.PaneltxtModelFrame.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PaneltxtModelFrame.Controls.Add(Me.txtModel)
        Me.PaneltxtModelFrame.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PaneltxtModelFrame.DockPadding.All = 1
        Me.PaneltxtModelFrame.Location = New System.Drawing.Point(0, 20)
        Me.PaneltxtModelFrame.Name = "PaneltxtModelFrame"
        Me.PaneltxtModelFrame.Size = New System.Drawing.Size(250, 189)
        Me.PaneltxtModelFrame.TabIndex = 2
        '
        'txtModel
        '
        Me.txtModel.AllowDrop = True
        Me.txtModel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtModel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtModel.HideSelection = False
        Me.txtModel.ImageIndex = -1
        Me.txtModel.Location = New System.Drawing.Point(1, 1)
        Me.txtModel.Name = "txtModel"
        Me.txtModel.SelectedImageIndex = -1
        Me.txtModel.ShowRootLines = False
        Me.txtModel.Size = New System.Drawing.Size(248, 187)
        Me.txtModel.TabIndex = 0
        '
        'TabMarker
        '
        Me.TabMarker.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.TabMarker.Controls.Add(Me.TabPage1)
        Me.TabMarker.Controls.Add(Me.TabPage2)
        Me.TabMarker.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TabMarker.Location = New System.Drawing.Point(0, 209)
        Me.TabMarker.Name = "TabMarker"
        Me.TabMarker.SelectedIndex = 0
        Me.TabMarker.Size = New System.Drawing.Size(250, 22)
        Me.TabMarker.TabIndex = 0
        Me.TabMarker.TabStop = False
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(242, 0)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Fields and Markers"
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(242, -4)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Grouped by Marker"
        '
        'LabelImportDefinition
        '
        Me.LabelImportDefinition.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelImportDefinition.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelImportDefinition.Location = New System.Drawing.Point(0, 0)
        Me.LabelImportDefinition.Name = "LabelImportDefinition"
        Me.LabelImportDefinition.Size = New System.Drawing.Size(250, 20)
        Me.LabelImportDefinition.TabIndex = 1
        Me.LabelImportDefinition.Text = "Import Definition"
        Me.LabelImportDefinition.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 260)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(250, 3)
        Me.Splitter1.TabIndex = 13
        Me.Splitter1.TabStop = False
        '
        'PanelBottomButtons
        '
        Me.PanelBottomButtons.Controls.Add(Me.PanelBottomButtonsRight)
        Me.PanelBottomButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBottomButtons.Location = New System.Drawing.Point(0, 507)
        Me.PanelBottomButtons.Name = "PanelBottomButtons"
        Me.PanelBottomButtons.Size = New System.Drawing.Size(250, 28)
        Me.PanelBottomButtons.TabIndex = 14
        '
        'PanelBottomButtonsRight
        '
        Me.PanelBottomButtonsRight.Controls.Add(Me.btnPreview)
        Me.PanelBottomButtonsRight.Controls.Add(Me.btnClose)
        Me.PanelBottomButtonsRight.Controls.Add(Me.btnHelp)
        Me.PanelBottomButtonsRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelBottomButtonsRight.Location = New System.Drawing.Point(0, 0)
        Me.PanelBottomButtonsRight.Name = "PanelBottomButtonsRight"
        Me.PanelBottomButtonsRight.Size = New System.Drawing.Size(250, 28)
        Me.PanelBottomButtonsRight.TabIndex = 3
        '
        'btnPreview
        '
        Me.btnPreview.Location = New System.Drawing.Point(0, 4)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(80, 24)
        Me.btnPreview.TabIndex = 0
        Me.btnPreview.TabStop = False
        Me.btnPreview.Text = "&Preview"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(172, 4)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(78, 24)
        Me.btnClose.TabIndex = 2
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Ok"
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(88, 4)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(76, 24)
        Me.btnHelp.TabIndex = 1
        Me.btnHelp.TabStop = False
        Me.btnHelp.Text = "&Help"
        '
        'PanelButtons
        '
        Me.PanelButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelButtons.Location = New System.Drawing.Point(0, 231)
        Me.PanelButtons.Name = "PanelButtons"
        Me.PanelButtons.Size = New System.Drawing.Size(250, 29)
        Me.PanelButtons.TabIndex = 15
        '
        'PanelImportDefinition
        '
        Me.PanelImportDefinition.Controls.Add(Me.PaneltxtModelFrame)
        Me.PanelImportDefinition.Controls.Add(Me.LabelImportDefinition)
        Me.PanelImportDefinition.Controls.Add(Me.TabMarker)
        Me.PanelImportDefinition.Controls.Add(Me.PanelButtons)
        Me.PanelImportDefinition.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelImportDefinition.Location = New System.Drawing.Point(0, 0)
        Me.PanelImportDefinition.Name = "PanelImportDefinition"
        Me.PanelImportDefinition.Size = New System.Drawing.Size(250, 260)
        Me.PanelImportDefinition.TabIndex = 16
        '
        'iwiBase_ctlModel
        '
        Me.Controls.Add(Me.PropertyGrid1)
        Me.Controls.Add(Me.lblProperties)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.PanelImportDefinition)
        Me.Controls.Add(Me.PanelBottomButtons)
        Me.Name = "iwiBase_ctlModel"
        Me.Size = New System.Drawing.Size(250, 535)
        Me.PaneltxtModelFrame.ResumeLayout(False)
        Me.TabMarker.ResumeLayout(False)
        Me.PanelBottomButtons.ResumeLayout(False)
        Me.PanelBottomButtonsRight.ResumeLayout(False)
        Me.PanelImportDefinition.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtModel As System.Windows.Forms.TreeView
    Private WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    Private WithEvents lblProperties As System.Windows.Forms.Label
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabMarker As System.Windows.Forms.TabControl
    Friend WithEvents PaneltxtModelFrame As System.Windows.Forms.Panel
    Friend WithEvents PanelBottomButtons As System.Windows.Forms.Panel
    Friend WithEvents PanelBottomButtonsRight As System.Windows.Forms.Panel
    Friend WithEvents PanelImportDefinition As System.Windows.Forms.Panel
    Private WithEvents LabelImportDefinition As System.Windows.Forms.Label
End Class
