' Edits the actions taken after an import, for files that import cleanly or with warnings, plus
' the command lines run on success, warning or failure. On load the form copies these settings
' from the shared m_model into its controls. The Closing handler writes them back, so any way of
' closing the form, including the OK button, saves the edits. The help button opens form help and
' shows any error in a message box.
Imports System.ComponentModel

Friend Class frmAutomation
    Inherits System.Windows.Forms.Form
    Friend m_model As iwModel
    Private Sub frmAutomation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With Resume Next, a failing step is skipped and the rest still run, so a stored action
        ' index outside 0 to 3 leaves that list unselected while the text fields still fill.
        On Error Resume Next

        Call Help_ProviderSetup(Me, HelpProvider1)

        Me.Text = g_Text("frmAutomation_Title")
        Label1.Text = g_Text("frmAutomation_Label1")
        Label2.Text = g_Text("frmAutomation_Label2")
        Label3.Text = g_Text("frmAutomation_Label3")
        Label4.Text = g_Text("frmAutomation_Label4")
        Label5.Text = g_Text("frmAutomation_Label5")

        cmdOk.Text = g_Text("btnOk")
        cmdHelp.Text = g_Text("btnHelp")


        With txtOnImportFileOk
            .Items.Clear()
            .Items.Add("Do nothing")
            .Items.Add("Move file to")
            .Items.Add("Delete file")
            .Items.Add("Execute commandline")
            ' The item position is the stored action code: 0 do nothing, 1 move, 2 delete, 3
            ' execute. Reordering these items changes what saved values mean.
            .SelectedIndex = m_model.m_OnImportFileOk
        End With

        With txtOnImportFileWarning
            .Items.Clear()
            .Items.Add("Do nothing")
            .Items.Add("Move file to")
            .Items.Add("Delete file")
            .Items.Add("Execute commandline")
            .SelectedIndex = m_model.m_OnImportFileWarning
        End With

        txtOnImportFileOkArg.Text = m_model.m_OnImportFileOkArg
        txtOnImportFileWarningArg.Text = m_model.m_OnImportFileWarningArg

        txtOnImportOkExecute.Text = m_model.m_OnImportOkExecute
        txtOnImportWarningExecute.Text = m_model.m_OnImportWarningExecute
        txtOnImportFailExecute.Text = m_model.m_OnImportFailExecute
    End Sub

    ''' <summary>
    ''' The close is never cancelled and every close path saves. A list with no selection stores -1.
    ''' </summary>
    Private Sub frmAutomation_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        m_model.m_OnImportFileOk = txtOnImportFileOk.SelectedIndex
        m_model.m_OnImportFileWarning = txtOnImportFileWarning.SelectedIndex
        m_model.m_OnImportFileOkArg = txtOnImportFileOkArg.Text
        m_model.m_OnImportFileWarningArg = txtOnImportFileWarningArg.Text
        m_model.m_OnImportFailExecute = txtOnImportFailExecute.Text
        m_model.m_OnImportOkExecute = txtOnImportOkExecute.Text
        m_model.m_OnImportWarningExecute = txtOnImportWarningExecute.Text
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        On Error Resume Next
        Call Help_ShowForForm(Me)
        ' Resume Next keeps a help failure from being raised, so it is caught here through Err and
        ' shown.
        If Err.Number <> 0 Then
            Call IW_MsgBx(Err.Description, 0, 0, "", -1)
        End If
    End Sub

    ''' <summary>
    ''' Saving is done by the Closing handler.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Me.Close()
    End Sub
End Class
