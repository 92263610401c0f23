Partial Class iwiFixed_ctlFile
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

    Friend WithEvents PanelFile As System.Windows.Forms.Panel
    Friend WithEvents VScrollBarFile As System.Windows.Forms.VScrollBar

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelFile = New System.Windows.Forms.Panel()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.HScrollBarFile = New System.Windows.Forms.HScrollBar()
        Me.PictureBoxFile = New System.Windows.Forms.PictureBox()
        Me.VScrollBarFile = New System.Windows.Forms.VScrollBar()
        Me.PictureBoxLineNo = New System.Windows.Forms.PictureBox()
        Me.txtMarker = New System.Windows.Forms.TextBox()
        Me.PictureBoxXPos = New System.Windows.Forms.PictureBox()
        Me.lblMarker = New System.Windows.Forms.Label()
        Me.cmdMarkerZoom = New System.Windows.Forms.Button()
        Me.txtMarkerZoom = New System.Windows.Forms.TextBox()
        Me.PanelFile.SuspendLayout()
        CType(Me.PictureBoxFile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxLineNo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxXPos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelFile
        '
        Me.PanelFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelFile.Controls.Add(Me.lblMsg)
        Me.PanelFile.Controls.Add(Me.HScrollBarFile)
        Me.PanelFile.Controls.Add(Me.PictureBoxFile)
        Me.PanelFile.Controls.Add(Me.VScrollBarFile)
        Me.PanelFile.Location = New System.Drawing.Point(72, 60)
        Me.PanelFile.Name = "PanelFile"
        Me.PanelFile.Size = New System.Drawing.Size(456, 192)
        Me.PanelFile.TabIndex = 0
        '
        'lblMsg
        '
        Me.lblMsg.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.lblMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsg.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblMsg.Location = New System.Drawing.Point(0, 0)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(454, 190)
        Me.lblMsg.TabIndex = 40
        Me.lblMsg.Text = "... Loading Data, Please Wait ..."
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblMsg.Visible = False
        '
        'HScrollBarFile
        '
        Me.HScrollBarFile.Location = New System.Drawing.Point(12, 168)
        Me.HScrollBarFile.Name = "HScrollBarFile"
        Me.HScrollBarFile.Size = New System.Drawing.Size(412, 16)
        Me.HScrollBarFile.TabIndex = 2
        '
        'PictureBoxFile
        '
        Me.PictureBoxFile.BackColor = System.Drawing.Color.White
        Me.PictureBoxFile.Location = New System.Drawing.Point(8, 8)
        Me.PictureBoxFile.Name = "PictureBoxFile"
        Me.PictureBoxFile.Size = New System.Drawing.Size(416, 152)
        Me.PictureBoxFile.TabIndex = 1
        Me.PictureBoxFile.TabStop = False
        '
        'VScrollBarFile
        '
        Me.VScrollBarFile.Location = New System.Drawing.Point(428, 8)
        Me.VScrollBarFile.Name = "VScrollBarFile"
        Me.VScrollBarFile.Size = New System.Drawing.Size(16, 156)
        Me.VScrollBarFile.TabIndex = 0
        '
        'PictureBoxLineNo
        '
        Me.PictureBoxLineNo.Location = New System.Drawing.Point(16, 60)
        Me.PictureBoxLineNo.Name = "PictureBoxLineNo"
        Me.PictureBoxLineNo.Size = New System.Drawing.Size(48, 188)
        Me.PictureBoxLineNo.TabIndex = 1
        Me.PictureBoxLineNo.TabStop = False
        '
        'txtMarker
        '
        Me.txtMarker.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMarker.Location = New System.Drawing.Point(72, 36)
        Me.txtMarker.Name = "txtMarker"
        Me.txtMarker.Size = New System.Drawing.Size(436, 20)
        Me.txtMarker.TabIndex = 2
        '
        'PictureBoxXPos
        '
        Me.PictureBoxXPos.Location = New System.Drawing.Point(72, 8)
        Me.PictureBoxXPos.Name = "PictureBoxXPos"
        Me.PictureBoxXPos.Size = New System.Drawing.Size(456, 24)
        Me.PictureBoxXPos.TabIndex = 3
        Me.PictureBoxXPos.TabStop = False
        '
        'lblMarker
        '
        Me.lblMarker.Location = New System.Drawing.Point(4, 44)
        Me.lblMarker.Name = "lblMarker"
        Me.lblMarker.Size = New System.Drawing.Size(60, 16)
        Me.lblMarker.TabIndex = 4
        Me.lblMarker.Text = "Marker"
        Me.lblMarker.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdMarkerZoom
        '
        Me.cmdMarkerZoom.Location = New System.Drawing.Point(512, 36)
        Me.cmdMarkerZoom.Name = "cmdMarkerZoom"
        Me.cmdMarkerZoom.Size = New System.Drawing.Size(16, 20)
        Me.cmdMarkerZoom.TabIndex = 3
        Me.cmdMarkerZoom.TabStop = False
        Me.cmdMarkerZoom.Text = "v"
        '
        'txtMarkerZoom
        '
        Me.txtMarkerZoom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtMarkerZoom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMarkerZoom.Location = New System.Drawing.Point(72, 296)
        Me.txtMarkerZoom.Multiline = True
        Me.txtMarkerZoom.Name = "txtMarkerZoom"
        Me.txtMarkerZoom.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtMarkerZoom.Size = New System.Drawing.Size(272, 56)
        Me.txtMarkerZoom.TabIndex = 6
        Me.txtMarkerZoom.Visible = False
        '
        'iwiFixed_ctlFile
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.lblMarker)
        Me.Controls.Add(Me.PictureBoxXPos)
        Me.Controls.Add(Me.PictureBoxLineNo)
        Me.Controls.Add(Me.PanelFile)
        Me.Controls.Add(Me.txtMarkerZoom)
        Me.Controls.Add(Me.txtMarker)
        Me.Controls.Add(Me.cmdMarkerZoom)
        Me.Name = "iwiFixed_ctlFile"
        Me.Size = New System.Drawing.Size(624, 424)
        Me.PanelFile.ResumeLayout(False)
        CType(Me.PictureBoxFile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxLineNo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxXPos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBoxFile As System.Windows.Forms.PictureBox
    Friend WithEvents HScrollBarFile As System.Windows.Forms.HScrollBar
    Friend WithEvents PictureBoxLineNo As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxXPos As PictureBox
    Friend WithEvents lblMarker As System.Windows.Forms.Label
    Private WithEvents txtMarker As System.Windows.Forms.TextBox
    Friend WithEvents cmdMarkerZoom As System.Windows.Forms.Button
    Friend WithEvents txtMarkerZoom As System.Windows.Forms.TextBox
    Friend WithEvents lblMsg As System.Windows.Forms.Label
End Class
