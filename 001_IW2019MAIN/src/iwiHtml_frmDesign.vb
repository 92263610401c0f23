' Sets up an HTML table import for the import wizard passed to ShowForm, using and editing the
' input settings of the wizard's model. On load, the form fills the field-name controls from those
' settings, creates a feeder, wires the model and file-selection controls to that feeder, and
' lists the document's tables in the tree. Selecting a table shows a preview of its rows in the
' grid. Build stores the selected table's index and reloads data through the file control, and the
' checkbox controls whether HTML tags are stripped. The m_dontupdate flag stops change handlers
' from writing back while the controls are being filled in code.
Partial Friend Class iwiHtml_frmDesign : Inherits System.Windows.Forms.Form
    Private m_iwi As iwiHtml

    Private m_impwiz As ImportWizardSDK
    Private m_dontupdate As Boolean

    Private m_Feeder As iwiHtml_Feeder
    Private m_ColumnNames As New ArrayList

    Friend Sub New()
        InitializeComponent()
    End Sub

    Friend Sub ShowForm(ByRef impwiz As ImportWizardSDK)
        m_impwiz = impwiz
        m_iwi = m_impwiz.m_model.Input
        ShowDialog()
    End Sub


    Private Sub iwiHtml_frmDesign_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.WindowState = FormWindowState.Maximized

        Help_ProviderSetup(Me, Me.HelpProvider1)

        Me.Text = g_Text("iwiHtmlCaption")
        txtHelp.Text = g_Text("iwiHtmlHelp")

        ' The flag is raised so that setting these controls does not write the same values back to
        ' the settings, or refresh anything before the feeder and file control are set up.
        m_dontupdate = True
        txtStripTags.Checked = True

        txtFieldNameLine.Value = m_iwi.m_FieldNameLine
        txtFieldNameChars.SelectedIndex = m_iwi.m_FieldNameChars
        txtFieldNameCase.SelectedIndex = m_iwi.m_FieldNameCase
        m_dontupdate = False

        m_Feeder = New iwiHtml_Feeder
        ctlModel.Init(m_impwiz, True)
        ctlFile.FileSel_Init(Me.ctlModel, m_iwi, m_Feeder)

        m_Feeder.Designer_LoadTreeViewWithTables(Me.TreeView1)

        ' If no first field could be selected, the model node itself is selected instead.
        ctlModel.txtModel_SelectFirstField()
        If (ctlModel.txtModel.SelectedNode Is Nothing) Then
            ctlModel.txtModel_SelectModel()
        End If
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        TablePreview_Refresh()
    End Sub

    Private Sub TablePreview_Refresh()

        If (TreeView1.SelectedNode Is Nothing) Then Exit Sub
        If Not (TypeOf TreeView1.SelectedNode.Tag Is iwiHtml_Feeder.IWImportHTMLtbl_type) Then Exit Sub

        Dim tbl As iwiHtml_Feeder.IWImportHTMLtbl_type = TreeView1.SelectedNode.Tag

        m_Feeder.tbl_NextRowInit(tbl.Index, 1000, iwiHtml_Feeder.EmbeddedTableMode.Design)
        Dim dt As New DataTable

        Dim ff() As String = Nothing
        Dim fc As Integer
        Dim fci As Integer = 0
        Dim pIndex As Integer
        m_ColumnNames = New ArrayList

        Do While m_Feeder.tbl_NextRow(ff, fc)

            ' Columns grow as wider rows appear, and fci counts the columns already added. For
            ' example, a first row of 2 fields adds "1: Field1" and "2: Field2". A later row of 4
            ' fields then adds only columns 3 and 4.
            If (fci < fc) Then
                For pIndex = fci To (fc - 1)

                    dt.Columns.Add((pIndex + 1) & ": " & "Field" & (pIndex + 1), GetType(String))
                    m_ColumnNames.Add("Field" & pIndex + 1)

                Next
                fci = fc
            End If

            If txtStripTags.Checked Then
                For pIndex = 0 To fc - 1

                    ff(pIndex) = StripTags(ff(pIndex))

                Next
            End If

            ' This trims ff to exactly fc entries so the row gets only this row's values. A row
            ' shorter than the grid leaves its remaining cells at their default.
            ReDim Preserve ff(0 To fc - 1)
            dt.Rows.Add(ff)

        Loop

        basTools.DataGrid_LoadDataTable(Me.DataGridPreview, dt)

    End Sub

    ''' <summary>
    ''' Both the design preview and the file control's data are reloaded, so the new strip setting
    ''' applies to each.
    ''' </summary>
    Private Sub txtStripTags_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStripTags.CheckedChanged
        If m_dontupdate Then Exit Sub
        TablePreview_Refresh()
        If Not ctlFile Is Nothing Then
            ctlFile.FileSel_Load(False)
        End If
    End Sub

    Private Sub txtFieldnamesLineno_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFieldNameLine.ValueChanged
        On Error Resume Next
        ' Changes are ignored while Load is filling the controls. Otherwise the value goes
        ' straight into the import settings.
        If m_dontupdate Then Exit Sub
        m_iwi.m_FieldNameLine = txtFieldNameLine.Value
    End Sub

    Private Sub txtFieldNameChars_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFieldNameChars.SelectedIndexChanged
        On Error Resume Next
        If m_dontupdate Then Exit Sub
        m_iwi.m_FieldNameChars = txtFieldNameChars.SelectedIndex
    End Sub

    Private Sub txtFieldNameCase_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFieldNameCase.SelectedIndexChanged
        On Error Resume Next
        If m_dontupdate Then Exit Sub
        m_iwi.m_FieldNameCase = txtFieldNameCase.SelectedIndex
    End Sub

    Private Sub cmdBuild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuild.Click

        If (TreeView1.SelectedNode Is Nothing) Then Exit Sub
        If Not (TypeOf TreeView1.SelectedNode.Tag Is iwiHtml_Feeder.IWImportHTMLtbl_type) Then Exit Sub
        Dim tbl As iwiHtml_Feeder.IWImportHTMLtbl_type = TreeView1.SelectedNode.Tag
        m_iwi.m_HTMLTableNo = tbl.Index

        ' The field-name line number is copied into the skip count before the load, so the loaded
        ' data skips that many lines.
        m_iwi.m_SkipNumLines = m_iwi.m_FieldNameLine
        ctlFile.FileSel_Load(True)
    End Sub

    ''' <summary>
    ''' Runs when the file control has loaded its table. If stripping is on, every cell of every row
    ''' is replaced in place with its tag-stripped text.
    ''' </summary>
    Private Sub ctlFile_aaDataTableLoaded(ByRef dt As System.Data.DataTable) Handles ctlFile.aaDataTableLoaded

        If txtStripTags.Checked Then

            Dim maxindex As Integer
            maxindex = dt.Columns.Count - 1
            For Each dr As DataRow In dt.Rows
                Dim colindex As Integer
                For colindex = 0 To maxindex
                    dr(colindex) = StripTags(dr(colindex))
                Next
            Next
        End If
    End Sub
End Class
