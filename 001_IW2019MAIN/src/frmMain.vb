Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmMain
	Inherits System.Windows.Forms.Form

	' ===============================================================================================================
	' ===============================================================================================================
	' ===============================================================================================================
	' Initialization
	' ===============================================================================================================
	' ===============================================================================================================
	' ===============================================================================================================

    ' The main "system object"
    Dim impwiz As ImportWizardSDK

    ' Whether we are loading the form fields (Form_LoadData)
    ' or responding to user input
    Dim NoUpdates As Boolean
    ''' <summary>
    ''' While True, the TextChanged and CheckedChanged handlers return at once, so filling controls
    ''' from the model does not write the same values back or mark the model dirty. Set it before
    ''' any programmatic assignment to a bound control and clear it afterwards.
    ''' </summary>
    Dim DontUpdateModel As Boolean
    Dim IsDirtyCheck_Inhibit As Boolean

    ' Control arrays
    Dim mnuFileMRUItem() As System.Windows.Forms.MenuItem

    ' Inhibit repeated firing of "write text back into model" events
    ' (use: set in beginning of event handler; test at beginning to see if we already fired)
    Dim m_txtModelFile_noupdates As Boolean

    ' ===============================================================================================================
    ' The model may only be modified if it has no modify password

    Private ReadOnly Property AllowModify() As Boolean
        Get
            ' An empty modify password means the model is editable. Any non-empty value locks
            ' editing.
            Return impwiz.Prop_PasswordModify = ""
        End Get
    End Property

    ' ===============================================================================================================

    Private Sub LangInit()

        ' Set UI strings according to language preference setting.
        ' To avoid user confusion, call this just before showing the form.

        ' IMPORTANT -- If you change one of these, you need to change the contents of
        ' SWLang too.
        On Error Resume Next

        lblModelFile.Text = g_Text("frmMain_ModelFile")
        lblLogFile.Text = g_Text("frmMain_LogFile")
        lblModelDescription.Text = g_Text("frmMain_ModelDescr")
        lblSourceFile.Text = g_Text("frmMain_SourceFile")
        lblWhere.Text = g_Text("frmMain_Filter")
        chkIgnoreConvWarnings.Text = g_Text("frmMain_IgnoreWarn")
        lblOutput.Text = g_Text("frmMain_lblOutput")

        menuFile.Text = g_Text("frmMain_mnuFile")
        cmdExit.Text = g_Text("frmMain_mnuFileExit")
        cmdNewModel.Text = g_Text("frmMain_mnuFileNew")
        cmdOpenModel.Text = g_Text("frmMain_mnuFileOpen")
        cmdModifyModel.Text = g_Text("frmMain_mnuFileModify")
        cmdSaveModel.Text = g_Text("frmMain_mnuFileSave")
        cmdSaveAsModel.Text = g_Text("frmMain_mnuFileSaveAs")

        menuImport.Text = g_Text("frmMain_mnuImport")
        cmdImport.Text = g_Text("frmMain_mnuImportImport")
        cmdPreview.Text = g_Text("frmMain_mnuImportPreview")
        cmdViewLog1.Text = g_Text("frmMain_mnuImportViewLog")
        cmdViewTable1.Text = g_Text("frmMain_mnuImportViewTbl")

        MenuItem2.Text = g_Text("frmMain_mnuOptions")
        mnuChangePassword.Text = g_Text("frmMain_mnuOptionsPwd")
        mnuRegister.Text = g_Text("frmMain_mnuOptionsReg")
        mnuPreferences.Text = g_Text("frmMain_mnuOptionsPref")

        menuHelp.Text = g_Text("frmMain_mnuHelp")
        cmdHelp.Text = g_Text("frmMain_mnuHelpHelp")
        cmdAbout.Text = g_Text("frmMain_mnuHelpAbout")

        ' Toolbar buttons
        barNew.Text = g_Text("frmMain_mnuFileNew")
        barOpen.Text = g_Text("frmMain_mnuFileOpen")
        barSave.Text = g_Text("frmMain_mnuFileSave")
        ' Only this toolbar label has the "&" hotkey markers removed from the menu text.
        barSaveAs.Text = Replace(g_Text("frmMain_mnuFileSaveAs"), "&", "")
        barModify.Text = g_Text("frmMain_mnuFileModify")
        barPreview.Text = g_Text("frmMain_mnuImportPreview")
        barImport.Text = g_Text("frmMain_mnuImport")
        barViewTable.Text = g_Text("frmMain_mnuImportViewTbl")
        barHelp.Text = g_Text("frmMain_mnuHelp")

        ' Tooltips
        ToolTip1.SetToolTip(barHelp, g_Text("frmMain_barHelp_ToolTip"))
        ToolTip1.SetToolTip(barImport, g_Text("frmMain_barImport_ToolTip"))
        ToolTip1.SetToolTip(barPreview, g_Text("frmMain_barPreview_ToolTip"))
        ToolTip1.SetToolTip(barModify, g_Text("frmMain_barModify_ToolTip"))
        ToolTip1.SetToolTip(barSaveAs, g_Text("frmMain_barSaveAs_ToolTip"))
        ToolTip1.SetToolTip(barSave, g_Text("frmMain_barSave_ToolTip"))
        ToolTip1.SetToolTip(barOpen, g_Text("frmMain_barOpen_ToolTip"))
        ToolTip1.SetToolTip(barNew, g_Text("frmMain_barNew_ToolTip"))

        ToolTip1.SetToolTip(cmdViewSource, g_Text("frmMain_cmdViewSource_ToolTip"))
        ToolTip1.SetToolTip(cmdBrowseSource, g_Text("frmMain_cmdBrowseSource_ToolTip"))
        ToolTip1.SetToolTip(cmdViewLog, g_Text("frmMain_cmdViewLog_ToolTip"))
        ToolTip1.SetToolTip(cmdBrowseLog, g_Text("frmMain_cmdBrowseLog_ToolTip"))
        ToolTip1.SetToolTip(cmdWhereEdit, g_Text("frmMain_cmdWhereEdit_ToolTip"))
        ToolTip1.SetToolTip(cmdViewTable, g_Text("frmMain_cmdViewTable_ToolTip"))
        ToolTip1.SetToolTip(barViewTable, g_Text("frmMain_barViewTable_ToolTip"))

        ToolTip1.SetToolTip(cmdAutomation, g_Text("frmMain_cmdAutomation_ToolTip"))

        StatusBar_Clear()

        ' Enterprise licences hide the registration menu item.
        If LIC_IsEnterpriseLicense() Then
            ' If enterprise license, there is no need to register
            mnuRegister.Visible = False
        End If

    End Sub


    ' -------------------------------------------------------------------------------------------------------------
    ' Version for initialization from Add-In.
    ' ----

    Friend Sub Init(ByRef iw As ImportWizardSDK)

        ' Save off the ImportWizardSDK object for ourselves and everybody else; we will need to clear it on shutdown

        Me.impwiz = iw

        ' Set up help

        Call Help_ProviderSetup(Me, HelpProvider1)
        Call Help_ProviderSetTopic(txtOutput, HelpProvider1, "html\output_types.htm")
        Call Help_ProviderSetTopic(PropertyGrid1, HelpProvider1, "html\output_types.htm")

        ' Init for display

        Call ShowInit()

    End Sub


    ' -------------------------------------------------------------------------------------------------------------
    ' Eliminate the huge amount of duplicate code by funnelling both startup methods through the same thing.

    Private Sub ShowInit()

        ' LangInit runs first so labels are localised before any data is shown. MRUtxtDisplay runs
        ' after Form_LoadData and rebuilds the model-file list so the current model is item 0.
        Call LangInit()
        Call Form_LoadData()
        Call MRUmnuDisplay()
        Call MRUtxtDisplay()
        Call Form_SetTitle()

        ' If no model loaded, change the current directory to our Sample directory
        ' so the file browses work right

        If Not impwiz.Model_IsLoaded Then
            ' The second chpath overrides the first when an MRU entry exists. MRU indexes start at
            ' 1, so MRUFile(1) is the first entry.
            chpath(GetPath() & "\Samples")
            If impwiz.MRUFileCount > 0 Then
                chpath(FilePathOnly(impwiz.MRUFile(1)))
            End If
        End If

    End Sub



	' ===============================================================================================================
	' ===============================================================================================================
	' ===============================================================================================================
	' Form Control
	' ===============================================================================================================
	' ===============================================================================================================
	' ===============================================================================================================
	
	' ===============================================================================================================
	' Load the screen from the ImportWizardSDK object
	' ===============================================================================================================
	
    Private Sub Form_LoadData()

        ' Read the ImportWizardSDK object and set the form data; this sets all the controls

        On Error Resume Next

        ' This returns before the suppression flags are set, so the flags are never left stuck at
        ' True.
        If impwiz Is Nothing Then Exit Sub
        DontUpdateModel = True
        m_txtModelFile_noupdates = True

        With impwiz

            If impwiz.Model_IsLoaded Then

                txtModelFile.Text = .Prop_ModelFileName
                txtLogFile.Text = .Prop_LogFileName
                txtModelDescription.Text = .Prop_ModelDescription
                txtSourceFile.Text = .m_model.Input.m_SourceFile
                txtWhere.Text = .Prop_Filter
                chkIgnoreConvWarnings.Checked = .Prop_IgnoreConvWarnings

                ' Set up the import type

                Dim typ() As iwoBase = iwoBase.GetOutputs()
                Dim p As iwoBase
                Dim fname As String = System.IO.Path.GetFileNameWithoutExtension(.Prop_ModelFileName)
                txtOutput.Items.Clear()
                For Each p In typ
                    If impwiz.m_model.Output IsNot Nothing AndAlso p.GetType Is impwiz.m_model.Output.GetType Then
                        txtOutput.Items.Add(impwiz.m_model.Output)
                    Else
                        p.SetDefaults(fname)
                        txtOutput.Items.Add(p)
                    End If
                Next p

                ' txtOutput is Sorted, so index 0 is the first entry in display order, not the
                ' first from GetOutputs. This assignment is made directly because DontUpdateModel
                ' suppresses txtOutput_SelectedIndexChanged, and the model is not marked dirty
                ' here.
                If impwiz.m_model.Output Is Nothing Then
                    txtOutput.SelectedIndex = 0
                    impwiz.m_model.Output = txtOutput.SelectedItem
                Else
                    ' Selection matches the model's own instance, which the loop above placed in
                    ' Items.
                    txtOutput.SelectedItem = impwiz.m_model.Output
                End If

                Call Output_SetupPropertyGrid()

                txtAutomation.Text = impwiz.m_model.OnImportToString()
            Else
                ' With no model loaded, every field is cleared so nothing from the previous model
                ' remains visible.
                txtModelFile.SelectedIndex = -1
                txtLogFile.Text = ""
                txtModelDescription.Text = ""
                txtSourceFile.Text = ""
                chkIgnoreConvWarnings.Checked = False
                txtWhere.Text = ""
                txtOutput.Items.Clear()
                txtOutput.SelectedItem = Nothing
                txtOutput.Text = ""
                PropertyGrid1.SelectedObject = Nothing
                txtAutomation.Text = ""

            End If

        End With


        ' Set the component enable status based on whether a
        ' model is loaded and may be modified

        Dim mlflag As Boolean = impwiz.Model_IsLoaded()
        ' mflag allows editing and requires a loaded model with no modify password. mlflag
        ' requires only a loaded model, so view, preview, import and table actions stay available
        ' on a locked model.
        Dim mflag As Boolean = mlflag And AllowModify
        Dim mclr As System.Drawing.Color
        If mflag Then
            mclr = System.Drawing.SystemColors.Window
        Else
            mclr = System.Drawing.SystemColors.Control
        End If

        txtModelDescription.Enabled = mflag : txtModelDescription.BackColor = mclr
        txtSourceFile.Enabled = mflag : txtSourceFile.BackColor = mclr
        txtLogFile.Enabled = mflag : txtLogFile.BackColor = mclr
        txtWhere.Enabled = mflag : txtWhere.BackColor = mclr

        chkIgnoreConvWarnings.Enabled = mflag
        txtOutput.Enabled = mflag : txtOutput.BackColor = mclr
        PropertyGrid1.Enabled = mflag : PropertyGrid1.ViewBackColor = mclr : PropertyGrid1.Refresh()

        cmdViewLog.Enabled = mlflag
        cmdViewSource.Enabled = mlflag
        cmdPreview.Enabled = mlflag
        cmdViewTable.Enabled = mlflag

        cmdBrowseLog.Enabled = mflag
        cmdBrowseSource.Enabled = mflag
        cmdBrowseLog.Enabled = mflag
        cmdSaveModel.Enabled = mflag
        cmdSaveAsModel.Enabled = mflag
        cmdModifyModel.Enabled = mflag

        cmdImport.Enabled = mlflag
        cmdViewLog1.Enabled = mlflag
        cmdViewTable1.Enabled = mlflag
        ' This depends only on whether a model is loaded, not on AllowModify, so the password
        ' dialog is reachable on a locked model too.
        mnuChangePassword.Enabled = mlflag

        barSave.Enabled = mflag
        barSaveAs.Enabled = mflag
        barModify.Enabled = mflag
        barPreview.Enabled = mlflag
        barImport.Enabled = mlflag
        barViewTable.Enabled = mlflag

        ' -------------------------------------------------------------------------------------------
        ' Special cases for supporting add-ins: the add-in fixes the output type, so hide the
        ' output selection and force the matching output.
        ' -----
        If g_AddinAppExcel IsNot Nothing Then
            txtOutput.Visible = False : txtOutput_Border.Visible = False
            If impwiz.Model_IsLoaded AndAlso TypeOf (impwiz.m_model.Output) IsNot iwoExcel Then
                impwiz.m_model.Output = New iwoExcel()
                impwiz.m_model.Output.SetDefaults(System.IO.Path.GetFileNameWithoutExtension(impwiz.m_model.ModelFile))
                Call Output_SetupPropertyGrid()
            End If
        ElseIf g_AddinAppAccess IsNot Nothing Then
            txtOutput.Visible = False : txtOutput_Border.Visible = False
            If impwiz.Model_IsLoaded AndAlso TypeOf (impwiz.m_model.Output) IsNot iwoAccess Then
                impwiz.m_model.Output = New iwoAccess()
                impwiz.m_model.Output.SetDefaults(System.IO.Path.GetFileNameWithoutExtension(impwiz.m_model.ModelFile))
                Call Output_SetupPropertyGrid()
            End If
        Else
            ' The border label is shown only when the model can be edited.
            txtOutput.Visible = True : txtOutput_Border.Visible = mflag
        End If

        cmdAutomation.Enabled = mlflag

        ' -------------------------------------------------------------------------------------------------------------
        ' Repaint
        Me.Refresh()


        ' Both flags are cleared only after every control has been assigned. Because of On Error
        ' Resume Next, a failing assignment above still reaches this point.
        DontUpdateModel = False
        m_txtModelFile_noupdates = False
    End Sub

    ' ===============================================================================================================
    ' Show the File window mode.  This is the caller-accessible (initial) interface.
    ' ===============================================================================================================

    Friend Function ShowStart() As Boolean
        On Error Resume Next
        ' Initialize the ".show" application form
        Call ShowInit()

        ' Show the form
        Me.Show()

        Return True
    End Function

    ' ===============================================================================================================
    ' Show the File window mode and run the import.  This is the
    ' caller-accessible (initial) "go" menu interface.
    ' ===============================================================================================================

    Friend Function ShowGo() As Integer
        On Error Resume Next
        ' Initialize the ".show" application form
        Call ShowInit()
        ' Import is followed by Close, and the Closing handler skips IsDirtyCheck while this is
        ' True. That way the close is neither prompted nor cancelled after an unattended run.
        IsDirtyCheck_Inhibit = True

        ' Show the form, import, then close it
        If impwiz.Model_IsLoaded Then
            Me.Show()
            ' The form is shown first so the import dialog has a visible owner.
            ShowGo = impwiz.Import_ShowDialog(Me, True)
            Me.Close()

        Else
            ' 2 means no model was loaded. Otherwise the result is the import dialog's, which
            ' is 3 on cancel.
            ShowGo = 2
        End If
    End Function

    ' ===============================================================================================================
    ' These handlers control various forms of closing the application
    ' These must be properly handled if the app is invisible, else we just disappear with no return
    ' ===============================================================================================================

    Private Sub frmMain_Closed(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Be sure to close down any open import processes

        On Error Resume Next
        ' When IsDirtyCheck returns True the close is cancelled, and impwiz stays alive for the
        ' form to continue using.
        If Not IsDirtyCheck_Inhibit Then
            If impwiz.IsDirtyCheck Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' Reached only when the close goes ahead. After this line impwiz is Nothing, so no later
        ' handler on this form can rely on it.
        impwiz.Import_Close()
        impwiz = Nothing

    End Sub


	' ===============================================================================================================
	' Set the caption on a Form that displays things accurately (e.g., demo/registered)
	' ===============================================================================================================

    Private Sub Form_SetTitle()
        On Error Resume Next
        Me.Text = SW_FormCaption()
        Me.Refresh()
    End Sub
	
	' ===============================================================================================================
	' ===============================================================================================================
	' ===============================================================================================================
	' Menu & toolbar handlers
	' ===============================================================================================================
	' ===============================================================================================================
	' ===============================================================================================================
	
	' ---------------------------------------------------------------------------------------------------------------
	' Model control

    Private Sub ModelNew()
        On Error Resume Next
        ' A new model is created only if the current one closes. If ModelClose returns False, for
        ' example when the user keeps unsaved changes, nothing changes.
        If Not ModelClose() Then Exit Sub
        If impwiz.Model_New() = True Then
            Call Form_LoadData()
            Call MRUtxtDisplay()
            txtModelFile.Focus()
        End If
    End Sub

    Private Sub ModelOpen(Optional ByVal fn As String = "")
        ' fn : open this named file [optional].  If not specified, open open dialog.
        On Error Resume Next
        If impwiz.Model_Open(fn) = True Then
            Call Form_LoadData()
            Call MRUmnuDisplay()
            Call MRUtxtDisplay()
            txtModelFile.Focus()
        End If
    End Sub

    Private Function ModelClose() As Boolean
        On Error Resume Next
        ' On a refused close the form is left untouched and the caller must abort.
        If Not impwiz.Model_Close() Then Return False
        Call Form_LoadData()
        Call MRUtxtDisplay()
        txtModelFile.Focus()
        Return True
    End Function

    Friend Sub mnuFileMRUItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Item k shows MRUFile(k). Item 0 is the separator and never gets a file.
        Dim Index As Integer = CInt(CType(eventSender, System.Windows.Forms.MenuItem).Tag)
        Call ModelOpen(impwiz.MRUFile(Index))
    End Sub

    Private Sub ModelModify()
        ' Can get here from button or mnu --> be sure to update the other side too
        On Error Resume Next
        If AllowModify Then
            Call StatusBar_Clear()
            impwiz.Model_Modify()
            Call Form_LoadData()
        End If
    End Sub

    Private Sub ModelSave()
        On Error Resume Next
        Call StatusBar_Clear()
        If impwiz.Model_Save(impwiz.Prop_ModelFileName()) Then
            Call MRUmnuDisplay()
            Call MRUtxtDisplay()
        End If
        Call Form_LoadData()
    End Sub

    Private Sub ModelSaveAs()
        On Error Resume Next
        Call StatusBar_Clear()
        If impwiz.Model_SaveDialog(impwiz.Prop_ModelFileName()) Then
            Call MRUmnuDisplay()
            Call MRUtxtDisplay()
        End If
        Call Form_LoadData()
    End Sub


	' ---------------------------------------------------------------------------------------------------------------
	' File name sets

    Private Sub MRU_init()
        ' Set all the indicies etc if they aren't set up yet
        If mnuFileMRUItem Is Nothing Then
            ' The array is built and the handlers are attached only once, guarded by the Nothing
            ' check. Attaching them again would make each click open the file once per attachment.
            mnuFileMRUItem = New System.Windows.Forms.MenuItem() {_mnuFileMRUItem_0, _mnuFileMRUItem_1, _mnuFileMRUItem_2, _mnuFileMRUItem_3, _mnuFileMRUItem_4, _mnuFileMRUItem_5, _mnuFileMRUItem_6, _mnuFileMRUItem_7, _mnuFileMRUItem_8}
            Dim Index As Integer
            For Index = 0 To mnuFileMRUItem.Length - 1
                ' Tag holds the array index, and mnuFileMRUItem_Click uses it directly as the
                ' MRUFile index.
                mnuFileMRUItem(Index).Tag = Index
                AddHandler mnuFileMRUItem(Index).Click, New System.EventHandler(AddressOf mnuFileMRUItem_Click)
                AddHandler mnuFileMRUItem(Index).Popup, New System.EventHandler(AddressOf mnuFileMRUItem_Click)
            Next Index
        End If
    End Sub

    Private Sub MRUmnuDisplay()
        On Error Resume Next
        ' We have a lot of dependencies here until everything is initialized and hooked up
        MRU_init()
        ' Items 1 to 8 carry files, so at most 8 entries can be shown. For example, with 3 files,
        ' items 1 to 3 are shown, items 4 to 8 are hidden, and the separator is visible.
        Dim nListLimit As Integer = impwiz.MRUFileCount
        Dim Index As Integer
        Dim nCtrlArray As Integer = mnuFileMRUItem.Length
        ' Item 0 is the separator; the others get the hotkey shortcut prefix
        mnuFileMRUItem(0).Text = "-"
        For Index = 1 To nListLimit
            ' This gives labels such as "&2 orders.txt", where 2 is the menu hotkey and only the
            ' file name part is shown.
            mnuFileMRUItem(Index).Text = "&" & Index & " " & MRU_GetFilename(impwiz.MRUFile(Index))
            mnuFileMRUItem(Index).Visible = True
        Next Index
        ' Hide the rest
        For Index = nListLimit + 1 To nCtrlArray - 1
            mnuFileMRUItem(Index).Visible = False
        Next Index
        ' Hide the MRU menu separator in case there are no MRU files
        mnuFileMRUItem(0).Visible = nListLimit > 0

    End Sub

    Private Sub MRUtxtDisplay()
        On Error Resume Next
        ' This also sets the current file

        ' Signal to modules for updating that we should not take text entry events from the list box
        m_txtModelFile_noupdates = True
        Dim nListLimit As Integer = impwiz.MRUFileCount()

        ' Load the entries
        txtModelFile.Items.Clear()
        If impwiz.Model_IsLoaded Then
            ' Model -- full name
            txtModelFile.Items.Add(impwiz.Prop_ModelFileName)
        End If
        Dim Index As Integer
        For Index = 1 To nListLimit
            ' The current model was already added as the first entry, so it is skipped here to
            ' avoid listing it twice.
            If impwiz.Prop_ModelFileName <> impwiz.MRUFile(Index) Then txtModelFile.Items.Add(impwiz.MRUFile(Index))
        Next

        ' Select the indicated filename which is the first one if we have a model loaded, and none if not
        If impwiz.Model_IsLoaded Then
            ' Index 0 is the current model added above.
            txtModelFile.SelectedIndex = 0
        Else
            txtModelFile.SelectedIndex = -1
        End If

        m_txtModelFile_noupdates = False
    End Sub


    Private Function MRU_GetFilename(ByRef Filename As String) As String
        ' Extract JUST the filename portion of the fully qualified filename

        On Error Resume Next
        Dim Index As Integer
        ' This scans backwards for the last "\" or "/". If none is found, the loop ends with Index
        ' 0 and the whole string is returned. For example, "C:\Models\a.txt" gives "a.txt" and
        ' "a.txt" stays "a.txt".
        For Index = Len(Filename) To 1 Step -1
            If Mid(Filename, Index, 1) = "\" Or Mid(Filename, Index, 1) = "/" Then Exit For
        Next
        MRU_GetFilename = Mid(Filename, Index + 1)
    End Function

	' ---------------------------------------------------------------------------------------------------------------
	' Pressing buttons
	
    Private Sub cmdBrowseSource_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseSource.Click
        ' Browse a source for use
        Dim nw As String
        On Error Resume Next
        With impwiz
            nw = .Dialog_SourceFile()
            If nw <> "" Then
                .Prop_SourceFileName = nw
                ' The text box is set with updates suppressed because the model already holds the
                ' new name from the line above.
                DontUpdateModel = True
                txtSourceFile.Text = .Prop_SourceFileName
                DontUpdateModel = False
            End If
        End With
    End Sub

    Private Sub cmdViewSource_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdViewSource.Click
        ' View the source file

        On Error Resume Next
        ImportWizardSDK.Dialog_FileEditor(txtSourceFile.Text)
    End Sub

    Friend Sub cmdNewModel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewModel.Popup, barNew.Click, cmdNewModel.Click
        ' Set up for a completely new project

        On Error Resume Next
        Call ModelNew()
    End Sub

    Friend Sub cmdOpenModel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpenModel.Popup, barOpen.Click, cmdOpenModel.Click
        ' Open a saved prompt

        On Error Resume Next
        Call ModelOpen()
    End Sub

    Friend Sub cmdModifyModel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdModifyModel.Popup, barModify.Click, cmdModifyModel.Click
        ' Modify a saved prompt

        On Error Resume Next
        Call ModelModify()
        ' This is set even when ModelModify did nothing because the model has a modify password.
        impwiz.Model_IsDirty = True
    End Sub

    Friend Sub cmdSaveModel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveModel.Popup, barSave.Click, cmdSaveModel.Click
        ' Save a project that I already have a name for

        On Error Resume Next
        Call ModelSave()
    End Sub

    Friend Sub cmdSaveAsModel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveAsModel.Popup, barSaveAs.Click, cmdSaveAsModel.Click
        ' Save a project that I want a new name for

        On Error Resume Next
        Call ModelSaveAs()
    End Sub


    Friend Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles barHelp.Click, cmdHelp.Click, cmdHelp.Popup
        ' Display help
        On Error Resume Next
        Call Help_ShowToc(Me)
    End Sub

    Friend Sub cmdRegister_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRegister.Click
        ' Display the licensing dialog
        On Error Resume Next
        Call frmSWRegister.Dialog()
        Call Form_SetTitle()
    End Sub

    Friend Sub cmdAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAbout.Popup, cmdAbout.Click
        ' Display the about dialog
        On Error Resume Next
        Call frmSWAbout.Dialog()
        Call Form_SetTitle()
    End Sub

    Friend Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Popup, cmdExit.Click
        ' Get out of here
        On Error Resume Next
        Me.Close()
    End Sub

    Friend Sub cmdImport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdImport.Click, barImport.Click, cmdImport.Popup
        Call Import()
    End Sub

    Friend Sub cmdViewlog1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdViewLog1.Click, cmdViewLog1.Popup
        ' View the log file
        On Error Resume Next
        ' This uses the same handler as the toolbar button so both read txtLogFile.
        Call cmdViewLog_Click(cmdViewLog, New System.EventArgs())
    End Sub

    Private Sub cmdBrowseLog_Click(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseLog.Click
        On Error Resume Next
        Dim OpenFileDialog1 As New System.Windows.Forms.OpenFileDialog
        With OpenFileDialog1
            .Title = g_Text("frmMain_SelectLogFile")
            .Filter = "Log Files (*.log)|*.log|Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
            .FileName() = impwiz.Prop_LogFileName()
            ' The user may name a log file or folder that does not exist yet.
            .CheckFileExists = False
            .CheckPathExists = False

            ' Any result other than Cancel is taken as acceptance.
            If .ShowDialog() <> System.Windows.Forms.DialogResult.Cancel Then
                ' If OK was pressed
                NoUpdates = True
                txtLogFile.Text = .FileName
                impwiz.Prop_LogFileName() = .FileName
                NoUpdates = False
            End If
        End With
    End Sub

    Private Sub cmdViewLog_Click(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles cmdViewLog.Click
        ' View the log
        On Error Resume Next
        ImportWizardSDK.Dialog_FileEditor(txtLogFile.Text)
    End Sub

    Friend Sub cmdPreview_Click(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles barPreview.Click, cmdPreview.Click, cmdPreview.Popup
        ' Show the preview table
        On Error Resume Next
        impwiz.Dialog_PreviewImport(Me)
    End Sub

    Private Sub mnuChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChangePassword.Click
        frmPasswordChange.Dialog(Me.impwiz)
        ' A password change can alter AllowModify, so the enable states are recomputed.
        Call Form_LoadData()
    End Sub


    Friend Sub cmdViewtable_Click(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles cmdViewTable1.Click, cmdViewTable.Click, barViewTable.Click
        ' Show the output table
        On Error Resume Next
        impwiz.Dialog_ViewTable()
    End Sub


    Private Sub cmdWhereEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWhereEdit.Click
        ' Set the "where" property
        On Error Resume Next
        ' The dialog is given the current filter text.
        Call frmEditFormula.DialogFilter(impwiz, txtWhere.Text)
    End Sub

    Private Sub mnuPreferences_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPreferences.Click
        On Error Resume Next
        impwiz.Dialog_Preferences()

    End Sub

	' ---------------------------------------------------------------------------------------------------------------
	' Edit field events


    Private Sub txtModelFile_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtModelFile.SelectedIndexChanged
        ' Changing the combobox model file name selects a new model
        '     or just fires the drop down menu with no change in selection
        On Error Resume Next
        ' This is skipped during programmatic list rebuilding. Otherwise any selection change
        ' reopens the chosen model file.
        If m_txtModelFile_noupdates Then Exit Sub
        Call ModelOpen(txtModelFile.Text)
    End Sub

    Private Sub txtModelFile_DropDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtModelFile.DropDown
        ' Drop down: reload the list of model files

        Call MRUtxtDisplay()
    End Sub

    Private Sub txtModelFile_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtModelFile.Leave
        ' Losing focus: if the value is changed but not selected, reset it to the active one
        On Error Resume Next
        ' Text the user changed but did not select is dropped in favour of the active model's
        ' name.
        txtModelFile.Text = impwiz.Prop_ModelFileName()
    End Sub

    Private Sub txtModelDescription_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtModelDescription.TextChanged
        On Error Resume Next
        If DontUpdateModel Then Exit Sub
        impwiz.Prop_ModelDescription = txtModelDescription.Text
    End Sub

    Private Sub txtSourceFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSourceFile.TextChanged
        On Error Resume Next
        If DontUpdateModel Then Exit Sub
        impwiz.Prop_SourceFileName = txtSourceFile.Text
    End Sub

    Private Sub txtLogFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLogFile.TextChanged
        On Error Resume Next
        If DontUpdateModel Then Exit Sub
        impwiz.Prop_LogFileName = txtLogFile.Text
    End Sub

    Private Sub txtWhere_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWhere.TextChanged
        On Error Resume Next
        If DontUpdateModel Then Exit Sub
        impwiz.Prop_Filter = txtWhere.Text
    End Sub

    Private Sub chkIgnoreConvWarnings_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIgnoreConvWarnings.CheckedChanged
        On Error Resume Next
        If DontUpdateModel Then Exit Sub
        impwiz.Prop_IgnoreConvWarnings = chkIgnoreConvWarnings.Checked
    End Sub

    Private Sub txtOutput_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOutput.SelectedIndexChanged
        On Error Resume Next
        If DontUpdateModel Then Exit Sub
        ' The instance kept in the list becomes the model's output. Its settings therefore remain
        ' while switching between types until Form_LoadData rebuilds the list.
        impwiz.m_model.Output = txtOutput.SelectedItem
        Call Output_SetupPropertyGrid()
        impwiz.Model_IsDirty = True
    End Sub

	' ---------------------------------------------------------------------------------------------------------------
	' Property grid

    Private Sub Output_SetupPropertyGrid()
        ' Put the output settings into the property grid
        impwiz.m_model.Output.PropertyBag.m_Control = Me
        impwiz.m_model.Output.m_impwiz = impwiz
        PropertyGrid1.SelectedObject = impwiz.m_model.Output.PropertyBag
        PropertyGrid1.Refresh()

    End Sub


	' ---------------------------------------------------------------------------------------------------------------
	' Beginning the import process

	
	Friend Function Import() As Integer
        ' Begin the import process
        ' Return 3 if cancel
        Import = impwiz.Import_ShowDialog(Me, False)

    End Function
	
	' ---------------------------------------------------------------------------------------------------------------
	' Status bar
	
    Private Sub StatusBar_Clear()
        If StatusBar1.Panels.Count > 0 Then StatusBar1.Panels.Item(0).Text = ""
    End Sub

	' ---------------------------------------------------------------------------------------------------------------
	' Automation code
	
    Private Sub cmdAutomation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAutomation.Click
        On Error Resume Next

        ' The dialog works on the model object itself, not a copy.
        Dim new_f As New frmAutomation
        new_f.m_model = impwiz.m_model
        new_f.ShowDialog(Me)
        new_f.Dispose()

        ' If the code changed, change it
        Dim str As String = impwiz.m_model.OnImportToString()
        ' The model is marked dirty only when the automation text actually changed.
        If txtAutomation.Text <> str Then
            txtAutomation.Text = str
            impwiz.Model_IsDirty = True
        End If

    End Sub

End Class
