<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Friend Sub New()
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
    Friend WithEvents barHelp As System.Windows.Forms.Button
    Friend WithEvents barImport As System.Windows.Forms.Button
    Friend WithEvents barPreview As System.Windows.Forms.Button
    Friend WithEvents barModify As System.Windows.Forms.Button
    Friend WithEvents barSaveAs As System.Windows.Forms.Button
    Friend WithEvents barSave As System.Windows.Forms.Button
    Friend WithEvents barOpen As System.Windows.Forms.Button
    Friend WithEvents barNew As System.Windows.Forms.Button
    Friend WithEvents cmdViewSource As System.Windows.Forms.Button
    Friend WithEvents txtSourceFile As System.Windows.Forms.TextBox
    Friend WithEvents txtModelDescription As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowseSource As System.Windows.Forms.Button
    Friend WithEvents txtModelFile As System.Windows.Forms.ComboBox
    Friend WithEvents lblSourceFile As System.Windows.Forms.Label
    Friend WithEvents lblModelDescription As System.Windows.Forms.Label
    Friend WithEvents lblModelFile As System.Windows.Forms.Label
    Friend WithEvents cmdViewLog As System.Windows.Forms.Button
    Friend WithEvents txtLogFile As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowseLog As System.Windows.Forms.Button
    Friend WithEvents txtWhere As System.Windows.Forms.TextBox
    Friend WithEvents lblLogFile As System.Windows.Forms.Label
    Friend WithEvents lblWhere As System.Windows.Forms.Label
    Friend WithEvents _Line1_1 As System.Windows.Forms.Label
    Friend WithEvents _Line1_0 As System.Windows.Forms.Label
    Friend WithEvents cmdNewModel As System.Windows.Forms.MenuItem
    Friend WithEvents cmdOpenModel As System.Windows.Forms.MenuItem
    Friend WithEvents menuFile1 As System.Windows.Forms.MenuItem
    Friend WithEvents cmdModifyModel As System.Windows.Forms.MenuItem
    Friend WithEvents menuFile2 As System.Windows.Forms.MenuItem
    Friend WithEvents cmdSaveModel As System.Windows.Forms.MenuItem
    Friend WithEvents cmdSaveAsModel As System.Windows.Forms.MenuItem
    Friend WithEvents _mnuFileMRUItem_0 As System.Windows.Forms.MenuItem
    Friend WithEvents _mnuFileMRUItem_1 As System.Windows.Forms.MenuItem
    Friend WithEvents _mnuFileMRUItem_2 As System.Windows.Forms.MenuItem
    Friend WithEvents _mnuFileMRUItem_3 As System.Windows.Forms.MenuItem
    Friend WithEvents _mnuFileMRUItem_4 As System.Windows.Forms.MenuItem
    Friend WithEvents _mnuFileMRUItem_5 As System.Windows.Forms.MenuItem
    Friend WithEvents _mnuFileMRUItem_6 As System.Windows.Forms.MenuItem
    Friend WithEvents _mnuFileMRUItem_7 As System.Windows.Forms.MenuItem
    Friend WithEvents _mnuFileMRUItem_8 As System.Windows.Forms.MenuItem
    Friend WithEvents menuFile3 As System.Windows.Forms.MenuItem
    Friend WithEvents cmdExit As System.Windows.Forms.MenuItem
    Friend WithEvents menuFile As System.Windows.Forms.MenuItem
    Friend WithEvents cmdImport As System.Windows.Forms.MenuItem
    Friend WithEvents cmdPreview As System.Windows.Forms.MenuItem
    Friend WithEvents menuImportBar As System.Windows.Forms.MenuItem
    Friend WithEvents cmdViewLog1 As System.Windows.Forms.MenuItem
    Friend WithEvents cmdViewTable1 As System.Windows.Forms.MenuItem
    Friend WithEvents menuImport As System.Windows.Forms.MenuItem
    Friend WithEvents cmdHelp As System.Windows.Forms.MenuItem
    Friend WithEvents menuHelpBar0 As System.Windows.Forms.MenuItem
    Friend WithEvents cmdAbout As System.Windows.Forms.MenuItem
    Friend WithEvents menuHelp As System.Windows.Forms.MenuItem
    Friend MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents txtOutput As System.Windows.Forms.ComboBox
    Friend WithEvents lblOutput As System.Windows.Forms.Label
    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChangePassword As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRegister As System.Windows.Forms.MenuItem
    Friend WithEvents cmdWhereEdit As System.Windows.Forms.Button
    Friend WithEvents mnuPreferences As System.Windows.Forms.MenuItem
    Friend WithEvents cmdViewTable As System.Windows.Forms.Button
    Friend WithEvents barViewTable As System.Windows.Forms.Button
    Friend WithEvents chkIgnoreConvWarnings As System.Windows.Forms.CheckBox
    Friend WithEvents cmdAutomation As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents txtModelFile_Border As System.Windows.Forms.Label
    Friend WithEvents txtOutput_Border As System.Windows.Forms.Label
    Friend WithEvents txtAutomation As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.barHelp = New System.Windows.Forms.Button()
        Me.barImport = New System.Windows.Forms.Button()
        Me.barPreview = New System.Windows.Forms.Button()
        Me.barModify = New System.Windows.Forms.Button()
        Me.barSaveAs = New System.Windows.Forms.Button()
        Me.barSave = New System.Windows.Forms.Button()
        Me.barOpen = New System.Windows.Forms.Button()
        Me.barNew = New System.Windows.Forms.Button()
        Me.cmdViewSource = New System.Windows.Forms.Button()
        Me.cmdBrowseSource = New System.Windows.Forms.Button()
        Me.cmdViewLog = New System.Windows.Forms.Button()
        Me.cmdBrowseLog = New System.Windows.Forms.Button()
        Me.cmdWhereEdit = New System.Windows.Forms.Button()
        Me.cmdViewTable = New System.Windows.Forms.Button()
        Me.barViewTable = New System.Windows.Forms.Button()
        Me.cmdAutomation = New System.Windows.Forms.Button()
        Me.txtAutomation = New System.Windows.Forms.TextBox()
        Me.chkIgnoreConvWarnings = New System.Windows.Forms.CheckBox()
        Me.txtSourceFile = New System.Windows.Forms.TextBox()
        Me.txtModelDescription = New System.Windows.Forms.TextBox()
        Me.txtModelFile = New System.Windows.Forms.ComboBox()
        Me.lblSourceFile = New System.Windows.Forms.Label()
        Me.lblModelDescription = New System.Windows.Forms.Label()
        Me.lblModelFile = New System.Windows.Forms.Label()
        Me.txtLogFile = New System.Windows.Forms.TextBox()
        Me.txtWhere = New System.Windows.Forms.TextBox()
        Me.lblLogFile = New System.Windows.Forms.Label()
        Me.lblWhere = New System.Windows.Forms.Label()
        Me._Line1_1 = New System.Windows.Forms.Label()
        Me._Line1_0 = New System.Windows.Forms.Label()
        Me._mnuFileMRUItem_0 = New System.Windows.Forms.MenuItem()
        Me._mnuFileMRUItem_1 = New System.Windows.Forms.MenuItem()
        Me._mnuFileMRUItem_2 = New System.Windows.Forms.MenuItem()
        Me._mnuFileMRUItem_3 = New System.Windows.Forms.MenuItem()
        Me._mnuFileMRUItem_4 = New System.Windows.Forms.MenuItem()
        Me._mnuFileMRUItem_5 = New System.Windows.Forms.MenuItem()
        Me._mnuFileMRUItem_6 = New System.Windows.Forms.MenuItem()
        Me._mnuFileMRUItem_7 = New System.Windows.Forms.MenuItem()
        Me._mnuFileMRUItem_8 = New System.Windows.Forms.MenuItem()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.menuFile = New System.Windows.Forms.MenuItem()
        Me.cmdNewModel = New System.Windows.Forms.MenuItem()
        Me.cmdOpenModel = New System.Windows.Forms.MenuItem()
        Me.menuFile1 = New System.Windows.Forms.MenuItem()
        Me.cmdModifyModel = New System.Windows.Forms.MenuItem()
        Me.menuFile2 = New System.Windows.Forms.MenuItem()
        Me.cmdSaveModel = New System.Windows.Forms.MenuItem()
        Me.cmdSaveAsModel = New System.Windows.Forms.MenuItem()
        Me.menuFile3 = New System.Windows.Forms.MenuItem()
        Me.cmdExit = New System.Windows.Forms.MenuItem()
        Me.menuImport = New System.Windows.Forms.MenuItem()
        Me.cmdImport = New System.Windows.Forms.MenuItem()
        Me.cmdPreview = New System.Windows.Forms.MenuItem()
        Me.menuImportBar = New System.Windows.Forms.MenuItem()
        Me.cmdViewLog1 = New System.Windows.Forms.MenuItem()
        Me.cmdViewTable1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.mnuChangePassword = New System.Windows.Forms.MenuItem()
        Me.mnuRegister = New System.Windows.Forms.MenuItem()
        Me.mnuPreferences = New System.Windows.Forms.MenuItem()
        Me.menuHelp = New System.Windows.Forms.MenuItem()
        Me.cmdHelp = New System.Windows.Forms.MenuItem()
        Me.menuHelpBar0 = New System.Windows.Forms.MenuItem()
        Me.cmdAbout = New System.Windows.Forms.MenuItem()
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid()
        Me.lblOutput = New System.Windows.Forms.Label()
        Me.txtOutput = New System.Windows.Forms.ComboBox()
        Me.PanelButtons = New System.Windows.Forms.Panel()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.txtModelFile_Border = New System.Windows.Forms.Label()
        Me.txtOutput_Border = New System.Windows.Forms.Label()
        Me.PanelButtons.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'barHelp
        '
        Me.barHelp.BackColor = System.Drawing.SystemColors.Control
        Me.barHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.barHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.barHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.barHelp.Image = CType(resources.GetObject("barHelp.Image"), System.Drawing.Image)
        Me.barHelp.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.barHelp.Location = New System.Drawing.Point(564, 4)
        Me.barHelp.Name = "barHelp"
        Me.barHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.barHelp.Size = New System.Drawing.Size(70, 60)
        Me.barHelp.TabIndex = 0
        Me.barHelp.TabStop = False
        Me.barHelp.Text = "Help"
        Me.barHelp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.barHelp, "Display help")
        Me.barHelp.UseVisualStyleBackColor = False
        '
        'barImport
        '
        Me.barImport.BackColor = System.Drawing.SystemColors.Control
        Me.barImport.Cursor = System.Windows.Forms.Cursors.Default
        Me.barImport.Enabled = False
        Me.barImport.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.barImport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.barImport.Image = CType(resources.GetObject("barImport.Image"), System.Drawing.Image)
        Me.barImport.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.barImport.Location = New System.Drawing.Point(424, 4)
        Me.barImport.Name = "barImport"
        Me.barImport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.barImport.Size = New System.Drawing.Size(70, 60)
        Me.barImport.TabIndex = 40
        Me.barImport.TabStop = False
        Me.barImport.Text = "Import"
        Me.barImport.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.barImport, "Import to database/spreadsheet/file")
        Me.barImport.UseVisualStyleBackColor = False
        '
        'barPreview
        '
        Me.barPreview.BackColor = System.Drawing.SystemColors.Control
        Me.barPreview.Cursor = System.Windows.Forms.Cursors.Default
        Me.barPreview.Enabled = False
        Me.barPreview.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.barPreview.ForeColor = System.Drawing.SystemColors.ControlText
        Me.barPreview.Image = CType(resources.GetObject("barPreview.Image"), System.Drawing.Image)
        Me.barPreview.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.barPreview.Location = New System.Drawing.Point(354, 4)
        Me.barPreview.Name = "barPreview"
        Me.barPreview.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.barPreview.Size = New System.Drawing.Size(70, 60)
        Me.barPreview.TabIndex = 39
        Me.barPreview.TabStop = False
        Me.barPreview.Text = "Preview"
        Me.barPreview.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.barPreview, "Preview import results without importing to the output table")
        Me.barPreview.UseVisualStyleBackColor = False
        '
        'barModify
        '
        Me.barModify.BackColor = System.Drawing.SystemColors.Control
        Me.barModify.Cursor = System.Windows.Forms.Cursors.Default
        Me.barModify.Enabled = False
        Me.barModify.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.barModify.ForeColor = System.Drawing.SystemColors.ControlText
        Me.barModify.Image = CType(resources.GetObject("barModify.Image"), System.Drawing.Image)
        Me.barModify.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.barModify.Location = New System.Drawing.Point(284, 4)
        Me.barModify.Name = "barModify"
        Me.barModify.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.barModify.Size = New System.Drawing.Size(70, 60)
        Me.barModify.TabIndex = 37
        Me.barModify.TabStop = False
        Me.barModify.Text = "Modify"
        Me.barModify.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.barModify, "Modify import model")
        Me.barModify.UseVisualStyleBackColor = False
        '
        'barSaveAs
        '
        Me.barSaveAs.BackColor = System.Drawing.SystemColors.Control
        Me.barSaveAs.Cursor = System.Windows.Forms.Cursors.Default
        Me.barSaveAs.Enabled = False
        Me.barSaveAs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.barSaveAs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.barSaveAs.Image = CType(resources.GetObject("barSaveAs.Image"), System.Drawing.Image)
        Me.barSaveAs.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.barSaveAs.Location = New System.Drawing.Point(214, 4)
        Me.barSaveAs.Name = "barSaveAs"
        Me.barSaveAs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.barSaveAs.Size = New System.Drawing.Size(70, 60)
        Me.barSaveAs.TabIndex = 38
        Me.barSaveAs.TabStop = False
        Me.barSaveAs.Text = "Save As"
        Me.barSaveAs.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.barSaveAs, "Save import model with new filename")
        Me.barSaveAs.UseVisualStyleBackColor = False
        '
        'barSave
        '
        Me.barSave.BackColor = System.Drawing.SystemColors.Control
        Me.barSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.barSave.Enabled = False
        Me.barSave.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.barSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.barSave.Image = CType(resources.GetObject("barSave.Image"), System.Drawing.Image)
        Me.barSave.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.barSave.Location = New System.Drawing.Point(144, 4)
        Me.barSave.Name = "barSave"
        Me.barSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.barSave.Size = New System.Drawing.Size(70, 60)
        Me.barSave.TabIndex = 42
        Me.barSave.TabStop = False
        Me.barSave.Text = "Save"
        Me.barSave.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.barSave, "Save import model")
        Me.barSave.UseVisualStyleBackColor = False
        '
        'barOpen
        '
        Me.barOpen.BackColor = System.Drawing.SystemColors.Control
        Me.barOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.barOpen.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.barOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.barOpen.Image = CType(resources.GetObject("barOpen.Image"), System.Drawing.Image)
        Me.barOpen.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.barOpen.Location = New System.Drawing.Point(74, 4)
        Me.barOpen.Name = "barOpen"
        Me.barOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.barOpen.Size = New System.Drawing.Size(70, 60)
        Me.barOpen.TabIndex = 36
        Me.barOpen.TabStop = False
        Me.barOpen.Text = "Open"
        Me.barOpen.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.barOpen, "Open an existing import model")
        Me.barOpen.UseVisualStyleBackColor = False
        '
        'barNew
        '
        Me.barNew.BackColor = System.Drawing.SystemColors.Control
        Me.barNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.barNew.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.barNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.barNew.Image = CType(resources.GetObject("barNew.Image"), System.Drawing.Image)
        Me.barNew.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.barNew.Location = New System.Drawing.Point(4, 4)
        Me.barNew.Name = "barNew"
        Me.barNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.barNew.Size = New System.Drawing.Size(70, 60)
        Me.barNew.TabIndex = 35
        Me.barNew.TabStop = False
        Me.barNew.Text = "New"
        Me.barNew.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.barNew, "Create a new import model")
        Me.barNew.UseVisualStyleBackColor = False
        '
        'cmdViewSource
        '
        Me.cmdViewSource.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdViewSource.BackColor = System.Drawing.SystemColors.Control
        Me.cmdViewSource.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdViewSource.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdViewSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdViewSource.Image = CType(resources.GetObject("cmdViewSource.Image"), System.Drawing.Image)
        Me.cmdViewSource.Location = New System.Drawing.Point(300, 137)
        Me.cmdViewSource.Name = "cmdViewSource"
        Me.cmdViewSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdViewSource.Size = New System.Drawing.Size(22, 20)
        Me.cmdViewSource.TabIndex = 25
        Me.cmdViewSource.TabStop = False
        Me.cmdViewSource.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdViewSource, "View file")
        Me.cmdViewSource.UseVisualStyleBackColor = False
        '
        'cmdBrowseSource
        '
        Me.cmdBrowseSource.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowseSource.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowseSource.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowseSource.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowseSource.Location = New System.Drawing.Point(300, 111)
        Me.cmdBrowseSource.Name = "cmdBrowseSource"
        Me.cmdBrowseSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowseSource.Size = New System.Drawing.Size(22, 20)
        Me.cmdBrowseSource.TabIndex = 26
        Me.cmdBrowseSource.TabStop = False
        Me.cmdBrowseSource.Text = "..."
        Me.ToolTip1.SetToolTip(Me.cmdBrowseSource, "Browse files")
        Me.cmdBrowseSource.UseVisualStyleBackColor = False
        '
        'cmdViewLog
        '
        Me.cmdViewLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdViewLog.BackColor = System.Drawing.SystemColors.Control
        Me.cmdViewLog.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdViewLog.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdViewLog.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdViewLog.Image = CType(resources.GetObject("cmdViewLog.Image"), System.Drawing.Image)
        Me.cmdViewLog.Location = New System.Drawing.Point(300, 183)
        Me.cmdViewLog.Name = "cmdViewLog"
        Me.cmdViewLog.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdViewLog.Size = New System.Drawing.Size(22, 20)
        Me.cmdViewLog.TabIndex = 45
        Me.cmdViewLog.TabStop = False
        Me.cmdViewLog.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdViewLog, "View file")
        Me.cmdViewLog.UseVisualStyleBackColor = False
        '
        'cmdBrowseLog
        '
        Me.cmdBrowseLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowseLog.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowseLog.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowseLog.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseLog.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowseLog.Location = New System.Drawing.Point(277, 183)
        Me.cmdBrowseLog.Name = "cmdBrowseLog"
        Me.cmdBrowseLog.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowseLog.Size = New System.Drawing.Size(23, 20)
        Me.cmdBrowseLog.TabIndex = 44
        Me.cmdBrowseLog.TabStop = False
        Me.cmdBrowseLog.Text = "..."
        Me.ToolTip1.SetToolTip(Me.cmdBrowseLog, "Browse files")
        Me.cmdBrowseLog.UseVisualStyleBackColor = False
        '
        'cmdWhereEdit
        '
        Me.cmdWhereEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdWhereEdit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdWhereEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdWhereEdit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdWhereEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdWhereEdit.Location = New System.Drawing.Point(300, 219)
        Me.cmdWhereEdit.Name = "cmdWhereEdit"
        Me.cmdWhereEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdWhereEdit.Size = New System.Drawing.Size(23, 20)
        Me.cmdWhereEdit.TabIndex = 48
        Me.cmdWhereEdit.TabStop = False
        Me.cmdWhereEdit.Text = "..."
        Me.ToolTip1.SetToolTip(Me.cmdWhereEdit, "Edit Filter")
        Me.cmdWhereEdit.UseVisualStyleBackColor = False
        '
        'cmdViewTable
        '
        Me.cmdViewTable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdViewTable.Image = CType(resources.GetObject("cmdViewTable.Image"), System.Drawing.Image)
        Me.cmdViewTable.Location = New System.Drawing.Point(281, 4)
        Me.cmdViewTable.Name = "cmdViewTable"
        Me.cmdViewTable.Size = New System.Drawing.Size(24, 21)
        Me.cmdViewTable.TabIndex = 1
        Me.cmdViewTable.TabStop = False
        Me.ToolTip1.SetToolTip(Me.cmdViewTable, "View Output Table")
        '
        'barViewTable
        '
        Me.barViewTable.BackColor = System.Drawing.SystemColors.Control
        Me.barViewTable.Cursor = System.Windows.Forms.Cursors.Default
        Me.barViewTable.Enabled = False
        Me.barViewTable.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.barViewTable.ForeColor = System.Drawing.SystemColors.ControlText
        Me.barViewTable.Image = CType(resources.GetObject("barViewTable.Image"), System.Drawing.Image)
        Me.barViewTable.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.barViewTable.Location = New System.Drawing.Point(494, 4)
        Me.barViewTable.Name = "barViewTable"
        Me.barViewTable.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.barViewTable.Size = New System.Drawing.Size(70, 60)
        Me.barViewTable.TabIndex = 43
        Me.barViewTable.TabStop = False
        Me.barViewTable.Text = "Table"
        Me.barViewTable.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.barViewTable, "View output table")
        Me.barViewTable.UseVisualStyleBackColor = False
        '
        'cmdAutomation
        '
        Me.cmdAutomation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAutomation.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAutomation.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAutomation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAutomation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAutomation.Location = New System.Drawing.Point(299, 275)
        Me.cmdAutomation.Name = "cmdAutomation"
        Me.cmdAutomation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAutomation.Size = New System.Drawing.Size(23, 20)
        Me.cmdAutomation.TabIndex = 51
        Me.cmdAutomation.TabStop = False
        Me.cmdAutomation.Text = "..."
        Me.ToolTip1.SetToolTip(Me.cmdAutomation, "Edit Filter")
        Me.cmdAutomation.UseVisualStyleBackColor = False
        '
        'txtAutomation
        '
        Me.txtAutomation.AcceptsReturn = True
        Me.txtAutomation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAutomation.BackColor = System.Drawing.SystemColors.Control
        Me.txtAutomation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAutomation.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAutomation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAutomation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAutomation.Location = New System.Drawing.Point(6, 275)
        Me.txtAutomation.MaxLength = 0
        Me.txtAutomation.Multiline = True
        Me.txtAutomation.Name = "txtAutomation"
        Me.txtAutomation.ReadOnly = True
        Me.txtAutomation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAutomation.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAutomation.Size = New System.Drawing.Size(294, 56)
        Me.txtAutomation.TabIndex = 52
        Me.txtAutomation.Text = "Automation off"
        '
        'chkIgnoreConvWarnings
        '
        Me.chkIgnoreConvWarnings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkIgnoreConvWarnings.Location = New System.Drawing.Point(6, 243)
        Me.chkIgnoreConvWarnings.Name = "chkIgnoreConvWarnings"
        Me.chkIgnoreConvWarnings.Size = New System.Drawing.Size(232, 24)
        Me.chkIgnoreConvWarnings.TabIndex = 49
        Me.chkIgnoreConvWarnings.Text = "Ignore Type Conversion Warnings"
        '
        'txtSourceFile
        '
        Me.txtSourceFile.AcceptsReturn = True
        Me.txtSourceFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSourceFile.BackColor = System.Drawing.SystemColors.Window
        Me.txtSourceFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSourceFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSourceFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSourceFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSourceFile.Location = New System.Drawing.Point(6, 111)
        Me.txtSourceFile.MaxLength = 0
        Me.txtSourceFile.Multiline = True
        Me.txtSourceFile.Name = "txtSourceFile"
        Me.txtSourceFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSourceFile.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSourceFile.Size = New System.Drawing.Size(294, 56)
        Me.txtSourceFile.TabIndex = 2
        '
        'txtModelDescription
        '
        Me.txtModelDescription.AcceptsReturn = True
        Me.txtModelDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtModelDescription.BackColor = System.Drawing.SystemColors.Window
        Me.txtModelDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtModelDescription.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtModelDescription.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtModelDescription.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtModelDescription.Location = New System.Drawing.Point(6, 60)
        Me.txtModelDescription.MaxLength = 0
        Me.txtModelDescription.Multiline = True
        Me.txtModelDescription.Name = "txtModelDescription"
        Me.txtModelDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtModelDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtModelDescription.Size = New System.Drawing.Size(316, 36)
        Me.txtModelDescription.TabIndex = 1
        '
        'txtModelFile
        '
        Me.txtModelFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtModelFile.BackColor = System.Drawing.SystemColors.Window
        Me.txtModelFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtModelFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtModelFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtModelFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtModelFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtModelFile.Location = New System.Drawing.Point(7, 20)
        Me.txtModelFile.Name = "txtModelFile"
        Me.txtModelFile.Size = New System.Drawing.Size(314, 22)
        Me.txtModelFile.TabIndex = 0
        '
        'lblSourceFile
        '
        Me.lblSourceFile.BackColor = System.Drawing.SystemColors.Control
        Me.lblSourceFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSourceFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSourceFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSourceFile.Location = New System.Drawing.Point(6, 99)
        Me.lblSourceFile.Name = "lblSourceFile"
        Me.lblSourceFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSourceFile.Size = New System.Drawing.Size(101, 12)
        Me.lblSourceFile.TabIndex = 29
        Me.lblSourceFile.Text = "Source File(s):"
        Me.lblSourceFile.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblModelDescription
        '
        Me.lblModelDescription.BackColor = System.Drawing.SystemColors.Control
        Me.lblModelDescription.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblModelDescription.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModelDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblModelDescription.Location = New System.Drawing.Point(6, 43)
        Me.lblModelDescription.Name = "lblModelDescription"
        Me.lblModelDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblModelDescription.Size = New System.Drawing.Size(101, 16)
        Me.lblModelDescription.TabIndex = 28
        Me.lblModelDescription.Text = "Model Description:"
        Me.lblModelDescription.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblModelFile
        '
        Me.lblModelFile.BackColor = System.Drawing.SystemColors.Control
        Me.lblModelFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblModelFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModelFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblModelFile.Location = New System.Drawing.Point(6, 3)
        Me.lblModelFile.Name = "lblModelFile"
        Me.lblModelFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblModelFile.Size = New System.Drawing.Size(101, 17)
        Me.lblModelFile.TabIndex = 27
        Me.lblModelFile.Text = "Model File:"
        Me.lblModelFile.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtLogFile
        '
        Me.txtLogFile.AcceptsReturn = True
        Me.txtLogFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLogFile.BackColor = System.Drawing.SystemColors.Window
        Me.txtLogFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLogFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLogFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLogFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLogFile.Location = New System.Drawing.Point(6, 183)
        Me.txtLogFile.MaxLength = 0
        Me.txtLogFile.Name = "txtLogFile"
        Me.txtLogFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLogFile.Size = New System.Drawing.Size(269, 20)
        Me.txtLogFile.TabIndex = 3
        '
        'txtWhere
        '
        Me.txtWhere.AcceptsReturn = True
        Me.txtWhere.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWhere.BackColor = System.Drawing.SystemColors.Window
        Me.txtWhere.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWhere.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWhere.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWhere.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWhere.Location = New System.Drawing.Point(6, 219)
        Me.txtWhere.MaxLength = 0
        Me.txtWhere.Name = "txtWhere"
        Me.txtWhere.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWhere.Size = New System.Drawing.Size(294, 20)
        Me.txtWhere.TabIndex = 4
        '
        'lblLogFile
        '
        Me.lblLogFile.BackColor = System.Drawing.Color.Transparent
        Me.lblLogFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLogFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLogFile.Location = New System.Drawing.Point(6, 167)
        Me.lblLogFile.Name = "lblLogFile"
        Me.lblLogFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLogFile.Size = New System.Drawing.Size(101, 16)
        Me.lblLogFile.TabIndex = 46
        Me.lblLogFile.Text = "Log File:"
        Me.lblLogFile.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblWhere
        '
        Me.lblWhere.BackColor = System.Drawing.SystemColors.Control
        Me.lblWhere.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWhere.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWhere.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWhere.Location = New System.Drawing.Point(6, 203)
        Me.lblWhere.Name = "lblWhere"
        Me.lblWhere.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWhere.Size = New System.Drawing.Size(104, 16)
        Me.lblWhere.TabIndex = 23
        Me.lblWhere.Text = "Where Condition:"
        Me.lblWhere.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        '_Line1_1
        '
        Me._Line1_1.BackColor = System.Drawing.SystemColors.Window
        Me._Line1_1.Location = New System.Drawing.Point(0, 1)
        Me._Line1_1.Name = "_Line1_1"
        Me._Line1_1.Size = New System.Drawing.Size(3211, 1)
        Me._Line1_1.TabIndex = 49
        '
        '_Line1_0
        '
        Me._Line1_0.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me._Line1_0.Location = New System.Drawing.Point(0, 0)
        Me._Line1_0.Name = "_Line1_0"
        Me._Line1_0.Size = New System.Drawing.Size(3211, 1)
        Me._Line1_0.TabIndex = 50
        '
        '_mnuFileMRUItem_0
        '
        Me._mnuFileMRUItem_0.Index = 7
        Me._mnuFileMRUItem_0.Text = "-"
        '
        '_mnuFileMRUItem_1
        '
        Me._mnuFileMRUItem_1.Index = 8
        Me._mnuFileMRUItem_1.Text = ""
        '
        '_mnuFileMRUItem_2
        '
        Me._mnuFileMRUItem_2.Index = 9
        Me._mnuFileMRUItem_2.Text = ""
        '
        '_mnuFileMRUItem_3
        '
        Me._mnuFileMRUItem_3.Index = 10
        Me._mnuFileMRUItem_3.Text = ""
        '
        '_mnuFileMRUItem_4
        '
        Me._mnuFileMRUItem_4.Index = 11
        Me._mnuFileMRUItem_4.Text = ""
        '
        '_mnuFileMRUItem_5
        '
        Me._mnuFileMRUItem_5.Index = 12
        Me._mnuFileMRUItem_5.Text = ""
        '
        '_mnuFileMRUItem_6
        '
        Me._mnuFileMRUItem_6.Index = 13
        Me._mnuFileMRUItem_6.Text = ""
        '
        '_mnuFileMRUItem_7
        '
        Me._mnuFileMRUItem_7.Index = 14
        Me._mnuFileMRUItem_7.Text = ""
        '
        '_mnuFileMRUItem_8
        '
        Me._mnuFileMRUItem_8.Index = 15
        Me._mnuFileMRUItem_8.Text = ""
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuFile, Me.menuImport, Me.MenuItem2, Me.menuHelp})
        '
        'menuFile
        '
        Me.menuFile.Index = 0
        Me.menuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmdNewModel, Me.cmdOpenModel, Me.menuFile1, Me.cmdModifyModel, Me.menuFile2, Me.cmdSaveModel, Me.cmdSaveAsModel, Me._mnuFileMRUItem_0, Me._mnuFileMRUItem_1, Me._mnuFileMRUItem_2, Me._mnuFileMRUItem_3, Me._mnuFileMRUItem_4, Me._mnuFileMRUItem_5, Me._mnuFileMRUItem_6, Me._mnuFileMRUItem_7, Me._mnuFileMRUItem_8, Me.menuFile3, Me.cmdExit})
        Me.menuFile.Text = "&File"
        '
        'cmdNewModel
        '
        Me.cmdNewModel.Index = 0
        Me.cmdNewModel.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.cmdNewModel.Text = "&New"
        '
        'cmdOpenModel
        '
        Me.cmdOpenModel.Index = 1
        Me.cmdOpenModel.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.cmdOpenModel.Text = "&Open"
        '
        'menuFile1
        '
        Me.menuFile1.Index = 2
        Me.menuFile1.Text = "-"
        '
        'cmdModifyModel
        '
        Me.cmdModifyModel.Index = 3
        Me.cmdModifyModel.Shortcut = System.Windows.Forms.Shortcut.CtrlM
        Me.cmdModifyModel.Text = "&Modify"
        '
        'menuFile2
        '
        Me.menuFile2.Index = 4
        Me.menuFile2.Text = "-"
        '
        'cmdSaveModel
        '
        Me.cmdSaveModel.Index = 5
        Me.cmdSaveModel.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.cmdSaveModel.Text = "&Save"
        '
        'cmdSaveAsModel
        '
        Me.cmdSaveAsModel.Index = 6
        Me.cmdSaveAsModel.Text = "Save &As"
        '
        'menuFile3
        '
        Me.menuFile3.Index = 16
        Me.menuFile3.Text = "-"
        '
        'cmdExit
        '
        Me.cmdExit.Index = 17
        Me.cmdExit.Text = "E&xit"
        '
        'menuImport
        '
        Me.menuImport.Index = 1
        Me.menuImport.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmdImport, Me.cmdPreview, Me.menuImportBar, Me.cmdViewLog1, Me.cmdViewTable1})
        Me.menuImport.Text = "&Import"
        '
        'cmdImport
        '
        Me.cmdImport.Index = 0
        Me.cmdImport.Shortcut = System.Windows.Forms.Shortcut.CtrlI
        Me.cmdImport.Text = "import"
        '
        'cmdPreview
        '
        Me.cmdPreview.Index = 1
        Me.cmdPreview.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.cmdPreview.Text = "import Preview"
        '
        'menuImportBar
        '
        Me.menuImportBar.Index = 2
        Me.menuImportBar.Text = "-"
        '
        'cmdViewLog1
        '
        Me.cmdViewLog1.Index = 3
        Me.cmdViewLog1.Text = "View &Log"
        '
        'cmdViewTable1
        '
        Me.cmdViewTable1.Index = 4
        Me.cmdViewTable1.Text = "View Output &Table"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuChangePassword, Me.mnuRegister, Me.mnuPreferences})
        Me.MenuItem2.Text = "&Options"
        '
        'mnuChangePassword
        '
        Me.mnuChangePassword.Index = 0
        Me.mnuChangePassword.Text = "Change Password"
        '
        'mnuRegister
        '
        Me.mnuRegister.Index = 1
        Me.mnuRegister.Text = "&Registration Code"
        '
        'mnuPreferences
        '
        Me.mnuPreferences.Index = 2
        Me.mnuPreferences.Text = "Preferences"
        '
        'menuHelp
        '
        Me.menuHelp.Index = 3
        Me.menuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmdHelp, Me.menuHelpBar0, Me.cmdAbout})
        Me.menuHelp.Text = "&Help"
        '
        'cmdHelp
        '
        Me.cmdHelp.Index = 0
        Me.cmdHelp.Text = "&Help Contents"
        '
        'menuHelpBar0
        '
        Me.menuHelpBar0.Index = 1
        Me.menuHelpBar0.Text = "-"
        '
        'cmdAbout
        '
        Me.cmdAbout.Index = 2
        Me.cmdAbout.Text = "&About"
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PropertyGrid1.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.PropertyGrid1.Location = New System.Drawing.Point(6, 28)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.PropertySort = System.Windows.Forms.PropertySort.Categorized
        Me.PropertyGrid1.Size = New System.Drawing.Size(299, 312)
        Me.PropertyGrid1.TabIndex = 2
        Me.PropertyGrid1.ToolbarVisible = False
        '
        'lblOutput
        '
        Me.lblOutput.BackColor = System.Drawing.Color.Transparent
        Me.lblOutput.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOutput.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOutput.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOutput.Location = New System.Drawing.Point(3, 4)
        Me.lblOutput.Name = "lblOutput"
        Me.lblOutput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOutput.Size = New System.Drawing.Size(67, 21)
        Me.lblOutput.TabIndex = 62
        Me.lblOutput.Text = "Output"
        Me.lblOutput.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtOutput
        '
        Me.txtOutput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOutput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtOutput.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtOutput.Location = New System.Drawing.Point(76, 4)
        Me.txtOutput.MaxDropDownItems = 16
        Me.txtOutput.Name = "txtOutput"
        Me.HelpProvider1.SetShowHelp(Me.txtOutput, False)
        Me.txtOutput.Size = New System.Drawing.Size(199, 22)
        Me.txtOutput.Sorted = True
        Me.txtOutput.TabIndex = 0
        '
        'PanelButtons
        '
        Me.PanelButtons.Controls.Add(Me.barHelp)
        Me.PanelButtons.Controls.Add(Me.barViewTable)
        Me.PanelButtons.Controls.Add(Me.barImport)
        Me.PanelButtons.Controls.Add(Me.barPreview)
        Me.PanelButtons.Controls.Add(Me.barModify)
        Me.PanelButtons.Controls.Add(Me.barSaveAs)
        Me.PanelButtons.Controls.Add(Me.barSave)
        Me.PanelButtons.Controls.Add(Me.barOpen)
        Me.PanelButtons.Controls.Add(Me.barNew)
        Me.PanelButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelButtons.Location = New System.Drawing.Point(0, 0)
        Me.PanelButtons.Name = "PanelButtons"
        Me.PanelButtons.Size = New System.Drawing.Size(640, 68)
        Me.PanelButtons.TabIndex = 64
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 411)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(640, 16)
        Me.StatusBar1.TabIndex = 66
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "iw9.chm"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 68)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtAutomation)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmdAutomation)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblWhere)
        Me.SplitContainer1.Panel1.Controls.Add(Me.chkIgnoreConvWarnings)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLogFile)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmdWhereEdit)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtWhere)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmdViewSource)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtLogFile)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtSourceFile)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmdBrowseLog)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtModelDescription)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmdViewLog)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmdBrowseSource)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblModelDescription)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtModelFile)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSourceFile)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtModelFile_Border)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblModelFile)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PropertyGrid1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmdViewTable)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtOutput)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblOutput)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtOutput_Border)
        Me.SplitContainer1.Size = New System.Drawing.Size(640, 343)
        Me.SplitContainer1.SplitterDistance = 325
        Me.SplitContainer1.TabIndex = 67
        '
        'txtModelFile_Border
        '
        Me.txtModelFile_Border.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtModelFile_Border.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtModelFile_Border.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtModelFile_Border.Location = New System.Drawing.Point(6, 19)
        Me.txtModelFile_Border.Name = "txtModelFile_Border"
        Me.txtModelFile_Border.Size = New System.Drawing.Size(318, 24)
        Me.txtModelFile_Border.TabIndex = 53
        '
        'txtOutput_Border
        '
        Me.txtOutput_Border.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOutput_Border.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOutput_Border.Location = New System.Drawing.Point(75, 3)
        Me.txtOutput_Border.Name = "txtOutput_Border"
        Me.txtOutput_Border.Size = New System.Drawing.Size(201, 24)
        Me.txtOutput_Border.TabIndex = 63
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(640, 427)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me._Line1_1)
        Me.Controls.Add(Me._Line1_0)
        Me.Controls.Add(Me.PanelButtons)
        Me.Controls.Add(Me.StatusBar1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me, "html\main_window.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me, "")
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(11, 30)
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.PanelButtons.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
