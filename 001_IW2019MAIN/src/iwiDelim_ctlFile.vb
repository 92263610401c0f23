' A user control that reads a delimited source file through a feeder into a DataTable, shows it in
' a grid and colours the cells to show how the model tree's active marker and field match each
' row. FileSel_Init must run first: it hands over the model control, the iwiBase and the feeder,
' picks the source file and loads it. Choosing a tree node or editing the marker or column boxes
' re-prepares the active marker and repaints the grid. Clicking a cell selects, or offers to
' create, the field for that column. Two flags stop the handlers from reacting to changes the
' control makes itself.
Partial Friend Class iwiDelim_ctlFile
    Inherits System.Windows.Forms.UserControl
    Private m_iwi As iwiBase

    Friend Event aaDataTableLoaded(ByRef dt As DataTable)

    ''' <summary>
    ''' Cell backgrounds chosen in FormatGridRow: yellow for a row the active marker matches,
    ''' orange-red for the active field's cell when its offset row matches, gray for discarded rows
    ''' and powder blue for everything else.
    ''' </summary>
    Private m_BrushMarkerMatch As Brush = Brushes.Yellow
    Private m_BrushFieldMatch As Brush = Brushes.OrangeRed
    Private m_BrushDiscard As Brush = Brushes.Gray
    Private m_BrushNoMatch As Brush = Brushes.PowderBlue

    Private m_Feeder As iwiBase_Feeder
    Private m_Buf As iwiBaseMrk_Buf
    Private m_dt As DataTable
    Private WithEvents ctlModel As iwiBase_ctlModel
    Private m_SourceFile As String
    ''' <summary>
    ''' True while FileSel_Load runs, so that DataGrid1_Invalidated leaves the buffer's discarded
    ''' state alone until loading is finished.
    ''' </summary>
    Private m_DontUpdateDataGrid As Boolean
    ''' <summary>
    ''' Raised while ctlModel_NodeSelect fills txtMarker and txtColumnNumber, so their TextChanged
    ''' handlers do not write those values back into the marker.
    ''' </summary>
    Private m_NoMarkerUpdates As Boolean

    Friend Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Mirrors the active marker into the two text boxes, or disables them when there is no marker,
    ''' and then repaints the grid.
    ''' </summary>
    Private Sub ctlModel_NodeSelect(ByVal SelectedNode As System.Windows.Forms.TreeNode) Handles ctlModel.NodeSelect
        On Error Resume Next
        m_NoMarkerUpdates = True
        If ctlModel.ActiveMarker Is Nothing Then
            txtColumnNumber.Text = ""
            txtColumnNumber.BackColor = SystemColors.Control
            txtColumnNumber.Enabled = False
            If ctlModel.ActiveField Is Nothing Then
                txtMarker.Text = "No Marker or Field selected."
            Else
                ' Reached when a field is active but its marker is missing, so the selected node's
                ' Tag is the field and its marker number is reported.
                txtMarker.Text = "Marker Number " & CType(SelectedNode.Tag, iwiBase_Field).m_MarkerNo & " not defined."
            End If
            txtMarker.BackColor = SystemColors.Control
            txtMarker.Enabled = False
        Else
            txtColumnNumber.Text = ctlModel.ActiveMarker.m_ColumnNumber
            txtColumnNumber.BackColor = SystemColors.Window
            txtColumnNumber.Enabled = True
            txtMarker.Text = ctlModel.ActiveMarker.MarkerString
            txtMarker.BackColor = SystemColors.Window
            txtMarker.Enabled = True
            ' Prepares the marker before the repaint below calls Match for each cell.
            ctlModel.ActiveMarker.MatchInit()
        End If
        m_NoMarkerUpdates = False
        FileSel_Refresh()
    End Sub
    ''' <summary>
    ''' Re-runs node selection to refresh the boxes, and reloads the file without rebuilding the
    ''' model only when the changed item is the iwiBase itself.
    ''' </summary>
    Private Sub ctlModel_PropertyValueChanged(ByVal sender As IiwDesignItem) Handles ctlModel.aaPropertyValueChanged
        On Error Resume Next
        ctlModel_NodeSelect(ctlModel.txtModel.SelectedNode)
        If TypeOf sender Is iwiBase Then FileSel_Load(False)
    End Sub
    Friend Sub FileSel_Init(ByVal ctlModel As iwiBase_ctlModel, ByVal m_iwi As iwiBase, ByVal m_Feeder As iwiBase_Feeder)
        On Error Resume Next
        Me.ctlModel = ctlModel
        Me.m_iwi = m_iwi
        Me.m_Feeder = m_Feeder

        m_SourceFile = m_iwi.SourceFileFirstCanOpen_OrDialog()
        ' The model is rebuilt from the file's columns only when it has neither fields nor
        ' markers, so an existing design is kept.
        If m_iwi.Fields Is Nothing And m_iwi.Markers Is Nothing Then
            FileSel_Load(True)
        Else
            FileSel_Load(False)
        End If
    End Sub
    Private Sub FileSel_Refresh()
        On Error Resume Next
        DataGrid1.Refresh()
    End Sub
    Friend Sub FileSel_Load(ByVal rebuildmodel As Boolean)
        On Error Resume Next
        Dim lngLoadDataFirstTime As Integer
        Dim aryRecords As New ArrayList
        Dim intColCount, j As Integer, i As Integer
        Dim ary() As Object
        Dim aryFields() As String
        Dim fld As iwiBase_Field

        ' With no feeder or no file the grid is emptied and nothing else changes.
        If m_Feeder Is Nothing Or m_SourceFile Is Nothing Then
            DataGrid1.DataSource = Nothing
            Exit Sub
        End If

        '--- Begin - load data.
        Me.Cursor = Cursors.WaitCursor
        DataGrid1.SuspendLayout()
        DataGrid1.Visible = False
        lblMsg.Visible = True
        m_DontUpdateDataGrid = True
        Me.Refresh()

        m_Feeder.m_iwi = m_iwi
        m_Feeder.Init()

        ' When opening fails the grid is cleared, but the layout is still resumed and shown below.
        If Not m_Feeder.Designer_OpenFile(m_SourceFile, 2000, 100000) Then
            DataGrid1.DataSource = Nothing
        Else

            m_Buf = m_Feeder.m_Buf
            lngLoadDataFirstTime = 2000

            aryFields = m_Feeder.Designer_FieldNames()
            If aryFields IsNot Nothing Then intColCount = aryFields.Length

            ' Reads buffered records until row j has no first field. The column count grows to the
            ' widest record, so 3 header names and a 5-value row give 5 columns.
            Do While m_Buf.GetField(j, 0) IsNot Nothing
                ary = m_Buf.Design_GetFieldsArray(j)

                If intColCount < ary.Length Then intColCount = ary.Length

                aryRecords.Add(ary)

                j = j + 1
            Loop

            ' Only columns beyond the header names get generated names: with 3 names and 5
            ' columns, entries 3 and 4 become "Field4" and "Field5". With no header, every column
            ' is named this way.
            If aryFields Is Nothing Then
                j = 0
            Else
                j = aryFields.Length
            End If
            ReDim Preserve aryFields(intColCount - 1)
            For i = j To intColCount - 1
                aryFields(i) = "Field" & (i + 1)
            Next

            '--- Begin - clean data
            m_dt = New DataTable
            For i = 0 To intColCount - 1
                ' Captions carry the 1-based column number, e.g. "1: Name", which matches the
                ' m_ColumnNumber values used for fields.
                m_dt.Columns.Add(i + 1 & ": " & aryFields(i), GetType(String))
            Next

            For Each ary In aryRecords
                m_dt.Rows.Add(ary)
            Next

            RaiseEvent aaDataTableLoaded(m_dt)

            ' Binds the grid with FormatGridRow as the per-cell formatter, so every repaint
            ' recolours the cells.
            FormattableTextBoxColumn.LoadDataGridWithDataTable(DataGrid1, m_dt, New FormatCellEventHandler(AddressOf FormatGridRow))

            If rebuildmodel Then

                ' Replaces all fields with one field per column. Field_Add hands the new field
                ' back through fld, which is then named and given its 1-based column.
                m_iwi.Fields = Nothing
                For i = 0 To intColCount - 1
                    fld = Nothing
                    m_iwi.Field_Add(fld)
                    With fld
                        .Name = aryFields(i)
                        .m_ColumnNumber = i + 1
                    End With
                Next

                m_iwi.Markers = Nothing
                ' The rebuilt model starts with a single default marker.
                m_iwi.Marker_Add(Nothing)

                ctlModel.txtModel_Init()
            End If

            '--- End - clean data.

            m_Buf.Design_Discarded_Init()
            m_DontUpdateDataGrid = False
            ' End - load data.
        End If

        lblMsg.Visible = False
        DataGrid1.ResumeLayout()
        DataGrid1.Visible = True
        Me.Cursor = Cursors.Default
        Me.Refresh()
        ' First-field selection waits until the grid is visible, so the colouring it triggers is
        ' drawn on the loaded data.
        If rebuildmodel Then
            ctlModel.txtModel_SelectFirstField()
        End If
    End Sub
    Private Sub DataGrid1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.CurrentCellChanged
        On Error Resume Next
        Dim colNo As Integer
        Dim fld As iwiBase_Field
        Dim markerNo As Integer
        Dim treenode As TreeNode

        ' Field columns are 1-based, while grid columns are 0-based.
        colNo = DataGrid1.CurrentCell.ColumnNumber + 1
        ' With an active marker, the field must match both the column and that marker's number.
        ' Without one, the first field on the column is taken.
        If ctlModel.ActiveMarker IsNot Nothing Then
            markerNo = ctlModel.ActiveMarker.m_MarkerNo
            If m_iwi.Fields IsNot Nothing Then
                For Each fld In m_iwi.Fields
                    If fld.m_ColumnNumber = colNo And fld.m_MarkerNo = markerNo Then
                        treenode = ctlModel.txtModel_FindNodeByTag(fld, Nothing)
                        If treenode IsNot Nothing Then
                            ctlModel.txtModel.SelectedNode = treenode
                            Exit Sub
                        End If
                    End If
                Next
            End If
        Else
            If m_iwi.Fields IsNot Nothing Then
                For Each fld In m_iwi.Fields
                    If fld.m_ColumnNumber = colNo Then
                        treenode = ctlModel.txtModel_FindNodeByTag(fld, Nothing)
                        If treenode IsNot Nothing Then
                            ctlModel.txtModel.SelectedNode = treenode
                            Exit Sub
                        End If
                    End If
                Next
            End If
        End If

        ' Reached only when no field's tree node was found and selected.
        If MsgBoxResult.Yes = g_MsgBx("No field defined for selected column and marker. Create a new field?", MsgBoxStyle.YesNo) Then
            fld = Nothing
            m_iwi.Field_Add(fld)
            fld.ColumnNumber = colNo
            If ctlModel.ActiveMarker IsNot Nothing Then
                fld.m_MarkerNo = ctlModel.ActiveMarker.m_MarkerNo
                ' Fields created under a header marker get m_RepeatNoImport set.
                If ctlModel.ActiveMarker.m_Type = iwiBase_Marker.MarkerTypeEnum.Header Then
                    fld.m_RepeatNoImport = True
                End If
            End If

            ctlModel.txtModel.SelectedNode = ctlModel.txtModel_AddDesignItemNode(fld)
            ctlModel.PropteryGrid_FocusFieldName()
        End If
    End Sub
    ''' <summary>
    ''' Resets the buffer's discarded state so the next paint works it out again; this is skipped
    ''' while loading.
    ''' </summary>
    Private Sub DataGrid1_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles DataGrid1.Invalidated
        On Error Resume Next
        If m_DontUpdateDataGrid Then Exit Sub
        If m_Buf IsNot Nothing Then m_Buf.Design_Discarded_Init()
    End Sub
    ''' <summary>
    ''' Decides one cell's brush. A discarded row stays gray unless the active marker is a Discard
    ''' marker. In the active field's column, the row that is m_Line non-discarded rows away is
    ''' tested against the marker. Otherwise the whole row is tested.
    ''' </summary>
    Private Sub FormatGridRow(ByVal sender As System.Object, ByVal e As IW2019MAIN.DataGridFormatCellEventArgs)
        On Error Resume Next
        Dim thisRow As Integer
        Dim field As iwiBase_Field
        Dim prow As Integer
        Dim fieldLine As Integer
        Dim j As Integer
        Dim s As Integer

        thisRow = e.Row
        e.BackBrush = m_BrushNoMatch
        If m_Buf IsNot Nothing Then
            If m_Buf.Design_Discarded(thisRow) Then
                e.BackBrush = m_BrushDiscard
                If ctlModel.ActiveMarker IsNot Nothing AndAlso ctlModel.ActiveMarker.m_Type = iwiBase_Marker.MarkerTypeEnum.Discard Then
                Else
                    Exit Sub
                End If
            End If
        End If

        If ctlModel.ActiveMarker Is Nothing Then Exit Sub
        field = ctlModel.ActiveField
        If ctlModel.ActiveField IsNot Nothing Then
            If e.Column + 1 = field.m_ColumnNumber Then
                fieldLine = field.m_Line
                prow = thisRow
                If fieldLine <> 0 Then
                    j = 0
                    ' Counts only non-discarded rows, going backwards for a positive m_Line and
                    ' forwards for a negative one. Example: m_Line 2 at row 10 with row 9
                    ' discarded: row 8 makes j 1, row 7 makes j 2, so row 7 is tested.
                    s = Math.Sign(fieldLine)
                    prow = prow - s
                    Do While prow >= 0 And prow <= 100000
                        If Not m_Buf.Design_Discarded(prow) Then
                            j = j + s
                            If j = fieldLine Then Exit Do
                        End If
                        prow = prow - s
                    Loop
                End If
                If ctlModel.ActiveMarker.Match(m_Buf, prow) Then
                    e.BackBrush = m_BrushFieldMatch
                    Exit Sub
                End If
            End If
        End If

        ' A row the marker matches is yellow in every column not already coloured as a field
        ' match.
        If ctlModel.ActiveMarker.Match(m_Buf, thisRow) Then
            e.BackBrush = m_BrushMarkerMatch
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Writes typed marker text into the active marker, re-prepares it, updates its tree caption
    ''' and repaints.
    ''' </summary>
    Private Sub txtMarker_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMarker.TextChanged
        On Error Resume Next
        If m_NoMarkerUpdates Then Exit Sub
        If ctlModel.ActiveMarker Is Nothing Then Exit Sub
        ctlModel.ActiveMarker.MarkerString = txtMarker.Text
        ctlModel.ActiveMarker.MatchInit()
        ctlModel.txtModel_SetMarkerNodeCaption(ctlModel.ActiveMarker)
        FileSel_Refresh()
    End Sub
    Private Sub txtColumnNo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColumnNumber.TextChanged
        Try
            If m_NoMarkerUpdates Then Exit Sub
            If ctlModel.ActiveMarker Is Nothing Then Exit Sub
            ' Text that is not a number throws here. The handler swallows it and the marker keeps
            ' its old column until txtColumnNumber_Leave puts the stored value back.
            ctlModel.ActiveMarker.m_ColumnNumber = CType(txtColumnNumber.Text, Integer)
            ctlModel.ActiveMarker.MatchInit()
            ctlModel.txtModel_SetMarkerNodeCaption(ctlModel.ActiveMarker)
            FileSel_Refresh()
            ctlModel.PropertyGrid1.Refresh()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub iwiDelim_ctlFile_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        ' Invalidating the grid also resets the discarded state through DataGrid1_Invalidated.
        DataGrid1.Invalidate()
    End Sub
    Private Sub txtColumnNumber_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColumnNumber.Leave
        Try
            ' Replaces whatever was typed with the marker's stored column number. With no active
            ' marker, the exception is swallowed.
            txtColumnNumber.Text = ctlModel.ActiveMarker.m_ColumnNumber
        Catch ex As Exception
        End Try
    End Sub
End Class
