' Shows a modal preview of the rows an import produces, filled while the import runs. Dialog
' creates the form and _ShowForm builds a virtual-mode grid, then blocks in ShowDialog. The Shown
' handler creates and initialises the import, builds matching grid and DataTable columns, and
' starts a 250 ms timer and a background thread. The thread fetches rows into dt under a lock on
' its Rows.SyncRoot, and the grid reads cells under the same lock. Each timer tick copies new log
' messages and refreshes the row count and status; after the dialog closes, the import is closed,
' the thread joined and the references cleared.
#Region "Imports"
Imports System.ComponentModel
Imports System.Threading
#End Region

Friend Class frmImportPreview
	Inherits System.Windows.Forms.Form

#Region "Windows"

    ''' <summary>
    ''' Each call uses a fresh form; _ShowForm returns only after the dialog has closed and its
    ''' import has been shut down, so disposing straight after is in order.
    ''' </summary>
    Friend Shared Sub Dialog(ByRef model As iwModel, ByRef OwnerForm As Form)

        Dim frm As New frmImportPreview

        frm._ShowForm(model, OwnerForm)

        frm.Dispose()
        frm = Nothing

        GC.Collect()

    End Sub

    Private WithEvents DataGridView1 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' The grid is created here in VirtualMode, so it stores no cell values and asks for each one
    ''' through CellValueNeeded; the dt it reads is created later, in the Shown handler.
    ''' </summary>
    Private Sub _ShowForm(ByRef model As iwModel, ByRef OwnerForm As Form)

        On Error Resume Next

        DataGridView1 = New DataGridViewNoKeys

        With DataGridView1
            .Parent = Panel1
            .Dock = DockStyle.Fill
            .VirtualMode = True
            .ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
            AddHandler .CellValueNeeded, AddressOf DataGridView1_CellValueNeeded
        End With

        m_Model = model
        chkShowSkipped.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Text = g_Text("frmPreview_Caption")
        cmdClose.Text = g_Text("btnClose")
        cmdPause.Text = g_Text("btnPause")
        cmdPause.Visible = True
        chkShowSkipped.Text = g_Text("frmPreview_ShowSkipped")
        m_PauseRequested = False
        m_Closed = False

        Me.ShowDialog(OwnerForm)

        ' The timer is stopped before the import and dt are cleared, so no later tick runs against
        ' cleared fields.
        Me.Timer1.Stop()

        If Not m_Import Is Nothing Then
            m_Import.ImportClose()
        End If
        ' Once the import is closed the worker ends after the current row; it is waited for, so it
        ' never uses m_Import or dt after they are cleared.
        If m_thread IsNot Nothing Then m_thread.Join()
        m_Import = Nothing
        m_Model = Nothing

        dt = Nothing
        ' The worker has ended by now, so Abort finds nothing left to stop.
        If m_thread IsNot Nothing Then
            m_thread.Abort()
        End If

        GC.Collect()

    End Sub

    ''' <summary>
    ''' Runs once the form is visible, so the init status is painted before the import is created
    ''' and initialised. If importInit fails, the import's own message table is bound and the
    ''' handler returns before dt, the timer or the thread exist.
    ''' </summary>
    Private Sub frmPreview_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Shown

        On Error Resume Next

        Dim col_w As Integer
        Dim col As Integer
        Dim head As String
        Dim df As iwoBase_Field

        Call Help_ProviderSetup(Me, HelpProvider1)

        lblStatus.Text = g_Text("frmImpPreview_Init")
        Me.Refresh()

        m_Import = m_Model.Input.CreateImportClass()

        iwiBase_Import.IR_Log_SetupDataGrid(txtMessages)

        If m_Import.importInit(m_Model, True) = False Then
            cmdPause.Visible = False
            lblStatus.Text = g_Text("frmImpPreview_Failed")
            txtMessages.DataSource = m_Import.m_Messages
            Me.Refresh()
            Exit Sub
        End If

        chkShowSkipped.Checked = True

        dt = New DataTable

        With DataGridView1
            .DefaultCellStyle.NullValue = ""
            .AllowDrop = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .ReadOnly = True
            ' Under Mono a row 16 pixels high shows no cell text at all; 18 shows it.
            .RowTemplate.Height = 18
            ' Column 0 holds the row number and columns 1 onward hold the fields in DataFields
            ' order; dt gets its columns in the same order, so a grid ColumnIndex is also a dt
            ' column index.
            .ColumnCount = m_Import.DataFields.Length + 1
            .RowCount = 0
        End With

        ' The width left after 100 pixels is split evenly: a 700-pixel grid with 5 fields gives
        ' (700 - 100) / 5 = 120, and 30 fields would give 20, which is raised to the 30-pixel
        ' minimum.
        col_w = (DataGridView1.Width - 100) / m_Import.DataFields.Length
        If col_w < 30 Then col_w = 30

        ' col_skip is indexed by grid column, so entry 0, the row-number column, is never set
        ' here.
        ReDim col_skip(m_Import.DataFields.Length + 1)

        With DataGridView1.Columns(0)
            .Name = "ZZZrownoZZZ"
            .HeaderText = "Row"
            .Width = 40
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        End With
        dt.Columns.Add(New DataColumn("ZZZrownoZZZ", GetType(Integer)))

        col = 1
        For Each df In m_Import.DataFields

            dt.Columns.Add(New DataColumn(df.Name, GetType(String)))
            ' Skipped fields still get a column and data; only the header is marked with a leading
            ' asterisk and a label, and the column is flagged in col_skip.
            If df.Skip Then
                head = "*" & df.Name & " [" & g_Text("frmPreview_SkippedField") & "]"
                col_skip(col) = True
            Else
                head = df.Name
                col_skip(col) = False
            End If

            With DataGridView1.Columns(col)
                .Name = df.Name
                .HeaderText = head
                .Width = col_w
                ' Alignment follows the first letter of TblType, in any case: a type starting with
                ' N or D is right-aligned, and any other type, including an empty one, is
                ' left-aligned.
                Select Case UCase$(Strings.Left(df.TblType, 1))
                    Case "N", "D" : .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                    Case Else : .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                End Select
            End With

            col = col + 1
        Next

        ' Clone copies the schema but no rows, so this copy, which the UI thread binds and owns,
        ' starts empty and is filled by the timer.
        m_dt_messages = m_Import.m_Messages.Clone
        txtMessages.DataSource = m_dt_messages

        Me.Refresh()

        Me.Timer1.Interval = 250
        Me.Timer1.Start()


        thread_ImportStart()

    End Sub

#End Region

#Region "Import Thread"

    Private m_thread As System.Threading.Thread
    Friend m_cancel As Boolean
    ''' <summary>
    ''' Written by the worker thread and read by the timer to build the status text.
    ''' </summary>
    Private m_threadStatus As String

#End Region

    Private m_Model As iwModel

    Private m_Import As iwiBase_Import
    Private m_PauseRequested As Boolean
    Private m_Closed As Boolean
    Private col_skip() As Boolean
    ''' <summary>
    ''' Shared by both threads: the worker adds rows and the grid reads them, each inside a lock on
    ''' dt.Rows.SyncRoot.
    ''' </summary>
    Private dt As DataTable

#Region "Grid Options"

    'this custom grid blocks copy-paste operations
    Friend Class DataGridViewNoKeys
        Inherits DataGridView
        ''' <summary>
        ''' When LIC_Reg is NotReg every key message is reported as handled, so no key reaches the
        ''' grid; the notice shows once per grid instance because the Static local keeps its value
        ''' between calls.
        ''' </summary>
        Public Overrides Function PreProcessMessage(ByRef msg As System.Windows.Forms.Message) As Boolean
            Static MsgShown As Boolean
            If LIC_Reg = LIC_RegEnum.NotReg Then
                If MsgShown = False Then
                    g_MsgBx("Grid copy/paste operations are not allowed in the unregistered version." & vbCrLf & vbCrLf & "Order the full version via www.softvendor.example.", MsgBoxStyle.Information)
                End If
                MsgShown = True
                Return True
            Else
                Return MyBase.PreProcessMessage(msg)
            End If
        End Function
    End Class

    Private m_dt_messages As DataTable

#End Region


    Private Sub chkShowSkipped_CheckStateChanged( _
            ByVal eventSender As System.Object, _
            ByVal eventArgs As System.EventArgs) _
            Handles chkShowSkipped.CheckStateChanged

        On Error Resume Next

        Dim w As Integer

        If w < 600 Then w = 600

        If chkShowSkipped.Checked Then

        Else

        End If


    End Sub


    ''' <summary>
    ''' The worker picks up the flag on its next loop pass; while paused it checks again every 50
    ''' ms, and the timer shows the paused text instead of the worker's status.
    ''' </summary>
    Private Sub cmdPause_Click( _
            ByVal eventSender As System.Object, _
            ByVal eventArgs As System.EventArgs) _
            Handles cmdPause.Click


        On Error Resume Next

        m_PauseRequested = Not m_PauseRequested
        If m_PauseRequested Then
            cmdPause.Text = g_Text("btnResume")
        Else
            cmdPause.Text = g_Text("btnPause")
        End If
        cmdPause.Refresh()

    End Sub

    Private Sub cmdClose_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles cmdClose.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' The grid calls this for each cell it draws; the grid's RowCount is only ever set to dt's row
    ''' count, so e.RowIndex maps to an existing dt row.
    ''' </summary>
    Private Sub DataGridView1_CellValueNeeded(ByVal sender As System.Object, ByVal e As DataGridViewCellValueEventArgs)

        Try
            ' The worker adds rows under the same lock, so a row is never read while one is added.
            SyncLock dt.Rows.SyncRoot
                e.Value = dt.Rows(e.RowIndex).Item(e.ColumnIndex)
            End SyncLock
        Catch ex As Exception
            g_MsgBx(ex.Message, MsgBoxStyle.OkOnly)
        End Try

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Dim Rowno As Integer
        Dim Sourcerowlastmax As Integer
        Dim Destrowlastmax As Integer

        Try

            'Copy data 
            If Not m_Import Is Nothing AndAlso Not m_Import.m_Messages Is Nothing AndAlso Not Me.m_dt_messages Is Nothing Then
                ' Log_Message adds rows on the worker under the same lock.
                SyncLock m_Import.m_Messages.Rows.SyncRoot
                    Sourcerowlastmax = m_Import.m_Messages.Rows.Count 'Just do the added rows
                    Destrowlastmax = m_dt_messages.Rows.Count 'Just do the added rows
                    ' Only the rows added since the last tick are copied: if the log holds 12 rows
                    ' and the copy holds 9, rows 9 to 11 are imported. This relies on log rows
                    ' only being appended.
                    For Rowno = Destrowlastmax To Sourcerowlastmax - 1
                        m_dt_messages.ImportRow(m_Import.m_Messages.Rows(Rowno))
                    Next
                End SyncLock
            End If

        Catch ex As Exception
        End Try

        Try

            ' Raising RowCount makes the grid request values for the new rows through
            ' CellValueNeeded.
            If dt.Rows.Count > 0 Then
                DataGridView1.RowCount = dt.Rows.Count
            End If
            Dim mess As String
            If m_PauseRequested = True Then
                mess = g_Text("frmImpPreview_Paused")
            Else
                mess = m_threadStatus
            End If
            ' N0 adds group separators, so 1234 rows show as "1,234" in an English culture.
            Me.lblStatus.Text = mess & " - " & String.Format("{0:N0}", DataGridView1.RowCount) & " " & g_Text("frmImportPreview_records")

        Catch ex As Exception
            g_MsgBx(ex.Message, MsgBoxStyle.OkOnly)
        End Try


    End Sub

#Region "Thread Processing"

    Private m_Import_rowno As Integer
    Private m_Import_datafieldmax As Integer

    ''' <summary>
    ''' Row numbers shown in column 0 start at 1; m_Import_datafieldmax is the index of the last
    ''' data field.
    ''' </summary>
    Friend Sub thread_ImportStart()

        On Error Resume Next
        m_Import_datafieldmax = m_Import.DataFields.Length - 1
        m_Import_rowno = 1
        m_ImportPaused = False

        cmdPause.Visible = True
        Me.lblStatus.Text = g_Text("frmImpPreview_Running")

        m_thread = New Thread(AddressOf thread_Proc)
        m_thread.IsBackground = True
        m_thread.Start()

    End Sub

    Private m_ImportPaused As Boolean

    ''' <summary>
    ''' The loop ends when the import is gone or no longer running, when ImportFetchRow returns
    ''' False, or after 10,000,000 rows. It copies the pause flag on each pass, so a pause takes
    ''' effect between rows.
    ''' </summary>
    Private Sub thread_Proc()

        Dim c As Integer
        Dim vals() As Object

        m_threadStatus = g_Text("frmImpPreview_Running")
        Do
            If m_Import Is Nothing OrElse m_Import.IsImportRunning = False Then
                m_threadStatus = g_Text("frmImpPreview_Closed")
                Exit Do
            End If

            m_ImportPaused = m_PauseRequested

            If m_ImportPaused Then
                Thread.Sleep(50)
            Else
                If m_Import.ImportFetchRow = False Then
                    m_threadStatus = g_Text("frmImpPreview_Completed")
                    Exit Do
                End If
                ' vals has one slot more than there are fields: with 3 fields the max index is 2,
                ' so vals(0) is the row number and vals(1) to vals(3) hold the fields, matching
                ' dt's column order.
                ReDim vals((m_Import_datafieldmax + 1))
                vals(0) = m_Import_rowno
                For c = 0 To m_Import_datafieldmax
                    vals(c + 1) = m_Import.DataFields(c).Data
                Next
                SyncLock Me.dt.Rows.SyncRoot
                    Me.dt.Rows.Add(vals)
                End SyncLock
                m_Import_rowno = m_Import_rowno + 1
                ' Once the row number passes 10,000,000, a message is logged and the worker stops
                ' fetching.
                If m_Import_rowno > 10000000 Then
                    m_Import.Log_Message(g_Text("frmImpPreview_Cancelled", 10000000))
                    Exit Do
                End If
            End If

        Loop

    End Sub

#End Region

End Class
