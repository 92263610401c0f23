' Form for designing how a delimited text file is split into fields. ShowForm must run first: it
' stores the wizard, takes its model's Input as the delimited settings, then opens the form
' modally, which triggers Form_Load. Form_Load may guess the delimiter and text qualifier from a
' source file, then copies the settings into the controls. The m_dontupdate flag blocks write-back
' from control events until loading ends. After that, delimiter and qualifier edits update the
' settings and reload ctlFile at once, while field-name options are only stored until Apply
' reloads it.
Partial Friend Class iwiDelim_frmDesign
    Private m_iwi As iwiDelim
    Dim m_impwiz As ImportWizardSDK

    ''' <summary>
    ''' Starts True so change events fired while controls are filled are ignored; Form_Load clears
    ''' it only as its last step.
    ''' </summary>
    Dim m_dontupdate As Boolean = True
    Dim m_txtModel_mnu As System.Windows.Forms.ContextMenu
    Dim m_txtModel_mnuDefinition As clsFormDesign

    Friend Sub ShowForm(ByRef impwiz As ImportWizardSDK)
        On Error Resume Next

        m_impwiz = impwiz
        m_iwi = m_impwiz.m_model.Input
        Me.ShowDialog()
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        m_dontupdate = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

        Help_ProviderSetup(Me, Me.HelpProvider1)
        Me.Text = g_Text("iwiDelimCaption")
        txtHelp.Text = g_Text("iwiDelimHelp")

        ctlModel.Init(m_impwiz, True)
        ' The guess runs only when neither fields nor markers exist yet, so an existing design
        ' keeps its settings.
        If (m_iwi.Fields Is Nothing) And (m_iwi.Markers Is Nothing) Then
            Dim sFilename As String
            sFilename = m_iwi.SourceFileFirstCanOpen
            ' An empty name means no listed source file could be opened, so the user is asked, and
            ' the chosen file becomes the source file.
            If (sFilename = "") Then
                sFilename = m_iwi.SourceFileFirstCanOpen_OrDialog()
                If (sFilename <> "") Then
                    m_iwi.m_SourceFile = sFilename
                End If
            End If

            If (sFilename <> "") Then
                Dim feeder As New iwiDelim_Feeder
                feeder.m_iwi = m_iwi
                feeder.Init()
                feeder.Designer_GuessDelim(sFilename, m_iwi.m_Delimiter_FR, m_iwi.m_TextQualifier_FR)
            End If

        End If

        ' Whatever delimiter and qualifier the guess left in the settings is shown here.
        txtDelimiter.Text = m_iwi.m_Delimiter_FR
        txtTextQual.Text = m_iwi.m_TextQualifier_FR

        txtFieldNameLine.Value = m_iwi.m_FieldNameLine
        txtFieldNameChars.SelectedIndex = m_iwi.m_FieldNameChars
        txtFieldNameCase.SelectedIndex = m_iwi.m_FieldNameCase

        ctlFile.FileSel_Init(ctlModel, m_iwi, New iwiDelim_Feeder)
        ctlModel.txtModel_SelectFirstField()
        m_dontupdate = False


    End Sub

    Private Sub cmdApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        On Error Resume Next
        m_iwi.m_SkipNumLines = m_iwi.m_FieldNameLine
        ctlFile.FileSel_Load(True)

    End Sub

    Private Sub txtDelimiter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelimiter.SelectedIndexChanged, txtDelimiter.TextChanged
        On Error Resume Next
        If m_dontupdate = True Then Exit Sub
        m_iwi.m_Delimiter_FR = txtDelimiter.Text
        ' Only delimiter and qualifier edits reload ctlFile straight away; the field-name handlers
        ' below just store their values.
        ctlFile.FileSel_Load(False)

    End Sub

    Private Sub txtTextQual_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTextQual.SelectedIndexChanged, txtTextQual.TextChanged
        On Error Resume Next
        If m_dontupdate = True Then Exit Sub
        m_iwi.m_TextQualifier_FR = txtTextQual.Text
        ctlFile.FileSel_Load(False)

    End Sub

    Private Sub txtFieldnamesLineno_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFieldNameLine.ValueChanged
        On Error Resume Next
        If m_dontupdate = True Then Exit Sub
        m_iwi.m_FieldNameLine = txtFieldNameLine.Value
    End Sub

    Private Sub txtFieldNameChars_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFieldNameChars.SelectedIndexChanged
        On Error Resume Next
        If m_dontupdate = True Then Exit Sub
        m_iwi.m_FieldNameChars = txtFieldNameChars.SelectedIndex
    End Sub

    Private Sub txtFieldNameCase_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFieldNameCase.SelectedIndexChanged
        On Error Resume Next
        If m_dontupdate = True Then Exit Sub
        m_iwi.m_FieldNameCase = txtFieldNameCase.SelectedIndex
    End Sub

End Class
