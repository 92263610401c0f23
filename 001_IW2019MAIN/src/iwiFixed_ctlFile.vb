Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

<System.Runtime.InteropServices.ComVisible(False)> _
Partial Friend Class iwiFixed_ctlFile
    Inherits System.Windows.Forms.UserControl
    Private m_iwi As iwiFixed

    ''' <summary>
    ''' Raised on right-click with the absolute 0-based line under the cursor.
    ''' </summary>
    Friend Event aaCreateMarker(ByVal lineno As Integer)

    'Variables for Form.Load/Resize Management
    Friend m_FileBackColor As System.Drawing.Color = System.Drawing.Color.PowderBlue
    Friend m_FieldColor As System.Drawing.Color = System.Drawing.Color.OrangeRed
    Friend m_MarkerColor As System.Drawing.Color = System.Drawing.Color.Yellow
    Friend m_DiscardColor As System.Drawing.Color = System.Drawing.Color.Gray
    Friend m_LineNoChars As Integer = 5

    Friend m_x As Integer = 0           'origin x
    Friend m_y As Integer = 0           'origin y
    Friend m_xsize As Integer = 1       'visible cols
    Friend m_ysize As Integer = 1       'visible rows
    Friend m_dx As Single = 1         'width of one pos
    Friend m_dy As Single = 1         'height of one pos
    Friend m_xoff As Single = 0       'x offset of line beginning
    Friend m_yoff As Single = 0       'y offset of line beginning
    Private m_FileFont As System.Drawing.Font
    Friend m_brush As System.Drawing.Brush
    Friend m_lines() As String

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
        ' Must follow InitializeComponent, because setting FileFont measures on PictureBoxFile and
        ' lays out the designer controls.
        Init()
    End Sub

    Private WithEvents ctlModel As iwiBase_ctlModel
    ''' <summary>
    ''' Assigning the WithEvents field hooks NodeSelect, so a selection change in the model repaints
    ''' this control and refreshes the marker box.
    ''' </summary>
    Friend Sub FileSel_Init(ByRef ctlModel As iwiBase_ctlModel, ByRef m_iwi As iwiFixed)
        On Error Resume Next
        Me.ctlModel = ctlModel
        Me.m_iwi = m_iwi
    End Sub
    Private Sub ctlModel_NodeSelect(SelectedNode As System.Windows.Forms.TreeNode) Handles ctlModel.NodeSelect
        On Error Resume Next
        InvalidateControl(True, True)
    End Sub

    'Custom variables for Highlights display
    Friend Enum HighlightTypeEnum
        ''' <summary>
        ''' Numbering starts at 1, so a default structure (Type 0) matches no named type and is
        ''' painted by the Case Else branch as a plain highlight.
        ''' </summary>
        [Field] = 1
        [FieldM]
        [Marker]
        [Discard]
    End Enum
    Friend Structure HighlightStruct
        Dim Left As Integer
        Dim Top As Integer
        Dim Width As Integer
        Dim Height As Integer
        Dim Type As HighlightTypeEnum
        Dim Color As System.Drawing.Color
    End Structure
    Friend m_Highlights() As HighlightStruct

    ''' <summary>
    ''' Raised at the start of painting the file box while m_IsDirty is set, before highlights are
    ''' drawn.
    ''' </summary>
    Friend Event aaHighlightReload()
    Friend m_IsDirty As Boolean
    ''' <summary>
    ''' Raised when a drag ends, with absolute column, line, width and height in cells.
    ''' </summary>
    Friend Event aaHighlight(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
    Private m_RubberBand_Drawing As Boolean
    Private m_RubberBand_Pos1 As System.Drawing.Point
    Private m_RubberBand_Pos2 As System.Drawing.Point
    Private m_RubberBand_Rect As System.Drawing.Rectangle
    Private m_RubberBand_RectValid As Boolean

    Private m_MarkerLineNo As Integer       'Absolute Line No. in Marker File
    Private m_NoMarkerUpdates As Boolean    'Control Marker Txt/Zoom event processing
    Private m_MarkerDrawnX As Integer       'Origin X of last drawn Marker

    '-------------------------------------------------------------------------
    ' ################# Form Specific Sections Start Here ###################
    '-------------------------------------------------------------------------

    Friend Sub Highlight_Clear()
        On Error Resume Next
        m_Highlights = Nothing
        m_IsDirty = True
    End Sub

    Friend Sub Highlight_AddField(ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer)
        On Error Resume Next
        Dim idx As Integer
        ' Each add grows the array by one element. Nothing is the empty state, which
        ' Highlight_Clear restores.
        If m_Highlights Is Nothing Then idx = 0 Else idx = m_Highlights.Length
        ReDim Preserve m_Highlights(idx)
        With m_Highlights(idx)
            .Left = left
            .Top = top
            .Width = width
            .Height = height
            .Type = HighlightTypeEnum.Field
            .Color = m_FieldColor
        End With
        m_IsDirty = True
    End Sub

    Friend Sub Highlight_AddFieldM(ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer)
        On Error Resume Next
        Dim idx As Integer
        If m_Highlights Is Nothing Then idx = 0 Else idx = m_Highlights.Length
        ReDim Preserve m_Highlights(idx)
        With m_Highlights(idx)
            .Left = left
            .Top = top
            .Width = width
            .Height = height
            .Type = HighlightTypeEnum.FieldM
            .Color = m_FieldColor
        End With
        m_IsDirty = True
    End Sub

    Friend Sub Highlight_AddMarker(ByVal line As Integer)
        On Error Resume Next
        Dim idx As Integer
        If m_Highlights Is Nothing Then idx = 0 Else idx = m_Highlights.Length
        ReDim Preserve m_Highlights(idx)
        With m_Highlights(idx)
            .Left = -1
            .Top = line
            ' 33000 is wider than the horizontal scroll maximum of 32767, and Left -1 starts one
            ' column before column 0. The strip therefore spans the whole visible width at any
            ' horizontal origin.
            .Width = 33000
            .Height = 1
            .Type = HighlightTypeEnum.Marker
            .Color = m_MarkerColor
        End With
        m_IsDirty = True
    End Sub

    Friend Sub Highlight_AddDiscardMarker(ByVal line As Integer)
        On Error Resume Next
        Dim idx As Integer
        If m_Highlights Is Nothing Then idx = 0 Else idx = m_Highlights.Length
        ReDim Preserve m_Highlights(idx)
        With m_Highlights(idx)
            .Left = -1
            .Top = line
            .Width = 33000
            .Height = 1
            .Type = HighlightTypeEnum.Discard
            .Color = m_DiscardColor
        End With
        m_IsDirty = True
    End Sub

    ''' <summary>
    ''' Both edges are inclusive, so a field at Left 10 with Width 3 matches x from 10 through 13.
    ''' </summary>
    Friend Function Highlight_FindAt(ByVal x As Integer, ByVal y As Integer) As Boolean
        On Error Resume Next
        Dim hl As HighlightStruct
        If m_Highlights Is Nothing Then Return False
        For Each hl In m_Highlights
            If hl.Left <= x And x <= hl.Left + hl.Width And hl.Top <= y And y <= hl.Top + hl.Height Then
                Return True
            End If
        Next hl
        Return False
    End Function

    Friend Sub Init()
        On Error Resume Next
        Dim strFontName As String
        Dim sngFontSize As Single

        Me.SuspendLayout()

        'Set Origin to 0,0
        m_x = 0
        m_y = 0

        'Panel of File Control
        With PanelFile
            .BorderStyle = BorderStyle.FixedSingle
        End With

        'Control HScroll
        With HScrollBarFile
            .Minimum = 0
            ' Sets the widest horizontal origin; marker strips are 33000 wide to exceed it.
            .Maximum = 32767
            .Value = m_x    '----- Value should 99% match origin, advantage will be assigned in OnResize anyway
        End With

        'Control VScroll
        With VScrollBarFile
            .Minimum = 0
            ' Placeholder only; DoResize sets Maximum from the line count.
            .Maximum = 1000
            .Value = m_y    '----- Value should 99% match origin, advantage will be assigned in OnResize anyway
        End With

        'Create brush for file display
        m_brush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        'Set Font of PictureFile and Compute System Unit dx/dy
        'I have committed against creating two different font objects,
        'i.e. Font for display and Font for X/Y Pixel-Size calculation
        strFontName = SW_Prefs.Item("FontName") : sngFontSize = SW_Prefs.Item("FontSize")
        ' Empty or non-positive preferences fall back to a fixed-pitch default. Setting FileFont
        ' measures the cell size and runs DoResize.
        If strFontName = "" Then strFontName = "Courier New"
        If sngFontSize <= 0 Then sngFontSize = 11
        Me.FileFont = New System.Drawing.Font(strFontName, sngFontSize)

        Me.ResumeLayout()
    End Sub

    Private Sub iwiFixed_frmDesign_ctlFile_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        DoResize()
    End Sub

    Private Sub DoResize()
        On Error Resume Next
        Me.SuspendLayout()

        'Need at least 1 dummy lines to size control
        If m_lines Is Nothing Then ReDim m_lines(0)

        'Control XPos Box defaults (Pos Box is Right-most and Top)
        With PictureBoxXPos
            ' Reserves m_LineNoChars character widths on the left for line numbers. Example: m_dx
            ' 9 and 5 characters give 51 px.
            .Left = CInt(m_LineNoChars * m_dx + 6) : .Top = 0
            .Width = Me.Width - .Left - 20 : .Height = CInt(m_dy)
            .BackColor = System.Drawing.SystemColors.ControlDark
        End With
        'Control Marker Box defaults (Marker Box is Right-most, underneath Pos Box)
        With txtMarker
            .Left = CInt(m_LineNoChars * m_dx + 5)
            .Top = PictureBoxXPos.Top + PictureBoxXPos.Height

            .Width = Me.Width - .Left - 20
            .Height = CInt(m_dy)
        End With

        'Control Marker Zoom defaults (Zoom is on top of Marker, colored, larger)
        With txtMarkerZoom
            .Left = CInt(m_LineNoChars * m_dx + 5)
            .Top = PictureBoxXPos.Top + PictureBoxXPos.Height

            .Width = Me.Width - .Left - 20
            .Height = CInt(3 * m_dy)

            ' txtMarkerZoom sits on the same spot as txtMarker and covers it while visible.
            .BringToFront()
        End With
        'Control Marker Zoom Button default (next to zoom Txt Box on left side)
        With cmdMarkerZoom
            .Left = txtMarker.Left + txtMarker.Width
            .Top = txtMarker.Top
            .Width = 20
            .Height = txtMarker.Height
        End With
        'Control Marker Label default (next to Marker Txt Box on left side)
        With lblMarker
            .Left = 0
            .Top = txtMarker.Top
            .Width = txtMarker.Left - 3
            .Height = txtMarker.Height
        End With

        'Control LineNo. Box defaults (LineNo-Box is most-left, under XPos and Marker Box)
        With PictureBoxLineNo
            .Left = 0
            .Top = txtMarker.Top + txtMarker.Height
            .Width = CInt(m_LineNoChars * m_dx + 5)
            .Height = Me.Height - PanelFile.Top - 20      '-> on top of HScroll
            .BackColor = System.Drawing.SystemColors.ControlDark
        End With

        'Control Panel defaults (Panel is most-right, under XPos, Marker, and LineNo Box)
        With PanelFile
            .Left = PictureBoxLineNo.Left + PictureBoxLineNo.Width
            .Top = txtMarker.Top + txtMarker.Height - 1
            .Width = Me.Width - .Left
            .Height = Me.Height - PanelFile.Top
        End With

        'Control PictureFile defaults
        With PictureBoxFile
            .Left = 0 : .Top = 0
            .Width = PanelFile.Width - 20 : .Height = PanelFile.Height - 20  '-> on top-left of VScroll and HScroll
            .BackColor = m_FileBackColor
        End With
        'Control HScroll defaults
        With HScrollBarFile
            .Left = 0                                   '-> left side
            .Top = PanelFile.Height - 20                '-> at bottom
            .Width = PanelFile.Width - 20               '-> only until VScroll starts
            .Height = 20
        End With
        'Control VScroll defaults
        With VScrollBarFile
            .Left = PanelFile.Width - 20                '-> right side
            .Top = 0                                    '-> at top
            .Width = 20
            .Height = PanelFile.Height - 20             '-> only until HScroll starts
            .Minimum = 0
            ' Adding m_ysize lets the last lines scroll up to the top of the view. Example: 100
            ' lines and m_ysize 20 give Maximum 119. The m_ysize used here is still the value from
            ' the previous layout pass; it is recomputed below.
            .Maximum = m_lines.Length - 1 + m_ysize
            .Value = m_y
        End With

        'Calculate visible Cols and Rows based on remaining usable ctl size (minus scroll-bars)
        m_xsize = CInt(Int(PictureBoxFile.Width / m_dx + 0.99))
        If m_xsize < 5 Then m_xsize = 5
        m_ysize = CInt(Int(PictureBoxFile.Height / m_dy + 0.99))
        If m_ysize < 3 Then m_ysize = 3

        'Define Scroll LargeChange values
        HScrollBarFile.LargeChange = m_xsize - 5 + 1
        VScrollBarFile.LargeChange = m_ysize - 3 + 1

        'Update Marker
        Marker_Draw(True)

        Me.ResumeLayout()
    End Sub

    Private Sub OnHScrollBarFile_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HScrollBarFile.ValueChanged
        On Error Resume Next
        SetOriginX(HScrollBarFile.Value)
    End Sub

    Private Sub ONVScrollBarFile_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBarFile.ValueChanged
        On Error Resume Next
        SetOriginY(VScrollBarFile.Value)
    End Sub

    Friend Sub OnPictureBoxFile_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBoxFile.Paint
        On Error Resume Next
        Dim gr As System.Drawing.Graphics
        Dim row As Integer
        Dim yto As Integer
        Dim hl As HighlightStruct
        Dim br As System.Drawing.SolidBrush

        'First, check and reload HighLight Data
        If m_IsDirty Then
            RaiseEvent aaHighlightReload()
            ' Cleared only after the event returns. Each Highlight_Add call made while reloading
            ' sets m_IsDirty again, so clearing it first would leave the flag set and reload on
            ' every paint.
            m_IsDirty = False
        End If

        gr = e.Graphics
        gr.PageUnit = Drawing.GraphicsUnit.Pixel

        'Limit y-loop-end
        yto = (m_y + m_ysize - 1)       'dy+1=visible rows of file display
        ' Past the last line, a grey block starts one column left and one row below the last line
        ' and is twice the visible height tall. It covers the rest of the box whatever the row
        ' offset is.
        If Not (yto < m_lines.Length) Then
            yto = m_lines.Length - 1
            'dy+3=visible rows of border display
            br = New System.Drawing.SolidBrush(System.Drawing.Color.Gray)
            DrawHighLight(gr, br, _
                          m_x - 1, yto + 1, m_xsize + 1, 2 * m_ysize)
            br.Dispose()
        End If

        'Draw Highlights
        For Each hl In m_Highlights
            br = New System.Drawing.SolidBrush(hl.Color)
            Select Case hl.Type
                Case HighlightTypeEnum.Field
                    DrawHighLightField(gr, br, hl.Left, hl.Top, _
                                       hl.Width, hl.Height)
                Case HighlightTypeEnum.FieldM
                    DrawHighLightFieldM(gr, br, hl.Left, hl.Top, _
                                       hl.Width, hl.Height)
                Case Else
                    DrawHighLight(gr, br, hl.Left, hl.Top, _
                                   hl.Width, hl.Height)
            End Select
            br.Dispose()
        Next hl

        'Loop through rows
        For row = m_y To yto
            If m_lines(row).Length > m_x Then
                ' Text is drawn at x 0, not m_xoff, because DrawString adds the same leading
                ' padding that m_xoff measures, so glyphs land on the cells the highlight routines
                ' fill. Columns are placed at col * m_dx, which only lines up with a fixed-pitch
                ' font.
                gr.DrawString(m_lines(row).Substring(m_x), m_FileFont, m_brush, 0, (row - m_y) * m_dy)
            End If
        Next row

    End Sub

    Friend Sub OnPictureBoxLineNo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
                  Handles PictureBoxLineNo.Paint
        On Error Resume Next
        Dim gr As System.Drawing.Graphics = e.Graphics
        Dim row As Integer
        Dim yto As Integer
        Dim str As String

        gr.PageUnit = Drawing.GraphicsUnit.Pixel

        'Limit y-loop-end
        yto = (m_y + m_ysize - 1)       'dy+1=visible rows of file display
        If Not (yto < m_lines.Length) Then
            yto = m_lines.Length - 1
        End If

        'Loop through rows
        For row = m_y To yto
            ' Lines are listed 1-based while rows are 0-based. PadLeft right-aligns to
            ' m_LineNoChars, and longer numbers are not cut.
            str = CStr(row + 1)               'we list 1-row
            str = str.PadLeft(m_LineNoChars)
            gr.DrawString(str, m_FileFont, m_brush, 0, (row - m_y) * m_dy)
        Next row

    End Sub

    Private Sub PictureBoxXPos_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles PictureBoxXPos.Paint
        On Error Resume Next
        Dim gr As System.Drawing.Graphics = e.Graphics
        Dim col As Integer
        Dim str As String
        gr.PageUnit = Drawing.GraphicsUnit.Pixel

        ' Each character stands for one column, starting at 1-based column m_x + 1. At a multiple
        ' of ten, a bar and the number are written and col skips past them. Example: col 10 writes
        ' "|10" over columns 10 to 12 and continues at 13.
        str = ""
        col = m_x + 1
        Do While col < m_x + m_xsize
            If col Mod 10 = 0 Then
                'To save space for numbers
                str = str & "|" & VB6.Format(col)
                col = col + 1 + Len(VB6.Format(col))
            Else
                str = str & " "
                col = col + 1
            End If
        Loop
        gr.DrawString(str, m_FileFont, m_brush, 0, 0 * m_dy)
    End Sub

    ''' <summary>
    ''' No range check; values come from the scroll bars. Marking dirty makes every scroll reload
    ''' highlights on the next paint.
    ''' </summary>
    Sub SetOrigin(ByVal x As Integer, ByVal y As Integer)
        On Error Resume Next
        m_x = x
        m_y = y
        m_IsDirty = True
        InvalidateControl(False, False)
    End Sub

    Sub SetOriginX(ByVal x As Integer)
        On Error Resume Next
        m_x = x
        m_IsDirty = True
        InvalidateControl(False, False)
    End Sub

    Sub SetOriginY(ByVal y As Integer)
        On Error Resume Next
        m_y = y
        m_IsDirty = True
        InvalidateControl(False, False)
    End Sub

    Friend Property FileFont() As System.Drawing.Font
        Get
            On Error Resume Next
            FileFont = m_FileFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            On Error Resume Next
            Dim gr As System.Drawing.Graphics
            Dim size5 As SizeF
            Dim size4 As SizeF

            ' m_FileFont is read back from txtMarker so the marker box and the file view use one
            ' font, keeping marker columns in step with file columns.
            If Me.Font Is Nothing Then Exit Property
            txtMarker.Font = Value
            txtMarkerZoom.Font = Value
            m_FileFont = txtMarker.Font

            gr = PictureBoxFile.CreateGraphics
            gr.PageUnit = Drawing.GraphicsUnit.Pixel
            ' MeasureString pads both ends of a string. The width of one character is therefore
            ' the difference between five and four digits. Example: "12345" at 50 px and "1234" at
            ' 41 px give m_dx 9.
            size5 = gr.MeasureString("12345", m_FileFont)
            size4 = gr.MeasureString("1234", m_FileFont)
            m_dx = size5.Width - size4.Width
            ' Half of the leftover padding is where the first glyph starts. With the example
            ' above, m_xoff is (41 - 36) / 2 = 2.5.
            m_xoff = (size4.Width - 4 * m_dx) / 2

            m_dy = m_FileFont.GetHeight(gr)
            gr.Dispose()
            m_yoff = 0
            ' Every layout size is in units of m_dx and m_dy, so a font change relays out the
            ' control.
            DoResize()
        End Set
    End Property

    ''' <summary>
    ''' Inset 1 px from the top, 2 px shorter and 1 px narrower, so adjacent fields stay apart.
    ''' </summary>
    Friend Sub DrawHighLightField(ByVal gr As System.Drawing.Graphics, ByVal brush As System.Drawing.Brush, _
                                  ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer)
        On Error Resume Next
        'Make field slightly smaller for better visibility
        gr.FillRectangle(brush, m_xoff + (0 - m_x + left) * m_dx, _
                                m_yoff + (0 - m_y + top) * m_dy + 1, _
                                width * m_dx - 1, _
                                height * m_dy - 2)
    End Sub

    ''' <summary>
    ''' Reaches 1 px above and below the row, so it looks different from a Field on the same cells.
    ''' </summary>
    Friend Sub DrawHighLightFieldM(ByVal gr As System.Drawing.Graphics, ByVal brush As System.Drawing.Brush, _
                                  ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer)
        On Error Resume Next
        'Make field slightly larger in height for better visibility
        gr.FillRectangle(brush, m_xoff + (0 - m_x + left) * m_dx, _
                                m_yoff + (0 - m_y + top) * m_dy - 1, _
                                width * m_dx - 1, _
                                height * m_dy + 2)
    End Sub

    Friend Sub DrawHighLight(ByVal gr As System.Drawing.Graphics, ByVal brush As System.Drawing.Brush, _
                             ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer)
        On Error Resume Next
        'Normal Highlight
        gr.FillRectangle(brush, m_xoff + (0 - m_x + left) * m_dx, _
                                m_yoff + (0 - m_y + top) * m_dy, _
                                width * m_dx, _
                                height * m_dy)
    End Sub

    ''' <summary>
    ''' Covers the middle 40% of the row: the top moves down 0.3 row and the height loses 0.6 row.
    ''' </summary>
    Friend Sub DrawHighLightLine(ByVal gr As System.Drawing.Graphics, ByVal brush As System.Drawing.Brush, _
                                 ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer)
        On Error Resume Next
        'Smaller Highlight
        gr.FillRectangle(brush, m_xoff + (0 - m_x + left) * m_dx, _
                                m_yoff + (0 - m_y + top + 0.3F) * m_dy, _
                                width * m_dx, _
                                (height - 0.6F) * m_dy)
    End Sub

    Friend Sub DrawOutline(ByVal gr As System.Drawing.Graphics, ByVal pen As System.Drawing.Pen, _
                           ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer)
        On Error Resume Next
        gr.DrawRectangle(pen, m_xoff + (0 - m_x + left) * m_dx, _
                                m_yoff + (0 - m_y + top) * m_dy, _
                                width * m_dx, _
                                height * m_dy)
    End Sub

    ''' <summary>
    ''' Draws lines at column and row boundaries over the first 200 px, to check that m_xoff and
    ''' m_dx match the glyphs. m_dx and m_dy must be positive, or the loops never end.
    ''' </summary>
    Friend Sub DrawGrid(ByVal gr As System.Drawing.Graphics)
        On Error Resume Next
        Dim x As Single, y As Single
        Dim pen As New System.Drawing.Pen(System.Drawing.Color.Red, 1)
        x = m_xoff
        Do
            gr.DrawLine(pen, x, 0, x, 1000)
            x = x + m_dx
        Loop While x < 200
        y = m_yoff
        Do
            gr.DrawLine(pen, 0, y, 1000, y)
            y = y + m_dy
        Loop While y < 200
    End Sub

    '----------------------------
    '--- RubberBand Functions ---
    '----------------------------

    Private Sub RubberBand_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                  Handles PictureBoxFile.MouseDown
        On Error Resume Next
        Dim MousePosClient As System.Drawing.Point
        Dim CposY As Integer

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Right
                'Special: RightClick = Top of new Marker
                MousePosClient = PictureBoxFile.PointToClient(Control.MousePosition)
                CposY = CInt(Int(Pixel2CposY(MousePosClient.Y)))
                RaiseEvent aaCreateMarker(CposY)
                Exit Sub
            Case Windows.Forms.MouseButtons.Left
                'ok continue

            Case Else
                Exit Sub
        End Select
        '-------- Special not processing, now for LeftButton ----------

        'Start drawing a new RubberBand
        Me.m_RubberBand_Drawing = True
        ' Stored in screen coordinates because DrawReversibleFrame draws in screen space.
        ' RubberBand_GetCPos converts back to client pixels.
        Me.m_RubberBand_Pos1 = Control.MousePosition
        Me.m_RubberBand_Pos2 = Me.m_RubberBand_Pos1
    End Sub

    ''' <summary>
    ''' The reversible frame inverts what is under it, so the old frame must be drawn again with the
    ''' same rectangle to erase it before the next one is drawn.
    ''' </summary>
    Private Sub RubberBand_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                  Handles PictureBoxFile.MouseMove
        On Error Resume Next

        'must be drawing a RubberBand
        If Not Me.m_RubberBand_Drawing Then Exit Sub

        'Remove old RubberBand
        Me.RubberBand_DrawHide()

        'Define new RubberBand
        Me.m_RubberBand_Pos2 = Control.MousePosition

        'Draw new RubberBand
        Me.RubberBand_DrawShow()
    End Sub

    Private Function Pixel2CposX(ByVal x As Single) As Single
        On Error Resume Next
        Return (x - m_xoff) / m_dx + m_x
    End Function
    Private Function Pixel2CposY(ByVal y As Single) As Single
        On Error Resume Next
        Return (y - m_yoff) / m_dy + m_y
    End Function

    Private Function Cpos2PixelX(ByVal x As Single) As Single
        On Error Resume Next
        Return m_xoff + (0 - m_x + x) * m_dx
    End Function
    Private Function Cpos2PixelY(ByVal y As Single) As Single
        On Error Resume Next
        Return m_yoff + (0 - m_y + y) * m_dy
    End Function

    Private Function RubberBand_GetCPos(ByRef cx As Integer, ByRef cy As Integer, ByRef cw As Integer, ByRef ch As Integer) As Boolean
        On Error Resume Next
        'get canvas right and bottom
        'Return false if invalid point
        Dim MousePosClient1 As System.Drawing.Point
        Dim MousePosClient2 As System.Drawing.Point
        Dim Cpos1X As Single
        Dim Cpos1Y As Single
        Dim Cpos2X As Single
        Dim Cpos2Y As Single
        Dim tmp As Single

        MousePosClient1 = PictureBoxFile.PointToClient(Me.m_RubberBand_Pos1)
        MousePosClient2 = PictureBoxFile.PointToClient(Me.m_RubberBand_Pos2)
        Cpos1X = Pixel2CposX(MousePosClient1.X)
        Cpos1Y = Pixel2CposY(MousePosClient1.Y)
        Cpos2X = Pixel2CposX(MousePosClient2.X)
        Cpos2Y = Pixel2CposY(MousePosClient2.Y)

        'switch
        If Cpos1X > Cpos2X Then tmp = Cpos1X : Cpos1X = Cpos2X : Cpos2X = tmp
        If Cpos1Y > Cpos2Y Then tmp = Cpos1Y : Cpos1Y = Cpos2Y : Cpos2Y = tmp

        'return results
        cx = CInt(Int(Cpos1X + 0.5))
        cy = CInt(Int(Cpos1Y + 0.5))
        cw = CInt(Int(Cpos2X + 0.5) - cx)
        ch = CInt(Int(Cpos2Y + 0.5) - cy)

        'wrap-up left
        If cw <= 0 Then cx = Int(Cpos1X) : cw = 1
        If ch <= 0 Then cy = Int(Cpos1Y) : ch = 1

        'wrap-up top
        If cx < 0 Then
            cw = cw + cx     '-> cx is neg, reduce len but start at left 0
            cx = 0
            If cw <= 0 Then Return False
        End If
        If cy < 0 Then
            ch = ch + cy     '-> cy is neg, reduce len but start at top 0
            cy = 0
            If ch <= 0 Then Return False
        End If

        Return True
    End Function

    Private Function RubberBand_GetRect(ByRef rect As System.Drawing.Rectangle) As Boolean
        On Error Resume Next
        'get canvas rectangle
        'Return false if invalid point
        Dim cx As Integer
        Dim cy As Integer
        Dim cw As Integer
        Dim ch As Integer
        Dim MousePosScreen1 As Drawing.Point
        Dim MousePosScreen2 As Drawing.Point

        'Get region points
        If Not RubberBand_GetCPos(cx, cy, cw, ch) Then Return False

        ' Define a new RubberBand rectangle in screen coordinates.
        MousePosScreen1 = PictureBoxFile.PointToScreen(New System.Drawing.Point(Cpos2PixelX(cx), Cpos2PixelY(cy)))
        MousePosScreen2 = PictureBoxFile.PointToScreen(New System.Drawing.Point(Cpos2PixelX(cx + cw), Cpos2PixelY(cy + ch)))
        rect = New Drawing.Rectangle(MousePosScreen1.X, _
                                     MousePosScreen1.Y, _
                                     MousePosScreen2.X - MousePosScreen1.X, _
                                     MousePosScreen2.Y - MousePosScreen1.Y _
                                     )
        Return True
    End Function

    Private Sub RubberBand_DrawShow()
        On Error Resume Next
        ' Define a new RubberBand rectangle in screen coordinates.
        m_RubberBand_RectValid = RubberBand_GetRect(Me.m_RubberBand_Rect)
        If m_RubberBand_RectValid Then
            ' Draw the new RubberBand rectangle.
            ControlPaint.DrawReversibleFrame(Me.m_RubberBand_Rect, _
                                            Me.PictureBoxFile.BackColor, _
                                             FrameStyle.Thick)
        End If
    End Sub

    Private Sub RubberBand_DrawHide()
        On Error Resume Next
        If m_RubberBand_RectValid Then
            ' Erase the old RubberBand rectangle 
            ControlPaint.DrawReversibleFrame(Me.m_RubberBand_Rect, _
                                             Me.PictureBoxFile.BackColor, _
                                             FrameStyle.Thick)
        End If
        ' Reset so that a second hide does not draw the frame back.
        m_RubberBand_RectValid = False
    End Sub

    Private Sub RubberBand_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                  Handles PictureBoxFile.MouseUp
        On Error Resume Next
        Dim cx As Integer
        Dim cy As Integer
        Dim cw As Integer
        Dim ch As Integer

        'must be drawing a RubberBand
        If Not Me.m_RubberBand_Drawing Then Exit Sub

        'Stop drawing a RubberBand
        Me.m_RubberBand_Drawing = False

        'Remove the RubberBand
        Me.RubberBand_DrawHide()

        'Get ltwh of current RubberBand
        If Not RubberBand_GetCPos(cx, cy, cw, ch) Then Exit Sub

        ' Absolute 0-based column and line, with width and height of at least 1.
        RaiseEvent aaHighlight(cx, cy, cw, ch)
    End Sub

    Friend Property MarkerEnabled() As Boolean
        Get
            On Error Resume Next
            Return txtMarker.Enabled
        End Get
        Set(ByVal Value As Boolean)
            On Error Resume Next
            txtMarker.Enabled = Value
            txtMarker.BackColor = IIf(Value, SystemColors.Window, SystemColors.Control)
        End Set
    End Property

    ''' <summary>
    ''' Fills txtMarker with the visible slice of the active marker line and txtMarkerZoom with the
    ''' whole marker, or shows a message when no marker is active.
    ''' </summary>
    Private Sub Marker_Draw(ByVal ForceRedraw As Boolean)
        On Error Resume Next
        'Marker never works before we have model
        If ctlModel Is Nothing Then
            Exit Sub
        End If

        'Marker not activated/updated (unless forced)
        If Not ForceRedraw And m_MarkerDrawnX = m_x Then
            'we are still on the same position and not forced -> leave marker alone
            Exit Sub
        End If

        'Turn off textbox updates
        m_NoMarkerUpdates = True

        ' Assigning Text below raises TextChanged. m_NoMarkerUpdates stops those handlers from
        ' writing the displayed text back into the marker.
        If ctlModel.ActiveMarker Is Nothing Then
            '-------------------------------------
            '--- No valid marker in file active ---
            '-------------------------------------
            txtMarker.Enabled = False
            txtMarker.BackColor = SystemColors.Control
            If ctlModel.ActiveField Is Nothing Then
                'Selected none a marker nor a field
                txtMarker.Text = "No Marker or Field selected."
            Else
                'Not a valid marker number
                txtMarker.Text = "Marker Number " & CStr(CType(ctlModel.txtModel.SelectedNode.Tag, iwiBase_Field).m_MarkerNo) _
                                                            & " not defined."
            End If
            txtMarkerZoom.Enabled = False
            txtMarkerZoom.BackColor = SystemColors.Control
            txtMarkerZoom.Text = txtMarker.Text
            cmdMarkerZoom.Enabled = False
        Else
            '---------------------------------
            '--- A valid marker is active. ---
            '---------------------------------
            txtMarker.Enabled = True
            txtMarker.BackColor = SystemColors.Window
            ' Unforced calls are skipped while the origin equals m_MarkerDrawnX. It is only set on
            ' this branch, so with no active marker every call rewrites the message. The box shows
            ' m_xsize - 1 columns from column m_x, padded with spaces. Example: m_x 10 and m_xsize
            ' 40 show 0-based columns 10 to 48.
            m_MarkerDrawnX = m_x
            'Marker Line Window: Copy relevant area
            txtMarker.Text = Mid$(Mid(ctlModel.ActiveMarker(m_MarkerLineNo), m_x + 1, m_xsize - 1) & Space(m_xsize), 1, m_xsize - 1)

            'Marker Line Maximize = Markerzoom
            txtMarkerZoom.Enabled = True
            txtMarkerZoom.BackColor = SystemColors.Window
            txtMarkerZoom.Text = ctlModel.ActiveMarker.MarkerString
            cmdMarkerZoom.Enabled = True

        End If
        'Turn back on textbox updates
        m_NoMarkerUpdates = False
    End Sub

    ''' <summary>
    ''' Writes the edited visible slice back into the marker line; skipped while Marker_Draw fills
    ''' the box.
    ''' </summary>
    Private Sub txtMarker_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMarker.TextChanged
        On Error Resume Next
        Dim str As String
        'Don't do anything of we update programatically
        If m_NoMarkerUpdates Then Exit Sub
        If ctlModel.ActiveMarker Is Nothing Then Exit Sub

        'Text to add is in txtMarker
        'Read current line into str
        str = ctlModel.ActiveMarker(m_MarkerLineNo)
        ' Lines shorter than m_x are padded first so the splice keeps the edit at its on-screen
        ' column. Example: "ABCDEFGH", m_x 2, m_xsize 4 and box text "xyz" give "AB" & "xyz" &
        ' "FGH". RTrim drops the space padding that Marker_Draw added.
        If m_x > str.Length Then str = str & Space(m_x - str.Length)
        'Remove text in visible area (m_x, m_xsize) and add again
        str = RTrim(Mid$(str, 1, m_x) & txtMarker.Text & Mid$(str, 1 + m_x + m_xsize - 1))
        'Save current line into marker
        ctlModel.ActiveMarker(m_MarkerLineNo) = str

        'Update node caption
        ctlModel.txtModel_SetMarkerNodeCaption(ctlModel.ActiveMarker)
        'Update Highlights
        InvalidateControl(True, False)
    End Sub

    Private Sub cmdMarkerZoom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMarkerZoom.Click
        On Error Resume Next
        If txtMarker.Visible Then
            'We will turn on this textbox -> no or invalid events needed
            m_NoMarkerUpdates = True
            'Switch from Zoom to Normal
            cmdMarkerZoom.Text = "^"
            ' The zoom box holds the whole marker string, not only the visible slice. Updates stay
            ' blocked while it is filled so the unchanged text is not written back.
            txtMarkerZoom.Text = ctlModel.ActiveMarker.MarkerString
            txtMarkerZoom.Visible = True
            txtMarker.Visible = False
            'We cannot change when the cursor is on the marker zoomer
            m_NoMarkerUpdates = False
        Else
            'Switch from Normal to Zoom
            cmdMarkerZoom.Text = "v"
            ' Redrawn before the single-line box is shown again, so it reflects edits made in the
            ' zoom box.
            Marker_Draw(True)
            txtMarkerZoom.Visible = False
            txtMarker.Visible = True
        End If
    End Sub

    Private Sub txtMarkerZoom_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMarkerZoom.TextChanged
        On Error Resume Next
        If m_NoMarkerUpdates Then Exit Sub
        If ctlModel Is Nothing Then Exit Sub
        If ctlModel.ActiveMarker Is Nothing Then Exit Sub

        'Use text "as is" (Geschenkt!) to update Marker Model
        ctlModel.ActiveMarker.MarkerString = txtMarkerZoom.Text
        'Update visible area
        ctlModel.txtModel_SetMarkerNodeCaption(ctlModel.ActiveMarker)
        InvalidateControl(True, False)
    End Sub

    Private Sub Me_OnMouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                Handles Me.MouseWheel
        On Error Resume Next
        With VScrollBarFile
            ' e.Delta is 120 per wheel notch, so each notch moves 3 lines. The value is not
            ' clamped: a move past Minimum or Maximum makes the scroll bar throw, the error is
            ' swallowed, and that notch has no effect.
            .Value = .Value - e.Delta / 120 * 3  'each rotation trigger 120
        End With
    End Sub

    ''' <summary>
    ''' InvalidateControl invalidates only the child boxes, not this control, so this handler does
    ''' not trigger itself again.
    ''' </summary>
    Private Sub iwiFixed_frmDesign_ctlFile_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles Me.Invalidated
        On Error Resume Next
        'Heavy overwork, necessary to avoid redraw issues on Marker Access
        InvalidateControl(False, False)
    End Sub

    ''' <summary>
    ''' ReloadHighlights makes the next file paint raise aaHighlightReload. ReloadMarker forces the
    ''' marker box to be refilled even if the origin is unchanged.
    ''' </summary>
    Friend Sub InvalidateControl(ByVal ReloadHighlights As Boolean, ByVal ReloadMarker As Boolean)
        On Error Resume Next
        If ReloadHighlights Then
            m_IsDirty = True
        End If
        Me.PictureBoxFile.Invalidate()
        Me.PictureBoxLineNo.Invalidate()
        Me.PictureBoxXPos.Invalidate()
        Marker_Draw(ReloadMarker)
    End Sub
End Class
