<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAutomation
    Inherits System.Windows.Forms.Form

    Friend Sub New()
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtOnImportOkExecute As System.Windows.Forms.TextBox
    Friend WithEvents txtOnImportWarningExecute As System.Windows.Forms.TextBox
    Friend WithEvents txtOnImportFailExecute As System.Windows.Forms.TextBox
    Friend WithEvents txtOnImportFileOk As System.Windows.Forms.ComboBox
    Friend WithEvents txtOnImportFileOkArg As System.Windows.Forms.TextBox
    Friend WithEvents txtOnImportFileWarningArg As System.Windows.Forms.TextBox
    Friend WithEvents txtOnImportFileWarning As System.Windows.Forms.ComboBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAutomation))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtOnImportFileOk = New System.Windows.Forms.ComboBox()
        Me.txtOnImportFileOkArg = New System.Windows.Forms.TextBox()
        Me.txtOnImportFileWarningArg = New System.Windows.Forms.TextBox()
        Me.txtOnImportFileWarning = New System.Windows.Forms.ComboBox()
        Me.txtOnImportOkExecute = New System.Windows.Forms.TextBox()
        Me.txtOnImportWarningExecute = New System.Windows.Forms.TextBox()
        Me.txtOnImportFailExecute = New System.Windows.Forms.TextBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(199, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "On File Imported OK"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(199, 20)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "On File Imported with Warnings"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 124)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(271, 20)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "On Import Failed Execute"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(271, 20)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "On Import Completed OK Execute"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 100)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(271, 20)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "On Import Completed with Warnings Execute"
        '
        'txtOnImportFileOk
        '
        Me.txtOnImportFileOk.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtOnImportFileOk.Location = New System.Drawing.Point(213, 12)
        Me.txtOnImportFileOk.Name = "txtOnImportFileOk"
        Me.txtOnImportFileOk.Size = New System.Drawing.Size(132, 21)
        Me.txtOnImportFileOk.TabIndex = 5
        '
        'txtOnImportFileOkArg
        '
        Me.txtOnImportFileOkArg.Location = New System.Drawing.Point(345, 12)
        Me.txtOnImportFileOkArg.Name = "txtOnImportFileOkArg"
        Me.txtOnImportFileOkArg.Size = New System.Drawing.Size(204, 20)
        Me.txtOnImportFileOkArg.TabIndex = 6
        '
        'txtOnImportFileWarningArg
        '
        Me.txtOnImportFileWarningArg.Location = New System.Drawing.Point(345, 36)
        Me.txtOnImportFileWarningArg.Name = "txtOnImportFileWarningArg"
        Me.txtOnImportFileWarningArg.Size = New System.Drawing.Size(204, 20)
        Me.txtOnImportFileWarningArg.TabIndex = 8
        '
        'txtOnImportFileWarning
        '
        Me.txtOnImportFileWarning.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtOnImportFileWarning.Location = New System.Drawing.Point(213, 36)
        Me.txtOnImportFileWarning.Name = "txtOnImportFileWarning"
        Me.txtOnImportFileWarning.Size = New System.Drawing.Size(132, 21)
        Me.txtOnImportFileWarning.TabIndex = 7
        '
        'txtOnImportOkExecute
        '
        Me.txtOnImportOkExecute.Location = New System.Drawing.Point(285, 72)
        Me.txtOnImportOkExecute.Name = "txtOnImportOkExecute"
        Me.txtOnImportOkExecute.Size = New System.Drawing.Size(264, 20)
        Me.txtOnImportOkExecute.TabIndex = 10
        '
        'txtOnImportWarningExecute
        '
        Me.txtOnImportWarningExecute.Location = New System.Drawing.Point(285, 96)
        Me.txtOnImportWarningExecute.Name = "txtOnImportWarningExecute"
        Me.txtOnImportWarningExecute.Size = New System.Drawing.Size(264, 20)
        Me.txtOnImportWarningExecute.TabIndex = 12
        '
        'txtOnImportFailExecute
        '
        Me.txtOnImportFailExecute.Location = New System.Drawing.Point(285, 120)
        Me.txtOnImportFailExecute.Name = "txtOnImportFailExecute"
        Me.txtOnImportFailExecute.Size = New System.Drawing.Size(264, 20)
        Me.txtOnImportFailExecute.TabIndex = 14
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(413, 152)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(65, 20)
        Me.cmdHelp.TabIndex = 21
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = False
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(485, 152)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(65, 20)
        Me.cmdOk.TabIndex = 22
        Me.cmdOk.Text = "&Ok"
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'frmAutomation
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(559, 182)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.txtOnImportFailExecute)
        Me.Controls.Add(Me.txtOnImportWarningExecute)
        Me.Controls.Add(Me.txtOnImportOkExecute)
        Me.Controls.Add(Me.txtOnImportFileWarningArg)
        Me.Controls.Add(Me.txtOnImportFileWarning)
        Me.Controls.Add(Me.txtOnImportFileOkArg)
        Me.Controls.Add(Me.txtOnImportFileOk)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAutomation"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Automation"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
