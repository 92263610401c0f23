Option Strict Off
Option Explicit On

''' <summary>
''' The About box: software name, version and, once registered, the licence holder. The form is
''' laid out in code; it has no designer file.
''' </summary>
Friend Class frmSWAbout
    Inherits System.Windows.Forms.Form

    Private WithEvents cmdOk As Button

    Sub New()
        MyBase.New()
        Dim lblName As New Label()
        Dim lblLicense As New Label()
        cmdOk = New Button()

        Me.Text = g_Text("frmAbout_Caption", g_SoftwareName)
        ' The version is the one ImportWizardSDK.App_Version reports.
        lblName.Text = g_SoftwareName & vbNewLine & "Version 14.1.0"
        lblName.Font = New Font(Me.Font, FontStyle.Bold)
        lblName.SetBounds(12, 12, 296, 40)

        ' LIC_RegStr is only shown when registered; unregistered, the line stays empty.
        If LIC_Reg <> 0 Then
            lblLicense.Text = g_Text("frmAbout_LicensedTo") & vbNewLine & LIC_RegStr
        End If
        lblLicense.SetBounds(12, 60, 296, 40)

        cmdOk.Text = g_Text("btnOk")
        cmdOk.SetBounds(233, 108, 75, 23)

        Me.Controls.AddRange(New Control() {lblName, lblLicense, cmdOk})
        Me.AcceptButton = cmdOk
        Me.CancelButton = cmdOk
        Me.ClientSize = New Size(320, 143)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
    End Sub

    Shared Sub Dialog()
        Dim dlg As New frmSWAbout()
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Me.Close()
    End Sub
End Class
