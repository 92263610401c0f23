''' <summary>
''' Form for choosing the source of a whole-file import and previewing the matching files. Form_Load
''' sets up the model control, defines the FileName, FilePath and FileContents fields when the input
''' has none, and lists files from SourceFileFirst and SourceFileNext. Editing the source swaps the
''' list for a placeholder node, and clicking the tree rebuilds it.
''' </summary>
Friend Class iwiWhole_frmDesign
    Private m_iwi As iwiWhole
    Private m_impwiz As ImportWizardSDK
    ''' <summary>
    ''' True while Form_Load fills the controls, so setting txtSourceFile.Text there neither writes
    ''' back to the model nor clears the file list.
    ''' </summary>
    Private m_NoUpdates As Boolean
    ''' <summary>
    ''' True when the tree holds only the refresh placeholder instead of file names; Filetree_Click
    ''' uses it to decide whether to rebuild the list.
    ''' </summary>
    Private m_FileListEmpty As Boolean

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Friend Sub ShowForm(ByRef impwiz As IW2019MAIN.ImportWizardSDK)
        m_impwiz = impwiz
        m_iwi = m_impwiz.m_model.Input
        Me.ShowDialog()
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_NoUpdates = True
        Me.WindowState = FormWindowState.Maximized
        HELP_ProviderSetup(Me, HelpProvider1)

        ctlModel_init()

        Me.Text = g_Text("iwiWholeCaption")
        txtHelp.Text = g_Text("iwiWholeHelp")

        txtSourceFile.Text = m_impwiz.m_model.Input.m_SourceFile
        Me.Refresh()

        ' Fields are defined only when the input has none, so a model that already has fields
        ' keeps them.
        If (m_iwi.m_Fields Is Nothing) Then
            ModelSetup()
        End If

        StatusBar1.Text = "Initializing..."
        filetree_init()
        If (Filetree.Nodes.Count > 0) Then Filetree.SelectedNode = Filetree.Nodes.Item(0)
        ctlModel.txtModel_SelectFirstField()
        StatusBar1.Text = ""

        m_NoUpdates = False
    End Sub

    Private Sub ctlModel_init()
        ctlModel.Init(m_impwiz)
        Dim list1 As New ArrayList
        ctlModel.ContextMenuDefinition = list1
        ctlModel.ToolBarDefinition = list1
        ctlModel.txtModel_SelectFirstField()
    End Sub

    Private Sub ModelSetup()
        ' DEFINE the model here.... (the first time)
        m_iwi.m_Fields = Nothing

        ' Each field takes a per-file variable rather than parsed text; FileContents is typed Memo
        ' while the name and path are Text.
        Dim fld As New iwiWhole_Field
        fld.Name = "FileName"
        fld.m_ConvType = iwiBase_Field.ConvTypeEnum.Variable
        fld.m_ConvVariable = iwiBase_Field.ConvVariableEnum.FileName
        fld.m_DataType = "Text"
        m_iwi.Field_Add(fld)

        fld = New iwiWhole_Field
        fld.Name = "FilePath"
        fld.m_ConvType = iwiBase_Field.ConvTypeEnum.Variable
        fld.m_ConvVariable = iwiBase_Field.ConvVariableEnum.FilePath
        fld.m_DataType = "Text"
        m_iwi.Field_Add(fld)

        fld = New iwiWhole_Field
        fld.Name = "FileContents"
        fld.m_ConvType = iwiBase_Field.ConvTypeEnum.Variable
        fld.m_ConvVariable = iwiBase_Field.ConvVariableEnum.FileContents
        fld.m_DataType = "Memo"
        m_iwi.Field_Add(fld)

        ctlModel.txtModel_Init()
    End Sub

    Private Sub txtSourceFile_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSourceFile.TextChanged
        If m_NoUpdates Then Exit Sub
        ' Set the source file in the model.... (this will generate an event to update the control.)
        m_impwiz.m_model.Input.m_SourceFile = txtSourceFile.Text
        ' The placeholder is added only once, and the file list is not rescanned on each
        ' keystroke, only when the tree is clicked.
        If Not m_FileListEmpty Then
            Filetree.Nodes.Clear()
            Filetree.Nodes.Add("Click here to refresh file list")
            m_FileListEmpty = True
        End If
    End Sub

    Private Sub Filetree_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Filetree.Click
        If m_FileListEmpty Then
            filetree_init()
        End If
    End Sub

    Private Sub filetree_init()
        Dim strFileName As String

        ' Load the file list 
        Filetree.Nodes.Clear()
        Filetree.ShowLines = False

        strFileName = m_iwi.SourceFileFirst
        ' A "" result ends the loop, so with no matching files the tree stays empty, yet
        ' m_FileListEmpty is still cleared.
        Do Until strFileName = ""
            If strFileName <> "" Then
                Filetree.Nodes.Add(strFileName)
            End If
            strFileName = m_iwi.SourceFileNext
        Loop

        ' Cleared after a real load, so later clicks on file nodes do not reload the list.
        m_FileListEmpty = False
    End Sub

End Class
