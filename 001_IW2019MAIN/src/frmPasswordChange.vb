Option Strict Off
Option Explicit On
Friend Class frmPasswordChange
	Inherits System.Windows.Forms.Form
	
	Friend impwiz As ImportWizardSDK
	
	Friend Shared Sub Dialog(ByRef iw As ImportWizardSDK)
        Dim dlg As New frmPasswordChange()
		
		dlg._ShowDialog(iw)
		
		' A form shown with ShowDialog is only hidden when closed, so it is disposed here
		' explicitly.
		dlg.Dispose()
		
		
	End Sub
	
	' own implementation of ShowDialog(),
	' calls Me.ShowDialog()
	' sets a reference to impwiz.
	' If iw was not set or reference was not passed
	' to dialog box by some other means, the
	' code will fail
	'UPGRADE_NOTE: Iw was upgraded to Iw_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
	Private Sub _ShowDialog(ByRef iw_Renamed As ImportWizardSDK)
        impwiz = iw_Renamed
        ShowDialog()
        ' Handlers use impwiz only while the dialog is shown, so it is cleared once ShowDialog
        ' returns.
        impwiz = Nothing
    End Sub
	
	Private Sub frmModelParameters_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		'------------------------------------------------------------------------------
		'   form_load
		'------------------------------------------------------------------------------
		'UPGRADE_WARNING: On Error Resume Next has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DDEF2F66521"'
		On Error Resume Next
		
		Help_ProviderSetup(Me, HelpProvider1)
		
		Me.Text = g_Text("frmPwdCh_Caption")
		GroupBox2.Text = g_Text("frmPwdCh_ChOpenPwd")
		Label1.Text = g_Text("frmPwdCh_CurPwd")
		Label4.Text = g_Text("frmPwdCh_NewPwd")
		Label3.Text = g_Text("frmPwdCh_RepeatNewPwd")
		GroupBox1.Text = g_Text("frmPwdCh_ChModPwd")
		Label2.Text = g_Text("frmPwdCh_CurPwd")
		lblPwdModify.Text = g_Text("frmPwdCh_NewPwd")
		lblPwdRepeat2.Text = g_Text("frmPwdCh_RepeatNewPwd")
		
		cmdOk.Text = g_Text("btnOk")
		cmdHelp.Text = g_Text("btnHelp")
		cmdCancel.Text = g_Text("btnCancel")
		
		txtPwdOpenOld.Text = ""
		txtPwdOpen1.Text = ""
		txtPwdOpen2.Text = ""
		txtPwdModifyOld.Text = ""
		txtPwdModify1.Text = ""
		txtPwdModify2.Text = ""
		
		lblError.Text = ""
		
	End Sub
	
	''' <summary>
	''' Shows the error and selects the box's whole text so the retyped entry replaces it.
	''' </summary>
	Private Sub setfocus(ByVal ctl As System.Windows.Forms.TextBox, ByVal errtxt As String)
		lblError.Text = errtxt
		With ctl
			.Focus()
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		'------------------------------------------------------------------------------
		'UPGRADE_WARNING: On Error Resume Next has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DDEF2F66521"'
		On Error Resume Next

        Dim setOpen As Boolean
        With impwiz
            ' A section is checked only if one of its three boxes has text. All three empty leaves
            ' that password unchanged. A correct current password with both new boxes empty sets
            ' the password to an empty string.
            If txtPwdOpenOld.Text <> "" Or txtPwdOpen1.Text <> "" Or txtPwdOpen2.Text <> "" Then
                ' Left empty, the current-password box only matches when the stored password is
                ' empty too.
                If txtPwdOpenOld.Text <> .Prop_PasswordOpen Then
                    setfocus(txtPwdOpenOld, g_Text("frmPwdCh_ErrCurOpenPwd"))
                    Exit Sub
                End If
                If txtPwdOpen1.Text <> txtPwdOpen2.Text Then
                    setfocus(txtPwdOpen1, g_Text("frmPwdCh_ErrMatch"))
                    Exit Sub
                End If
                ' This is stored only after the modify section is checked too, so a modify error
                ' keeps the dialog open with the open password unchanged.
                setOpen = True
            End If

            If txtPwdModifyOld.Text <> "" Or txtPwdModify1.Text <> "" Or txtPwdModify2.Text <> "" Then
                If txtPwdModifyOld.Text <> .Prop_PasswordModify Then
                    setfocus(txtPwdModifyOld, g_Text("frmPwdCh_ErrCurModPwd"))
                    Exit Sub
                End If
                If txtPwdModify1.Text <> txtPwdModify2.Text Then
                    setfocus(txtPwdModify1, g_Text("frmPwdCh_ErrMatch"))
                    Exit Sub
                End If
                impwiz.Prop_PasswordModify = txtPwdModify1.Text
            End If
            If setOpen Then impwiz.Prop_PasswordOpen = txtPwdOpen1.Text
        End With
        Me.Close()

    End Sub
	
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		'UPGRADE_WARNING: On Error Resume Next has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DDEF2F66521"'
		On Error Resume Next
		
		Help_ShowForForm(Me)
		' With On Error Resume Next, a failure in Help_ShowForForm shows up only in Err.
		If Err.Number Then
			IW_MsgBx(Err.Description, 0, 0, "", -1)
		End If
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
End Class
