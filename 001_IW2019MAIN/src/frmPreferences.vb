''' <summary>
''' Shows a modal preferences form whose captions come from g_Text and whose controls mirror entries
''' in SW_Prefs. Dialog builds the form, loads the editor path, five boolean flags and a font
''' summary into it, and shows it. When the form closes, Dialog copies the controls back into
''' SW_Prefs and calls SW_PrefsSave. The font button writes FontName and FontSize into SW_Prefs
''' directly while the form is open, so those two entries reach storage through the same save in
''' Dialog.
''' </summary>
Friend Class frmPreferences
    Inherits System.Windows.Forms.Form
    Friend Shared Sub Dialog()
        Dim frmPreferences_Alias As New IW2019MAIN.frmPreferences

        frmPreferences_Alias.Button1.Text = g_Text("btnOk")

        frmPreferences_Alias.Text = g_Text("frmPrefs_title")
        frmPreferences_Alias.Label1.Text = g_Text("frmPrefs_Label1")
        frmPreferences_Alias.Label3.Text = g_Text("frmPrefs_Label3")
        frmPreferences_Alias.GroupBox1.Text = g_Text("frmPrefs_GroupBox1")
        frmPreferences_Alias.chkViewTable.Text = g_Text("frmPrefs_chkViewTable")
        frmPreferences_Alias.chkCloseWindow.Text = g_Text("frmPrefs_chkCloseWindow")
        frmPreferences_Alias.GroupBox2.Text = g_Text("frmPrefs_GroupBox2")
        frmPreferences_Alias.chkAutoUpdate.Text = g_Text("frmPrefs_chkAutoUpdate")
        frmPreferences_Alias.chkAutoError.Text = g_Text("frmPrefs_chkAutoError")
        frmPreferences_Alias.chkAutoUsage.Text = g_Text("frmPrefs_chkAutoUsage")
        frmPreferences_Alias.Label2.Text = g_Text("frmPrefs_Label2")

        frmPreferences_Alias.txtEditor.Text = SW_Prefs.Item("Editor")
        frmPreferences_Alias.chkCloseWindow.Checked = SW_PrefBool("frmImport_OnCompleteClose")
        frmPreferences_Alias.chkViewTable.Checked = SW_PrefBool("frmImport_OnCompleteViewTable")
        frmPreferences_Alias.chkAutoUpdate.Checked = SW_PrefBool("AutoUpdate")
        frmPreferences_Alias.chkAutoError.Checked = SW_PrefBool("AutoError")
        frmPreferences_Alias.chkAutoUsage.Checked = SW_PrefBool("AutoUsage")
        ' txtFont only displays the font; Dialog never reads it back, because cmdFont_Click has
        ' already stored the name and size.
        frmPreferences_Alias.txtFont.Text = SW_Prefs.Item("FontName") & " " & SW_Prefs.Item("FontSize")
        ' ShowDialog blocks until the form closes, and the write-back below runs whatever result
        ' it returns.
        frmPreferences_Alias.ShowDialog()

        SW_PrefBoolSet("frmImport_OnCompleteClose", frmPreferences_Alias.chkCloseWindow.Checked)
        SW_PrefBoolSet("frmImport_OnCompleteViewTable", frmPreferences_Alias.chkViewTable.Checked)
        SW_PrefBoolSet("AutoUpdate", frmPreferences_Alias.chkAutoUpdate.Checked)
        SW_PrefBoolSet("AutoError", frmPreferences_Alias.chkAutoError.Checked)
        SW_PrefBoolSet("AutoUsage", frmPreferences_Alias.chkAutoUsage.Checked)
        SW_Prefs.Item("Editor") = frmPreferences_Alias.txtEditor.Text
        SW_PrefsSave()
        ' The form is disposed only after its controls have been read, because ShowDialog leaves a
        ' closed modal form undisposed.
        frmPreferences_Alias.Dispose()
    End Sub
    Private Sub cmdFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFont.Click
        ' If the stored name or size cannot build a Font, for example a non-numeric FontSize, the
        ' failing line is skipped and the dialog opens with its default font.
        On Error Resume Next
        Dim O As FontDialog
        O = New FontDialog
        With O
            .AllowScriptChange = True
            .AllowSimulations = True
            .AllowVectorFonts = True
            .AllowVerticalFonts = False
            .FixedPitchOnly = True
            .FontMustExist = True
            .ScriptsOnly = True
            .ShowApply = False
            .ShowColor = False
            .ShowEffects = False
            .ShowHelp = False
            .Font = New System.Drawing.Font(SW_Prefs.Item("FontName"), CType(SW_Prefs.Item("FontSize"), Single), System.Drawing.FontStyle.Regular)
        End With
        If (O.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then
            SW_Prefs.Item("FontName") = O.Font.Name
            SW_Prefs.Item("FontSize") = O.Font.Size
            ' A chosen Courier New at size 10 shows as "Courier New 10".
            txtFont.Text = SW_Prefs.Item("FontName") & " " & SW_Prefs.Item("FontSize")
        End If
    End Sub
End Class
