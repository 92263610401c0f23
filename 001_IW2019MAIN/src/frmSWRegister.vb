' Shows a modal dialog for entering or removing a registration string. Dialog creates the form,
' and _ShowDialog sets the captions from g_Text, enables Remove from LIC_Reg and then blocks until
' the form closes. OK sorts the input into three outcomes: close unchanged, confirm a time
' license, or save it directly.
Option Strict Off
Option Explicit On
Friend Class frmSWRegister
	Inherits System.Windows.Forms.Form
	Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
		Help_ShowForForm(Me)
	End Sub
	
	Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
		
		If LIC_DeleteFromRegistry() Then
			Me.Close()
		End If
		
	End Sub
	
	
	Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
		
		Dim RegStr As String
		
		RegStr = txtRegStr.Text
		
		' An empty entry or the already stored LIC_RegStr closes the form without saving anything.
		If RegStr = LIC_RegStr Or RegStr = "" Then
			Me.Close()
			Exit Sub
		End If
		
		If LIC_IsTimeRegString(RegStr) Then
			' No is the default button, so pressing Enter declines. Declining closes the form
			' without saving.
			If MsgBoxResult.Yes = MsgBox("Activate time license now? Once activated the license can not be deactivated." & vbNewLine & vbNewLine & "For example, a one day license allows you to run Import Wizard in the 24 hours after activation, regardless of how long you actually use the program.", vbYesNo + vbQuestion + vbCritical + vbDefaultButton2, "Activate Time License") Then
				Me.Hide()
				Me.Refresh()
					
				LIC_SaveToRegistry(RegStr)
				Me.Close()
					
			Else
				Me.Close()
			End If
			
		Else
			If LIC_SaveToRegistry(RegStr) Then
				Me.Close()
			Else
				' A failed save keeps the dialog open with focus on the text, so the entry can be
				' corrected.
				txtRegStr.Text = RegStr
				txtRegStr.Focus()
			End If
		End If
		
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		
		Me.Close()
		
	End Sub
	
	
	Friend Shared Sub Dialog()
		Dim F As New frmSWRegister
		F._ShowDialog()
		' A form shown with ShowDialog is not disposed when it closes, so Dispose is called here.
		F.Dispose()
	End Sub
	
	Private Sub _ShowDialog()
		
		' Any failing setup line is skipped, and the dialog is still shown.
		On Error Resume Next
		
		Help_ProviderSetup(Me, Me.HelpProvider1)
		
		Me.Text = g_Text("frmRegister_Caption")
		Me.lblRegStr.Text = g_Text("frmRegister_Label")
		Me.cmdOk.Text = g_Text("btnOk")
		Me.cmdCancel.Text = g_Text("btnCancel")
		Me.cmdHelp.Text = g_Text("btnHelp")
		Me.cmdRemove.Text = g_Text("frmRegister_cmdRemove")
		
		Me.cmdRemove.Enabled = LIC_Reg
		
		Me.ShowDialog()
		
	End Sub
End Class
