Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmImport
	Inherits System.Windows.Forms.Form
	
	Const TIMER_INTERVAL As Integer = 500
	
	Dim m_currentfile As String
	Dim m_cancel As Boolean
	Dim m_retval As Integer
	Dim m_ImportStatus As String
	
	Dim m_ImportRunning As Boolean
	Dim m_WasActivated As Boolean
	
	Dim m_CommandlineMode As Boolean = False
	
	Dim impwiz As ImportWizardSDK
	
	Friend Shared Function Dialog(ByRef iw As ImportWizardSDK, ByVal OwnerForm As System.Windows.Forms.Form, ByVal CommandlineMode As Boolean) As Integer
		Dim frm As frmImport = New frmImport()
		frm.m_CommandlineMode = CommandlineMode
		Dialog = frm._ShowForm(iw, OwnerForm)
		' The status text is copied to the main form before the form is disposed.
		If TypeOf OwnerForm Is frmMain Then
			CType(OwnerForm, frmMain).StatusBar1.Text = frm.m_ImportStatus
		End If
		frm.Dispose()
	End Function
	
	'UPGRADE_NOTE: OwnerForm не обновлено. Щелкните здесь для получения дополнительИнформация.
	Private Function _ShowForm(ByRef iw As ImportWizardSDK, Optional ByRef OwnerForm As System.Windows.Forms.Form = Nothing, Optional ByRef AddToTaskbar As Boolean = False) As Integer
		
		' Any failing setup step is skipped and the dialog still opens.
		On Error Resume Next
		
		Help_ProviderSetup(Me, HelpProvider1)
		
		impwiz = iw
		
		m_ImportRunning = False
		m_WasActivated = False
		
		Text = SW_FormCaption
		chkCloseWindow.Checked = SW_PrefBool("frmImport_OnCompleteClose")
		chkViewTable.Checked = SW_PrefBool("frmImport_OnCompleteViewTable")
		'UPGRADE_ISSUE: Die Eigenschaft Cancel des Steuerelements cmdCancel wurde nicht aktualisiert. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="4EED3A9E-64DD-476E-9651-0E335CB560CD"'
		cmdCancel.Text = g_Text("btnCancel")
		
		m_cancel = False
		m_retval = 0
		m_ImportStatus = ""
		
		lblProgress.Text = ""
		
		If TypeOf impwiz.m_model.Output Is iwoExcel And (impwiz.m_model.Output.m_RecordAction = iwoBase.iwRecordActionEnum.Update Or impwiz.m_model.Output.m_RecordAction = iwoBase.iwRecordActionEnum.FirstUpdateThenInsert) Then
			lblTop.Text = g_Text("frmImport_lblTop_BuildIndex")
		Else
			lblTop.Text = g_Text("frmImport_lblTop_Init")
		End If
		
		'UPGRADE_ISSUE: Die Eigenschaft Caption des Steuerelements cmdTable wurde nicht aktualisiert. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="4EED3A9E-64DD-476E-9651-0E335CB560CD"'
		cmdTable.Text = g_Text("frmImport_cmdTable")
		ToolTip1.SetToolTip(cmdTable, g_Text("frmImport_ToolTip"))
		'UPGRADE_ISSUE: Die Eigenschaft Caption des Steuerelements cmdCancel wurde nicht aktualisiert. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="4EED3A9E-64DD-476E-9651-0E335CB560CD"'
		cmdCancel.Text = g_Text("frmImport_cmdCancel")
		lblMessages.Text = g_Text("frmImport_lblMessages")
		Label2.Text = g_Text("frmImport_Label2")
		chkViewTable.Text = g_Text("frmImport_chkViewTable")
		chkCloseWindow.Text = g_Text("frmImport_chkCloseWindow")
		Text = g_Text("frmImport_title")
		
		ProgressBar1.Visible = False
		
		Call iwiBase_Import.IR_Log_SetupDataGrid(txtMessages)
		
		' This replaces the designer's 1 ms interval.
		Timer1.Interval = TIMER_INTERVAL
		Timer1.Enabled = True
		
		ShowInTaskbar = AddToTaskbar
		' The completion options are hidden because command-line mode closes the window by itself.
		PanelOnCompletion.Visible = Not m_CommandlineMode
		
		Call ShowDialog(OwnerForm)
		
		Timer1.Enabled = False
		
		Return m_retval
		
	End Function
	
	''' <summary>
	''' Activated fires again whenever the form regains focus, including during DoEvents in the
	''' import loop; without a window manager (Mono on a bare X display) it may never fire, so Shown
	''' starts it too. The flag makes the import start only once.
	''' </summary>
	Private Sub frmImportProgress_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated, Me.Shown
		
		On Error Resume Next
		
		If m_WasActivated = True Then Exit Sub
		m_WasActivated = True
		Call Refresh()
		
		m_ImportRunning = True
		' The import runs on the UI thread inside this handler. ShowDialog in _ShowForm returns
		' only after Close.
		m_retval = Import2
		If m_cancel Then m_retval = 3
		Call impwiz.Import_Close()
		m_ImportRunning = False
		
		'UPGRADE_ISSUE: Die Eigenschaft Cancel des Steuerelements cmdCancel wurde nicht aktualisiert. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="4EED3A9E-64DD-476E-9651-0E335CB560CD"'
		cmdCancel.Text = g_Text("btnClose")
		
		Timer1.Enabled = False
		' The timer is already stopped, so this one last tick shows the final counts and messages.
		Timer1_Tick(Nothing, Nothing)
		' set progress to 100% if completed
		If Not m_cancel Then
			' The last tick may have shown less than 100%.
			ProgressBar1.Value = 100
		End If
		Dim p
		p = impwiz.Import_Progress
		m_ImportStatus = g_Text("frmImport_status1", String.Format("{0:N0}", p(0)))

		'Closing message if any records were dropped, had warnings, or duplicates

		If p(6) > 0 Or p(7) > 0 Or p(8) > 0 Then

			m_ImportStatus = m_ImportStatus _
										  & " " _
										  & g_Text("frmImport_status2", _
										  String.Format("{0:N0}", p(6)), _
										  String.Format("{0:N0}", p(7)), _
										  String.Format("{0:N0}", p(8)))

		End If

		' is this a convert ???
		If p(4) = 1 Then
			m_ImportStatus = m_ImportStatus _
										  & " " _
										  & g_Text("frmImport_status3", p(2))

		Else
			m_ImportStatus = m_ImportStatus _
										  & " " _
										  & g_Text("frmImport_status4", _
										  String.Format("{0:N0}", p(3)))

		End If
		'Add message depending on if the import was cancelled or not.
		If m_cancel = True Then
			m_ImportStatus = g_Text("frmImport_statusCancelled") & " " & m_ImportStatus
		Else
			Select Case m_retval
				Case 0 'Completed without warnings.
					m_ImportStatus = g_Text("frmImport_statusCompleted") & " " & m_ImportStatus
				Case 1 'Completed with warnings.
					m_ImportStatus = g_Text("frmImport_statusWarnings") & " " & m_ImportStatus
				Case 2 'Failed to import.
					' A failure replaces the whole status, so the record counts are not shown.
					m_ImportStatus = g_Text("frmImport_statusFailed")
			End Select
		End If

		lblMessages.Text = g_Text("frmImport_lblMessages") & " - " & m_ImportStatus
		' In command-line mode the window always closes and never opens the output table.
		If m_CommandlineMode = True Then Close() : Exit Sub
		
		' close this window if successful or if we decided to close it, and we are NOT asking the user if they want to see the log.
		' Otherwise we have to check at runtime if they want to close this window based on if they deicded to view the log or not.
		If m_retval <> 2 And chkCloseWindow.Checked = True _
		 Or (m_retval = 2 And chkCloseWindow.Checked = True And chkViewTable.Checked = False) Then
			' Close does not leave this handler, so the output table below can still open.
			Call Close()
		End If
		
		Call Activate()
		Call Focus()
		Call Refresh()
		
		If chkViewTable.Checked = True And m_retval <> 2 And m_cancel = False Then
			Call impwiz.Dialog_ViewTable()
		End If
		
	End Sub
	
	Friend Function Import2() As Integer
		
		On Error Resume Next
		
		If impwiz.Import_Init(True) = False Then
			txtMessages.DataSource = impwiz.Import_Messages
			Return 2
		End If
		
		txtMessages.DataSource = impwiz.Import_Messages
		
		Call Activate()
		Call Focus()
		Call Refresh()
		
		' And does not short-circuit, so Import_FetchRow is still called once more after m_cancel
		' becomes True. DoEvents is what lets the Cancel click and the timer ticks run.
		Do While impwiz.Import_FetchRow And m_cancel = False
			Application.DoEvents()
		Loop 
		
		Import2 = impwiz.Import_Close()
		
	End Function
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		On Error Resume Next
		
		If m_ImportRunning = True Then
			' Cancel takes effect only when Import_DialogCancel returns True. Otherwise the import
			' keeps running.
			m_cancel = impwiz.Import_DialogCancel
			If m_cancel = True Then
				Call Close()
			End If
		Else
			' Once the import has ended, this button only closes the window.
			Call Close()
		End If
		
	End Sub
	
	Friend ReadOnly Property ImportStatus() As String
		Get
			ImportStatus = m_ImportStatus
		End Get
	End Property
	
	Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
		
		On Error Resume Next
		
		Dim p
		p = impwiz.Import_Progress()
		' Import_Progress gives Nothing when there is no import to show. Otherwise it gives an
		' array indexed as used below.
		If p IsNot Nothing Then
			
			If p(4) > 1 Then
				' Overall percent across files. p(1) is the current file's percent, p(3) the
				' 1-based file number and p(4) the file count. Example: file 2 of 4 at 50% gives
				' 100 * (0.5 + 2 - 1) / 4 = 37.5.
				ProgressBar1.Value = 100 * ((p(1) / 100) + p(3) - 1) / p(4)
			Else
				ProgressBar1.Value = p(1)
			End If
			ProgressBar1.Visible = True
			
			Dim t As String
			t = g_Text("frmImport_progressFile") & " " & p(2)
			If p(1) > 0 Then
				t = t & "    " & Int(p(1)) & "%"
			End If
			t = t & vbCrLf & g_Text("frmImport_progressRecProcessed") & " " & String.Format("{0:N0}", p(0)) & vbCrLf
			'Line to output record status metadata
			If p(6) > 0 Or p(7) > 0 Or p(8) > 0 Then
				t = t & g_Text("frmImport_progressInsUpdDrop", _
				 String.Format("{0:N0}", p(6)), _
				 String.Format("{0:N0}", p(7)), _
				 String.Format("{0:N0}", p(8))) & vbCrLf
			End If
			
			t = t & g_Text("frmImport_progressSpeed", String.Format("{0:N0}", p(0) / p(5))) & vbCrLf
			t = t & g_Text("frmImport_progressElapsedTime") & " " & hms(p(5)) & vbCrLf
			
			If p(4) <= 1 Then
				lblTop.Text = ""
				' Remaining time is the elapsed time scaled by the part still left. Example: 25%
				' done after 60 s gives 75 / 25 * 60 = 180 s.
				' At 0 % there is nothing to scale, so none is shown.
				If p(1) > 0 Then t = t & g_Text("frmImport_progressTimeRemaining") & " " & hms(((100 - p(1)) / p(1)) * p(5))
			Else
				lblTop.Text = g_Text("frmImport_progressFileNofMFiles", String.Format("{0:N0}", p(3)), String.Format("{0:N0}", p(4)))
			End If
			
			lblProgress.Text = t
			
		End If
		
		'Output any message to the data grid
		txtMessages.DataSource = impwiz.Import_Messages()
		
	End Sub
	
	''' <summary>
	''' Values under 3600 s show as mm:ss. 3725 s shows as 01:02:05. The days part is never shown,
	''' so 90000 s shows as 01:00:00.
	''' </summary>
	Private Function hms(ByVal seconds As Single) As String
		
		Dim myTimeSpan As System.TimeSpan = System.TimeSpan.FromSeconds(seconds)
		'Add the hours number if 1 hour or more.
		'16-02-2010 Add to only show Hours when more than one hour, don't show 0 Hours.
		If seconds < 3600 Then
			'Less than one hour, don't need to show the Hours part of the timespan.
			hms = myTimeSpan.ToString("mm\:ss")
		Else
			'One or more hours, show the Hours part of the timespan.
			hms = myTimeSpan.ToString("hh\:mm\:ss")
		End If
		
	End Function
	
	Private Sub cmdTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTable.Click
		impwiz.Dialog_ViewTable()
	End Sub
End Class
