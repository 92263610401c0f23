''' <summary>
''' Lets the user design a fixed-width import by pointing at a sample of the source file. Up to
''' 100000 lines are read through an iwiFixed_Feeder into a buffer and shown in the FileSel viewer
''' beside the ctlModel tree of markers and fields. Selecting text creates a field, or with Ctrl
''' moves the active one, and the field's line is stored as an offset from the nearest active-marker
''' match. Right-clicking a line creates a marker from its text. Each viewer redraw raises
''' aaHighlightReload, which rescans the lines around the view for the active marker and places the
''' active field relative to each match.
''' </summary>
Friend Class iwiFixed_frmDesign
    Inherits System.Windows.Forms.Form
    Private m_iwi As iwiFixed

    Private m_impwiz As ImportWizardSDK
    Private m_SourceFile As String
    Private m_Feeder As iwiFixed_Feeder
    Private m_Buf As iwiBaseMrk_Buf
    Private m_FileLineCount As Integer
    ''' <summary>
    ''' Line numbers of the active-marker matches found by the last highlight reload; it has room
    ''' for one entry for each of the at most 100000 loaded lines.
    ''' </summary>
    Private m_MarkerMatchLine(100000) As Integer
    Private m_MarkerMatchLineCount As Integer

    Friend Sub ShowForm(ByRef impwiz As ImportWizardSDK)
        m_impwiz = impwiz
        m_iwi = m_impwiz.m_model.Input
        ' A model with neither markers nor fields is given one marker before the dialog opens; a
        ' model that already has either is left as it is.
        If m_iwi.m_Markers Is Nothing And m_iwi.m_Fields Is Nothing Then
            m_iwi.Marker_Add(Nothing)
        End If
        Me.ShowDialog()
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Call Help_ProviderSetup(Me, Me.HelpProvider1)

        Me.Text = g_Text("iwiFixedCaption")         'iwiFixed
        txtHelp.Text = g_Text("iwiFixedHelp")       'This dialog...


        Label3.Text = g_Text("iwiFixed_Label3")     'Source File  -  Select text to create field  - Right Click to create marker
        Label8.Text = g_Text("iwiFixed_Label8")     'Marker Characters:
        Label10.Text = g_Text("iwiFixed_Label10")   ' matches non-space
        Label11.Text = g_Text("iwiFixed_Label11")   ' matches A-Z
        Label13.Text = g_Text("iwiFixed_Label13")   ' matches 0-9
        Label15.Text = g_Text("iwiFixed_Label15")   ' matches space
        Label6.Text = g_Text("iwiFixed_Label6")     'Color coding:
        Label1.Text = g_Text("iwiFixed_Label1")     'Current Marker
        Label4.Text = g_Text("iwiFixed_Label4")     'Current Field
        Label5.Text = g_Text("iwiFixed_Label5")     'Discarded Line
        Label7.Text = g_Text("iwiFixed_Label7")     'Remainder


        Call ctlModel_init()
        Me.Refresh()

        Call FileSel.FileSel_Init(Me.ctlModel, m_iwi)
        ' The file shown is the input's first source file that can be opened, or else one the user
        ' picks in a dialog.
        m_SourceFile = m_iwi.SourceFileFirstCanOpen_OrDialog
        Call FileSel_Init()

        Call ctlModel.txtModel_SelectFirstField()

    End Sub

    Private Sub ctlModel_init()
        Call Me.ctlModel.Init(m_impwiz, True)
        Call Me.ctlModel.txtModel_SelectFirstField()
    End Sub

    Private Sub FileSel_Init()
        On Error Resume Next
        Dim x As Integer
        Dim f As System.Drawing.Font = CType(Control.DefaultFont.Clone(), System.Drawing.Font)
        Me.Cursor = Windows.Forms.Cursors.WaitCursor

        Me.FileSel.lblMsg.Visible = True
        Me.Refresh()

        'Convert the file into a string array
        m_Feeder = New iwiFixed_Feeder
        m_Feeder.m_iwi = m_iwi
        m_Feeder.Init()
        ' Only the first 100000 lines are read. m_FileLineCount starts at that cap and is cut down
        ' below once the buffer runs out.
        m_Feeder.Designer_OpenFile(m_SourceFile, 0, 100000)
        m_Buf = m_Feeder.m_Buf
        m_FileLineCount = 100000

        Me.FileSel.m_lines = New String(m_FileLineCount - 1) {}
        For x = 0 To m_FileLineCount - 1
            Me.FileSel.m_lines(x) = m_Buf.GetField(x, 0)
            ' The first line the buffer returns as Nothing marks the end of the file. The array is
            ' trimmed to the lines before it, so an empty file leaves a zero-length array.
            If Me.FileSel.m_lines(x) Is Nothing Then
                m_FileLineCount = x
                ReDim Preserve Me.FileSel.m_lines(m_FileLineCount - 1)
                Exit For
            Else
                Dim i As Integer
                For i = 0 To Me.FileSel.m_lines(x).Length - 1
                    ' Replace swaps every occurrence of that control character in the line for
                    ' "~", so tabs and other control characters each show as one visible column.
                    If Char.IsControl(Me.FileSel.m_lines(x), i) Then Me.FileSel.m_lines(x) = Me.FileSel.m_lines(x).Replace(Me.FileSel.m_lines(x)(i), "~")
                Next
            End If
        Next

        Me.FileSel.Init()

        Me.Cursor = Windows.Forms.Cursors.Default
        Me.FileSel.lblMsg.Visible = False
        Call Me.FileSel.InvalidateControl(True, True)
    End Sub

    Private Sub FileSel_aaHighlightReload() Handles FileSel.aaHighlightReload
        'Called when the control starts redrawing - set marker matches and
        Dim tprompty, tpromptmaxy As Integer
        Dim y As Integer
        Dim prompt_size = 256

        Me.FileSel.Highlight_Clear()

        'Only highlight markers for prompt marker size
        If Me.ctlModel.ActiveMarker Is Nothing Then Exit Sub
        ' MatchInit must run on the active marker before any Match call on it below.
        Call Me.ctlModel.ActiveMarker.MatchInit()

        ' For a multi-line active field, the field and every marker are initialised for matching
        ' before i_MultiLineLines is used below.
        If Not Me.ctlModel.ActiveField Is Nothing Then
            If Me.ctlModel.ActiveField.m_ConvType = iwiBase_Field.ConvTypeEnum.MultiLine Then
                With CType(Me.ctlModel.ActiveField, iwiFixed_Field)
                    .i_Init(m_iwi, AddressOf iwiBase_Feeder.ErrorMessageSink)
                    Dim mrk As iwiFixed_Marker
                    For Each mrk In m_iwi.Markers
                        Call mrk.MatchInit()
                    Next
                End With
            End If
        End If

        tprompty = Me.FileSel.m_y - prompt_size
        tpromptmaxy = 256 + Me.FileSel.m_ysize + 30
        If tprompty < 0 Then
            tpromptmaxy = tpromptmaxy + tprompty
            tprompty = 0
        End If
        ' Near the end of the file the count is cut so that tendline never passes the last loaded
        ' line.
        If tprompty + tpromptmaxy > m_FileLineCount Then tpromptmaxy = m_FileLineCount - tprompty

        'Read prompt number of lines
        Dim tendline = tprompty + tpromptmaxy - 1
        m_Buf.Design_Discarded_Init()

        'Markers
        m_MarkerMatchLineCount = 0
        ' For a Discard-type marker a match wins even on a discarded line. For other marker types,
        ' discarded lines are shaded and never tested as marker lines.
        If Me.ctlModel.ActiveMarker.m_Type = iwiBase_Marker.MarkerTypeEnum.Discard Then
            'Scan prompt area for markers
            For y = tprompty To tendline
                If Me.ctlModel.ActiveMarker.Match(m_Buf, y) Then
                    Me.FileSel.Highlight_AddMarker(y)
                    m_MarkerMatchLine(m_MarkerMatchLineCount) = y
                    m_MarkerMatchLineCount += 1
                Else
                    If m_Buf.Design_Discarded(y) Then Me.FileSel.Highlight_AddDiscardMarker(y)
                End If
            Next
        Else
            For y = tprompty To tendline
                If m_Buf.Design_Discarded(y) Then
                    Me.FileSel.Highlight_AddDiscardMarker(y)
                Else
                    If Me.ctlModel.ActiveMarker.Match(m_Buf, y) Then
                        Me.FileSel.Highlight_AddMarker(y)
                        m_MarkerMatchLine(m_MarkerMatchLineCount) = y
                        m_MarkerMatchLineCount += 1
                    End If
                End If
            Next
        End If

        'Update field id used for highlighting
        Dim tfld As iwiFixed_Field
        Dim tmcnt As Integer
        Dim tm As Integer
        Dim tmy As Integer
        Dim tlinecount, ltlinecount, tytotal As Integer

        If Not Me.ctlModel.ActiveField Is Nothing Then
            tfld = Me.ctlModel.ActiveField
            ' Each match line anchors one copy of the field. m_Line is the number of non-discarded
            ' lines to move from the match: up when it is negative, down when it is positive, and
            ' 0 means the marker line itself.
            For tmcnt = 0 To m_MarkerMatchLineCount - 1
                tm = m_MarkerMatchLine(tmcnt)
                tmy = tm
                'Find tfld.line line
                If Not tfld.m_Line = 0 Then
                    tlinecount = 0
                    ltlinecount = System.Math.Sign(tfld.m_Line)
                    tmy += ltlinecount
                    Do While tmy >= tprompty And tmy <= tendline
                        If m_Buf.Design_Discarded(tmy) = False Then
                            tlinecount += ltlinecount
                            If tlinecount = tfld.m_Line Then Exit Do
                        End If
                        tmy += ltlinecount
                    Loop
                    If tmy < tprompty Or tmy > tendline Then GoTo FoundMatch
                End If
                ' m_Start is 1-based while the viewer's columns start at 0, hence the -1.
                If Not Me.ctlModel.ActiveField.m_ConvType = iwiBase_Field.ConvTypeEnum.MultiLine Then
                    Me.FileSel.Highlight_AddField(tfld.m_Start - 1, tmy, tfld.m_Length, 1)
                Else
                    'MultiLine
                    With CType(tfld, iwiFixed_Field)
                        ltlinecount = .i_MultiLineLines(m_Buf, tmy)
                        ' A clipped or one-line multi-line field is drawn as one block m_Length
                        ' wide. Otherwise it is drawn as flowing text: the first line runs from
                        ' m_Start across 9999 columns, the lines between are full width, and the
                        ' last line runs from column 0 to the field's end column.
                        If .m_MultilineClip Or ltlinecount = 1 Then
                            Me.FileSel.Highlight_AddField(tfld.m_Start - 1, tmy, tfld.m_Length, ltlinecount)
                        Else
                            Me.FileSel.Highlight_AddField(tfld.m_Start - 1, tmy, 9999, 1)
                            tytotal = tmy + 1
                            Me.FileSel.Highlight_AddFieldM(0, tytotal, 9999, ltlinecount - 2)
                            tytotal = tmy + ltlinecount - 1
                            Me.FileSel.Highlight_AddField(0, tytotal, tfld.m_Start - 1 + tfld.m_Length, 1)
                        End If
                    End With

                End If

FoundMatch:
            Next
        End If

    End Sub

    Private Sub FileSel_aaHighlight(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) Handles FileSel.aaHighlight
        'Called to when a field is selected -.-
        'Find the prompt marker offset for the selected line. Prompt Marker offset must be in range +/- 256 - Used to observe 8k import buffer
        On Error Resume Next

        ' Holding Ctrl while selecting moves the active field onto the selection instead of adding
        ' a new field.
        If (Control.ModifierKeys And Keys.Control) <> 0 Then
            'Ctrl item - update existing field
            Dim tfld As iwiFixed_Field
            Dim tn As TreeNode
            tfld = Me.ctlModel.ActiveField
            If tfld Is Nothing Then
                g_MsgBx("Select a field to modify first.", MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            ' Viewer columns are 0-based and field starts are 1-based, so a selection at x = 4
            ' gives m_Start = 5.
            tfld.m_Start = x + 1
            tfld.m_Length = w
            tfld.m_Line = FindMarkerOffset(Me.ctlModel.ActiveMarker, y)
            'Refresh the model
            tn = Me.ctlModel.txtModel.SelectedNode
            ' Setting Nothing first makes the assignment of tn a real selection change, even
            ' though the node is the same.
            Me.ctlModel.txtModel.SelectedNode = Nothing
            Me.ctlModel.txtModel.SelectedNode = tn
        Else
            'Add a new field
            'Find the marker relative offset from here...
            Dim ftext = Mid(m_Buf.GetField(y, 0), x + 1, w)
            ' ftext above is taken with Mid, which counts from 1, hence x + 1.
            Dim tfld As New iwiFixed_Field
            With tfld
                .Name = m_iwi.NextFieldName("Field")
                If Me.ctlModel.ActiveMarker Is Nothing Then
                    ' Without an active marker the field goes to marker number 1 with line offset
                    ' 0, because FindMarkerOffset returns 0 for Nothing.
                    .m_MarkerNo = 1
                Else
                    .m_MarkerNo = Me.ctlModel.ActiveMarker.m_MarkerNo
                    ' Fields created under a Header marker get m_RepeatNoImport set.
                    If Me.ctlModel.ActiveMarker.m_Type = iwiBase_Marker.MarkerTypeEnum.Header Then
                        .m_RepeatNoImport = True
                    End If
                End If
                .m_Line = FindMarkerOffset(Me.ctlModel.ActiveMarker, y)
                .m_Length = w
                .m_Start = x + 1

                ' The date or number format is guessed from the text the user selected.
                Call tfld.DateNumFormat_Guess(ftext)
            End With

            m_iwi.Field_Add(tfld)
            Dim tn = Me.ctlModel.txtModel_AddDesignItemNode(tfld)
            Me.ctlModel.txtModel.SelectedNode = tn
            Me.ctlModel.PropteryGrid_FocusFieldName()
        End If
    End Sub

    Private Function FindMarkerOffset(ByVal mrk As iwiFixed_Marker, ByVal y As Integer) As Integer
        If mrk Is Nothing Then
            Return 0
        Else
            Me.ctlModel.ActiveMarker.MatchInit()
            Dim tcount As Integer
            For tcount = 0 To 256
                ' The upward search stops at the top of the file.
                If y - tcount < 0 Then Exit For
                If Me.ctlModel.ActiveMarker.Match(m_Buf, y - tcount) Then Return tcount
            Next
            For tcount = -1 To -256 Step -1
                If y - tcount < 0 Then Exit For
                If Me.ctlModel.ActiveMarker.Match(m_Buf, y - tcount) Then Return tcount
            Next
            Return 0
        End If
    End Function

    Private Sub FileSel_aaCreateMarker(ByVal lineno As Integer) Handles FileSel.aaCreateMarker
        'Line clicked on - create a new marker here
        Dim mtxt = m_Buf.GetField(lineno, 0)
        ' The whole text of the clicked line is passed to AddMarker.
        Me.ctlModel.AddMarker(mtxt)
    End Sub


    Private Sub ctlModel_PropertyValueChanged(ByVal sender As IiwDesignItem) Handles ctlModel.aaPropertyValueChanged
        ' Changes to the input object itself re-read the source file and rebuild the viewer's
        ' lines. Changes to any other design item only redraw the viewer.
        If TypeOf sender Is iwiBase Then
            Call FileSel_Init()
        Else
            Call Me.FileSel.InvalidateControl(True, True)
        End If
    End Sub

End Class
