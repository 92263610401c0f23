' Reads an HTML file into memory, maps each <TABLE> element into a tree of start and end
' positions, and turns rows of the selected tables into records for the marker buffer.
' OpenFile_Local loads the file, starts the row reader with tbl_NextRowInit, then hands
' LoadFieldOfNextLine to the buffer as its row source; that callback pulls rows through
' tbl_NextRow and steps to the next listed table when one runs out. The NR_ fields hold the reader
' state, so tbl_NextRowInit must run before tbl_NextRow. Cells are cut at closing </TD or </TH
' tags, with spans becoming filler columns.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Friend Class iwiHtml_Feeder
	Inherits iwiBase_Feeder
	''' <summary>
	''' Same object as m_iwi, typed as iwiHtml so the HTML settings (table list, field list) can be
	''' read; set by Init, which must run before any open.
	''' </summary>
	Private m_iwiHtml As iwiHtml

	''' <summary>
	''' Controls what a row gets in place of a table nested inside it: Exclude adds nothing, Design
	''' adds a " ###Table:n### " marker with the nested table's index, Include adds the nested
	''' table's full HTML.
	''' </summary>
	Friend Enum EmbeddedTableMode
		Exclude
		Design
		Include
	End Enum

	''' <summary>
	''' One node of the table tree built by LoadFile; entry 0 stands for the whole file and entries
	''' 1.. are tables in the order their opening tags appear. pbeg is the 1-based position of the
	''' "&lt;TABLE" text, pend the end of its closing tag as found by EndTagPos, Parent the index of
	''' the enclosing table (0 for top-level), and level the nesting depth with top-level tables at
	''' 0.
	''' </summary>
	Friend Structure IWImportHTMLtbl_type
		Dim Index As Integer
		Dim Parent As Integer
		Dim pbeg As Integer
		Dim pend As Integer
		Dim len_Renamed As Integer
		Dim level As Integer
		Dim tag As String
		Dim treenode As System.Windows.Forms.TreeNode
	End Structure

	''' <summary>
	''' Table numbers parsed from m_iwiHtml.m_HTMLTableNo, how many there are, and the 0-based
	''' position in that list of the table being read; LoadFieldOfNextLine steps through the list in
	''' order.
	''' </summary>
	Private imptype_H_tblno() As Integer
	Private imptype_H_tblnocnt As Integer
	Private imptype_H_tblnocur As Integer
	Private imptype_H_flds() As String

	Private m_IsFileOpened As Boolean
	''' <summary>
	''' Highest m_ColumnNumber among the configured fields; in run mode it caps how many cells each
	''' row keeps.
	''' </summary>
	Private m_ModelFieldNoMax As Integer

	''' <summary>
	''' File number used only inside LoadFile; 0 means no file is open.
	''' </summary>
	Private f As Integer
	''' <summary>
	''' Table tree, raw file text and an upper-cased copy used for case-insensitive tag searches;
	''' positions found in html_ucase are used to cut text out of html, so both must stay the same
	''' length.
	''' </summary>
	Friend tbl() As IWImportHTMLtbl_type
	Friend html As String
	Friend html_ucase As String
	''' <summary>
	''' Number of entries in tbl including entry 0, so real tables are 1 to tblcount - 1; an index
	''' equal to tblcount means no table.
	''' </summary>
	Friend tblcount As Integer
	Private html_len As Integer


	Friend Overrides Sub Init()
		m_iwiHtml = m_iwi
	End Sub

	' RETRIEVES THE FIELD NAMES FROM FIRST ROW IN TABLE
	Friend Overrides Function Designer_FieldNames() As String()

		' m_FieldNameLine is 1-based; zero or less means no header row is set, so no names are
		' offered.
		If m_iwi.m_FieldNameLine <= 0 Then
			Designer_FieldNames = Nothing
			Exit Function
		End If
		' Reads the row at that 0-based buffer position; raw cells still include the opening <TD
		' ...> markup, which StripTags removes below.
		Dim Names() As String = m_Buf.Design_GetFieldNames(m_iwi.m_FieldNameLine - 1)
		If Names Is Nothing Then
			Exit Function
		End If

		Dim i, cnt As Integer

		cnt = UBound(Names)
		For i = 0 To cnt
			Names(i) = StripTags(Names(i))

			Names(i) = m_iwi.FieldNameCaseConvert(Names(i))
			Names(i) = m_iwi.FieldNameCharsConvert(Names(i))
			' A cell that is empty after stripping and conversion gets a positional name, e.g. the
			' third column becomes "Field3".
			If CStr(Names(i)) = "" Then Names(i) = "Field" & CStr(i + 1)

		Next i

		Designer_FieldNames = Names

	End Function

	Friend Overrides Function Designer_OpenFile(ByVal filename As String, ByVal numfields As Integer, ByVal numlines As Integer) As Boolean


		' Design-time open keeps no margin lines.
		Designer_OpenFile = OpenFile_Local(True, filename, numfields, numlines, 0)

    End Function
    Friend Overrides Function OpenFile(ByVal filename As String) As Boolean

        ' Run-time open keeps enough columns for the highest model field number and enough lines
        ' for the most negative line offset plus ten, used both as buffer size and margin.
        OpenFile = OpenFile_Local(False, filename, m_iwi.ModelFieldNoMax(), m_iwi.MostNegLineOffset() + 10, m_iwi.MostNegLineOffset() + 10)

    End Function

	''' <summary>
	''' Returns False only when reading or parsing the file throws; if the settings yield no first
	''' table it still returns True, but IsFileOpen stays False.
	''' </summary>
	Private Function OpenFile_Local(ByVal designmode As Boolean, ByVal filename As String, ByVal numfields As Integer, ByVal numlines As Integer, ByVal numlinesmargin As Integer) As Boolean
		Dim v As iwiHtml_Field
        Dim cntTables As Integer

        m_IsFileOpened = False

        ' The current list position stays -1 until the file has loaded.
        IW_ParseIntegerList(m_iwiHtml.m_HTMLTableNo, imptype_H_tblno, imptype_H_tblnocnt)
		imptype_H_tblnocur = -1

        ReDim imptype_H_flds(numfields - 1)
		m_ModelFieldNoMax = 0

		' Finds the largest column number any field asks for, e.g. fields on columns 2, 5 and 3
		' give 5.
		If Not m_iwiHtml.m_Fields Is Nothing Then
			For	Each v In m_iwiHtml.m_Fields
				If m_ModelFieldNoMax < v.m_ColumnNumber Then m_ModelFieldNoMax = v.m_ColumnNumber
			Next v
		End If

        Try

            ' Read errors propagate here from LoadFile, which turns off local error handling, and
            ' are reported through the error delegate.
            LoadFile(filename)

            imptype_H_tblnocur = 0    ' 0-based
            ' HTMLTableNo_First reports the first table index through cntTables; design mode reads
            ' up to 1000 columns and shows nested tables as markers, run mode reads only up to the
            ' highest field column and leaves nested tables out.
            If m_iwiHtml.HTMLTableNo_First(cntTables) Then

                If designmode Then

                    tbl_NextRowInit(cntTables, 1000, EmbeddedTableMode.Design)

                Else

                    tbl_NextRowInit(cntTables, m_ModelFieldNoMax, EmbeddedTableMode.Exclude)

                End If

                m_IsFileOpened = True

            End If

        Catch ex As Exception
            m_ErrorMessageDelegate.Invoke(basSWLang.g_Text("warnFileOpen") & " " & ex.Message)
            OpenFile_Local = False
            Exit Function

        End Try
        ' A fresh buffer is built on each open and given LoadFieldOfNextLine as its row source.
        m_Buf = Nothing

        m_Buf = New iwiBaseMrk_Buf(m_iwi)

        If designmode Then

            ' In design mode the buffer is filled once and the feeder is marked closed straight
            ' away.
            m_Buf.Design_BufOpen(AddressOf LoadFieldOfNextLine, numfields, numlines, numlinesmargin)

            CloseFile()

        Else

            m_Buf.DiscardMarkers_Init()
            m_Buf.BufOpen(AddressOf LoadFieldOfNextLine, numfields, numlines, numlinesmargin)

        End If

        OpenFile_Local = True

	End Function

	Friend Overrides Function IsFileOpen() As Boolean
		IsFileOpen = m_IsFileOpened
	End Function

	''' <summary>
	''' Only clears the flag; the file itself is closed as soon as LoadFile has read it.
	''' </summary>
	Friend Overrides Sub CloseFile()
		m_IsFileOpened = False
	End Sub

	Friend Overrides Function ProgressPercent() As Single
		' Always 50, since the whole file is read at open and no position is tracked.
		ProgressPercent = 50
	End Function

	Friend Overrides Function GetFieldData(ByRef fld As iwiBase_Field, ByVal Line As Integer) As Object

		Dim v As String

        v = m_Buf.GetField(Line + fld.m_Line, fld.m_ColumnNumber)

        If CType(fld, iwiHtml_Field).m_StripTags Then
            GetFieldData = StripTags(v)
        Else
            GetFieldData = v
        End If

	End Function

	''' <summary>
	''' Row source for the buffer: returns the next row as MaxFields + 1 strings, or Nothing once
	''' every listed table is exhausted.
	''' </summary>
	Private Function LoadFieldOfNextLine(ByVal MaxFields As Integer) As Object()

		Dim flds() As String
		Dim fldcnt As Integer
		Dim i As Integer

		Do
			flds = Nothing
			If tbl_NextRow(flds, fldcnt) Then

				' Only as many cells as the row has are copied, e.g. MaxFields 4 and a 2-cell row
				' fill Rec(1) and Rec(2) and leave Rec(3) and Rec(4) as Nothing.
				Dim fldmax As Integer = MaxFields
				If fldmax > fldcnt Then fldmax = fldcnt

				Dim Rec(MaxFields) As String
                ' Slot 0 repeats the first cell (or "" when missing), so data columns are 1-based
                ' from Rec(1).
                If flds(0) Is Nothing Then Rec(0) = "" Else Rec(0) = flds(0)
				For i = 1 To fldmax
					Rec(i) = flds(i - 1)
				Next i
				LoadFieldOfNextLine = Rec
				Exit Function
			End If
			' The current table is out of rows; a position past the list end ends the loop and
			' yields Nothing.
			imptype_H_tblnocur = imptype_H_tblnocur + 1
			' The next table of the list goes on in the same way as the first.
			If imptype_H_tblnocur < imptype_H_tblnocnt Then tbl_NextRowInit(imptype_H_tblno(imptype_H_tblnocur), NR_fldcntmax, NR_emb_tbl_mode)
		Loop While imptype_H_tblnocur < imptype_H_tblnocnt
		LoadFieldOfNextLine = Nothing
	End Function

#Region "HTML TABLE HANDLING"
	''' <summary>
	''' Builds one node per table under the node of its parent table; since a parent's opening tag
	''' comes before its children's, tbl(Parent).treenode is already set when a child is added. Each
	''' node's Tag holds a boxed copy of its tbl entry, taken after treenode is set.
	''' </summary>
	Friend Sub Designer_LoadTreeViewWithTables(ByVal TreeView1 As System.Windows.Forms.TreeView)
		Dim Node As System.Windows.Forms.TreeNode
		Dim Node2 As System.Windows.Forms.TreeNode
		Dim i As Integer

		With TreeView1
			.LabelEdit = False
			.CausesValidation = False
			.HideSelection = False
			.Nodes.Clear()
			.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		End With

        Node2 = TreeView1.Nodes.Add("HTML File")
        tbl(0).treenode = Node2      'Main Html File
        Node2.Tag = tbl(0)
        Node2.EnsureVisible()

        For i = 1 To tblcount - 1

            Node = New System.Windows.Forms.TreeNode
            Node.Text = basSWLang.g_Text("iwiHtmlTableNode") & ":" & CStr(i) & " " & tag(i)
            tbl(i).treenode = Node
            Node.Tag = tbl(i)

            tbl(tbl(i).Parent).treenode.Nodes.Add(Node)
            Node.EnsureVisible()

        Next I

        Node2.EnsureVisible()
        ' Selects the configured first table when it exists, else table 1, else the file node.
        If m_iwiHtml.HTMLTableNo_First(i) AndAlso i < tblcount Then                 ' TESTER IF TABLE 1 EXIST
            TreeView1.SelectedNode = tbl(i).treenode
        ElseIf tblcount >= 2 Then
            TreeView1.SelectedNode = tbl(1).treenode
        Else
            TreeView1.SelectedNode = Node2
        End If

    End Sub

    '                PARENT(I) =
    '             LENGTH OF ELEMENT "I"
    '                LENG(I) =
    '          TABLE START FOR ELEMENT "I"
    '                PBEG(I) =
    '            TABLE END FOR ELEMENT "I"
    '                PEND(I) =
    '               LEVEL OF TABLE TEXT
    '                LEV(I) =
    '        TAG NAME FOR THE PARENT TABLE
    '                TAG(I) =

    Private ReadOnly Property Parent(ByVal i As Integer) As Integer
        Get
            Parent = tbl(i).Parent
        End Get
    End Property

    Private ReadOnly Property leng(ByVal i As Integer) As Integer
        Get
            ' Length from the "<TABLE" start to the end of its closing tag, e.g. pbeg 10 and pend
            ' 49 give 40.
            leng = tbl(i).pend - tbl(i).pbeg + 1
        End Get
    End Property

    Friend ReadOnly Property pbeg(ByVal i As Integer) As Integer
        Get
            pbeg = tbl(i).pbeg
        End Get
    End Property

    Friend ReadOnly Property pend(ByVal i As Integer) As Integer
        Get
            pend = tbl(i).pend
        End Get
    End Property

    Private ReadOnly Property level(ByVal i As Integer) As Integer
        Get
            level = tbl(i).level
        End Get
    End Property

    Friend ReadOnly Property tag(ByVal i As Integer) As String
        Get
            tag = tbl(i).tag
        End Get
    End Property

    ''' <summary>
    ''' Builds tbl as a stack walk: each "&lt;TABLE" met before the next "&lt;/TABLE" opens a child
    ''' of the current table, and each "&lt;/TABLE" met first closes the current one and returns to
    ''' its parent.
    ''' </summary>
    Friend Sub LoadFile(ByRef fn As String)
        ' Errors go to the caller; OpenFile_Local catches and reports them.
        On Error GoTo 0
        '
        'General variables
        '--------
        Dim tablup As String
        Dim po As Integer
        Dim lb As Integer
        Dim P As Integer
        '
        'Table tree variables
        '--------
        Dim __Index As Integer
        Dim __Level As Integer   'The node level in the table tree
        Dim __lp As Integer
        Dim __pp As Integer

        '
        'Initialize variables
        '---------
        If f > 0 Then
            ' A number left set here means an earlier read stopped between opening and closing the
            ' file.
            FileClose(f)
        End If

        f = FreeFile()

        ' Read entire HTML file into html string and close file
        FileOpen(f, fn, OpenMode.Input, OpenAccess.Read)
        html_len = LOF(f)
        html = InputString(f, html_len)
        FileClose(f)
        f = 0
        '
        ' Create Table-Level header
        '------------------
        ReDim tbl(0)
        ' Entry 0 covers the whole text, 1-based from 1 to html_len.
        tbl(0).Index = 0
        tbl(0).len_Renamed = html_len       'LenHtml
        tbl(0).pend = html_len
        tbl(0).pbeg = 1
        tbl(0).level = 0
        tbl(0).tag = ""
        '
        ' Create Table
        '-------------

        Dim endexist As Boolean
        Dim begexist As Boolean
        Dim TagPend As Integer
        Dim TagPbeg As Integer

        Dim parent_Renamed As Integer
        '
        ' Get table's ends in order

        __Level = 0
        tblcount = 1
        parent_Renamed = 0
        P = 1
        __Level = 0
        html_ucase = UCase(html)
        '
        __pp = InStr(P, html_ucase, "<TABLE")
        begexist = __pp > 0

        ' __lp receives the end of the next closing tag, or html_len when none is left.
        endexist = EndTagPos(html_ucase, "</TABLE", P, html_len, TagPbeg, __lp)
        Do
            ' Worked case: in "<table><tr><td><table></table></td></tr></table>" the outer table
            ' becomes entry 1 (parent 0, level 0) and the inner entry 2 (parent 1, level 1); the
            ' first closing tag sets entry 2's pend, the second sets entry 1's.
            If begexist And __pp < __lp Then
                ReDim Preserve tbl(tblcount)
                With tbl(tblcount)
                    .Index = tblcount
                    .Parent = parent_Renamed
                    .pbeg = __pp
                    .level = __Level
                    ' tbl_NextRowInit later starts reading Len(tag) characters after pbeg.
                    .tag = get_htmltag(html, .pbeg)
                End With
                parent_Renamed = tblcount
                tblcount = tblcount + 1
                P = __pp + 1
                __pp = InStr(P, html_ucase, "<TABLE")
                begexist = __pp > 0
                __Level = __Level + 1
            Else
                ' A closing tag found first ends the innermost open table and pops back to its
                ' parent.
                tbl(parent_Renamed).len_Renamed = __lp - tbl(parent_Renamed).pbeg + 1
                tbl(parent_Renamed).pend = __lp
                parent_Renamed = tbl(parent_Renamed).Parent
                __Level = __Level - 1
                P = __lp + 1
                endexist = EndTagPos(html_ucase, "</TABLE", P, html_len, TagPbeg, __lp)
            End If

        Loop Until Not endexist And Not begexist

    End Sub

    ''' <summary>
    ''' Row-reader state shared by tbl_NextRowInit, tbl_NextRow and tbl_NextRow2: NR_p is the next
    ''' position to read, NR_tbl_end the end of the stretch readable before the next nested table,
    ''' NR_tbl_idx the table being read, NR_tbl_emb_idx the next direct child table (tblcount when
    ''' none is left), and NR_rowspan the rows still covered by a ROWSPAN, per column.
    ''' </summary>
    Dim NR_emb_tbl_mode As EmbeddedTableMode

    Dim NR_tbl_end As Integer
    Dim NR_p As Integer
    Dim NR_fldcntmax As Integer
    Dim NR_tbl_idx As Integer
    Dim NR_tbl_emb_idx As Integer
    Dim NR_rowspan() As Integer

    ''' <summary>
    ''' An index of tblcount or more leaves nothing to read, since NR_p is then set past NR_tbl_end.
    ''' </summary>
    Friend Sub tbl_NextRowInit(ByVal tblidx As Integer, ByVal fldcountmax As Integer, ByVal emb_tbl_mode As EmbeddedTableMode)
        On Error Resume Next

        NR_emb_tbl_mode = emb_tbl_mode
        NR_tbl_emb_idx = tblcount

        NR_tbl_idx = tblidx
        NR_fldcntmax = fldcountmax
        ' Pending row spans are cleared for the new table.
        ReDim NR_rowspan(NR_fldcntmax - 1)

        If tblidx >= tblcount Then               ' TEST FOR LAST TABLE, ASSUMING THAT NO TABLES IS LEFT TO PROCEED
            NR_p = html_len + 1      ' No More Rows
            NR_tbl_end = html_len
        Else
            NR_p = tbl(NR_tbl_idx).pbeg + Len(tbl(NR_tbl_idx).tag)                   ' BEGIN OF CURRENT ROW IN TABLE
            NR_tbl_end = tbl(NR_tbl_idx).pend
            ' Tables are numbered in opening order, so a first direct child, if any, is always
            ' tblidx + 1 with a level one higher; reading then stops just before it.
            If NR_tbl_idx + 1 < tblcount Then    ' TEST FOR EMBEDDED TABLE
                If tbl(NR_tbl_idx + 1).level = tbl(NR_tbl_idx).level + 1 Then
                    NR_tbl_emb_idx = NR_tbl_idx + 1                                  ' EMBEDDED TABLE NUMBER
                    NR_tbl_end = tbl(NR_tbl_emb_idx).pbeg - 1
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills flds with the next row that yields at least one cell and returns True, or returns
    ''' False at the table's end. Rows end at "&lt;/TR"; when a nested table lies before the next
    ''' "&lt;/TR", the row text is stitched together around it.
    ''' </summary>
    Friend Function tbl_NextRow(ByRef flds() As String, ByRef fldcnt As Integer) As Boolean

        Dim lb As Integer
        Dim begexist As Boolean
        Dim TagPbeg As Integer
        Dim TagPend As Integer
        Dim __trfound As Boolean

        Dim __i As Integer

        ReDim flds(NR_fldcntmax - 1)
        tbl_NextRow = False
        ' A row whose parse yields no cells returns False from tbl_NextRow2, so the loop moves on
        ' to the next row.
        Do While Not (NR_p >= NR_tbl_end) And (tbl_NextRow = False)
            If EndTagPos(html_ucase, "</TR", NR_p, NR_tbl_end, TagPbeg, TagPend) Then
                '							 When there is no embedded table or
                '                        when </TR tag was found before next <table tag
                '                        entire row is processed as no-embedded axes
                tbl_NextRow = tbl_NextRow2(html, html_ucase, flds, fldcnt, NR_p, TagPbeg)

                ' Continue after the "</TR" tag's closing bracket.
                NR_p = TagPend + 1

            ElseIf NR_tbl_emb_idx < tblcount Then
                Dim __rowhtml As String
                Dim __rowhtml_ucase As String
                Dim __row_pend As Integer

                '               Embedded Table content is excluded or marked as <table#..#</table>
                '                   Reason: Embedded table tag handling commonly rules out row-span and col-span handling,
                '                         except a couple of simple cases easy to handle (colspan (or rowspan)  x n)*2)
                '
                __rowhtml = ""

                ' Each pass adds text up to the next nested table, then that table per mode, then
                ' jumps past its end; only tables whose Parent is the current table are stopped
                ' at, so deeper ones pass as part of their parent's text.
                Do
                    __rowhtml = __rowhtml & Mid(html, NR_p, NR_tbl_end - NR_p + 1)
                    Select Case NR_emb_tbl_mode
                        Case EmbeddedTableMode.Exclude
                        Case EmbeddedTableMode.Design
                            __rowhtml = __rowhtml & " ###Table:" & CStr(NR_tbl_emb_idx) & "### "
                        Case EmbeddedTableMode.Include
                            __rowhtml = __rowhtml & " " & Mid(html, tbl(NR_tbl_emb_idx).pbeg, tbl(NR_tbl_emb_idx).pend - tbl(NR_tbl_emb_idx).pbeg + 1)
                    End Select
                    NR_p = tbl(NR_tbl_emb_idx).pend + 1
                    '
                    '                             Find index of other embedded tables on the same embedding level
                    '
                    For __i = NR_tbl_emb_idx + 1 To tblcount - 1
                        If tbl(__i).Parent = NR_tbl_idx Then Exit For ' Set embedded table index

                    Next __i
                    '
                    '                               If other embedded table has been found before exiting for...next loop
                    '                               Set "end table tag" begin position
                    '                               else
                    '                               set end table tag begin position to the last table end character
                    '
                    NR_tbl_emb_idx = __i
                    If NR_tbl_emb_idx < tblcount Then
                        NR_tbl_end = tbl(NR_tbl_emb_idx).pbeg - 1
                    Else
                        NR_tbl_end = tbl(NR_tbl_idx).pend
                    End If
                    '
                    '                         Try to find out whether the "</tr" tag occur before next <table tag
                    '
                    __trfound = EndTagPos(html_ucase, "</TR", NR_p, NR_tbl_end, TagPbeg, TagPend)
                Loop Until __trfound Or TagPend >= html_len Or NR_tbl_emb_idx >= tblcount ' IF NO EMBEDDED TABLE OR </TR was found or end of html file was reached
                '                   IF NOT FOUND
                __rowhtml = __rowhtml & Mid(html, NR_p, TagPend - NR_p + 1)
                ' The stitched row is a new string, so parsing restarts at its position 1 with its
                ' own upper-cased copy.
                __rowhtml_ucase = UCase(__rowhtml)
                NR_p = TagPend + 1
                __row_pend = 1
                tbl_NextRow = tbl_NextRow2(__rowhtml, __rowhtml_ucase, flds, fldcnt, __row_pend, TagPbeg)
            Else

                ' End of table has been reached!
                NR_p = NR_tbl_end
                tbl_NextRow = False

            End If


        Loop

    End Function

    ''' <summary>
    ''' Cuts the cells of one row starting at pbeg into flds, counting them in fldcnt, and returns
    ''' True when at least one cell or span filler was stored; pbeg is moved along as cells are
    ''' read.
    ''' </summary>
    Private Function tbl_NextRow2(ByRef str_Renamed As String, _
                                  ByRef str_ucase As String, _
                                  ByRef flds() As String, _
                                  ByRef fldcnt As Integer, _
                                  ByRef pbeg As Integer, _
                                  ByRef pend As Integer) As Boolean

        Dim beg, en As Integer
        Dim lb As Integer
        Dim endexist As Boolean
        Dim begexist As Boolean
        Dim TagPbeg As Integer
        Dim TagPend As Integer
        Dim propvalue As String
        Dim __i As Integer
        Dim __colspan As Integer
        On Error Resume Next
        '
        propvalue = vbNullString
        fldcnt = 0

        tbl_NextRow2 = False

        '
        ' --------     CONVERT <TH/TD tags in <TR> row to start pointers of fields, ---------
        ' --------     update length (TagLen), pointers (TagLpos) outside of  this function       "
        '
        Do While EndCellPos(str_ucase, pbeg, pend - 1, TagPbeg, TagPend) And fldcnt < NR_fldcntmax
            ' Check whether this field is the rowspan continuation of other, e.g. previous field
            '
            While NR_rowspan(fldcnt) > 0
                ' Pending row spans from earlier rows are filled in ahead of the next real cell,
                ' e.g. ROWSPAN=3 in column 0 makes the next two rows start with a filler there
                ' ("###RowSpan###" in Design mode, empty otherwise).
                NR_rowspan(fldcnt) = NR_rowspan(fldcnt) - 1
                If NR_emb_tbl_mode = EmbeddedTableMode.Design Then
                    flds(fldcnt) = "###RowSpan###"
                Else
                    flds(fldcnt) = ""
                End If
                fldcnt = fldcnt + 1
                ' A row that reaches the column cap through fillers ends here.
                If fldcnt >= NR_fldcntmax Then
                    tbl_NextRow2 = True
                    Exit Function
                End If
            End While
            '
            If BegCellPos(str_ucase, pbeg, TagPbeg - 1, beg, en) Then
                __colspan = 1
                If TagPropertyValue(str_ucase, str_Renamed, "COLSPAN", beg, en, propvalue) Then
                    __colspan = CInt(propvalue)
                End If
                If TagPropertyValue(str_ucase, str_Renamed, "ROWSPAN", beg, en, propvalue) Then
                    ' Stores how many following rows to fill, ROWSPAN minus one; Option Strict Off
                    ' lets the text value take part in the subtraction.
                    NR_rowspan(fldcnt) = propvalue - 1
                End If
            End If

            ' The cell text runs from pbeg up to the closing tag, so it still contains the opening
            ' <TD ...> tag and any whitespace before it; callers strip tags when needed.
            flds(fldcnt) = Mid(str_Renamed, pbeg, TagPbeg - pbeg)
            ' A COLSPAN of n adds n - 1 filler columns, e.g. COLSPAN=3 at column 2 fills columns 3
            ' and 4 and the next cell lands in column 5.
            For __i = 1 To __colspan - 1
                If NR_emb_tbl_mode = EmbeddedTableMode.Design Then
                    flds(fldcnt + __i) = "###ColSpan###"
                Else
                    flds(fldcnt + __i) = ""
                End If
            Next __i
            fldcnt = fldcnt + __colspan
            ' The count is capped at the array size so LoadFieldOfNextLine never copies past flds.
            If fldcnt > NR_fldcntmax Then fldcnt = NR_fldcntmax
            pbeg = TagPend + 1
            tbl_NextRow2 = True

        Loop

    End Function

    ''' <summary>
    ''' Sets tagpbeg to the tag's '&lt;' and tagpend to its '&gt;' within pbeg..pend. After the tag
    ''' name only spaces are skipped; any other character stops the scan one place early, e.g.
    ''' "&lt;/TR &gt;" ends at '&gt;' but "&lt;/TRX" ends before 'X'. When the tag is missing, both
    ''' outputs become pend and False is returned.
    ''' </summary>
    Private Function EndTagPos(ByRef str_Renamed As String, _
                                                    ByRef tag As String, _
                                                    ByRef pbeg As Integer, _
                                                    ByRef pend As Integer, _
                                                    ByRef tagpbeg As Integer, _
                                                    ByRef tagpend As Integer) As Boolean

        On Error Resume Next

        tagpbeg = InStr(pbeg, str_Renamed, tag)
        If tagpbeg = 0 Or tagpbeg > pend Then

            tagpbeg = pend
            tagpend = pend
            EndTagPos = False
            Exit Function
        End If

        Dim __endpos As Integer
        Dim __c As String
        For __endpos = tagpbeg + Len(tag) To pend
            __c = Mid(str_Renamed, __endpos, 1)
            If __c = ">" Then Exit For
            If Asc(__c) > Asc(" ") Then
                __endpos = __endpos - 1
                Exit For
            End If
        Next __endpos

        ' A scan that runs off the region, or a bracket exactly at pend, yields pend.
        If __endpos < pend Then
            tagpend = __endpos
        Else

            tagpend = pend
        End If
        EndTagPos = True

    End Function

    ''' <summary>
    ''' Like EndTagPos for opening tags, but tagpend is simply the first '&gt;' after the tag name,
    ''' limited to pend.
    ''' </summary>
    Private Function BegTagPos(ByRef str_Renamed As String, _
                                    ByRef tag As String, _
                                    ByRef pbeg As Integer, _
                                    ByRef pend As Integer, _
                                    ByRef tagpbeg As Integer, _
                                    ByRef tagpend As Integer) As Boolean

        On Error Resume Next

        tagpbeg = InStr(pbeg, str_Renamed, tag)
        If tagpbeg = 0 Or tagpbeg > pend Then
            tagpbeg = pend
            tagpend = pend
            BegTagPos = False
            Exit Function
        End If


        Dim tmp As Integer

        tmp = InStr(tagpbeg + Len(tag), str_Renamed, ">")

        If tmp < pend Then
            tagpend = tmp
        Else
            tagpend = pend
        End If
        BegTagPos = True

    End Function

    ''' <summary>
    ''' Reads an attribute value from the tag between tag_beg and tag_end; the name and '=' are
    ''' searched in the upper-cased text but the value is cut from the original, so its case is
    ''' kept. Returns False, leaving propvalue unchanged, when the name or '=' is missing.
    ''' </summary>
    Private Function TagPropertyValue(ByRef str_ucase As String, _
                                        ByRef str_Renamed As String, _
                                        ByRef prop As String, _
                                        ByRef tag_beg As Integer, _
                                        ByRef tag_end As Integer, _
                                        ByRef propvalue As String) As Boolean
        On Error Resume Next
        Dim pos1 As Integer
        Dim pos2 As Integer
        Dim propbeg As String
        Dim tagstr As String


        tagstr = Mid(str_ucase, tag_beg, tag_end - tag_beg + 1)

        ' The first occurrence of the name anywhere in the tag text is used.
        pos1 = InStr(1, tagstr, prop)       ' IF TAG EXIST
        If pos1 = 0 Then
            Exit Function
        End If

        pos1 = pos1 + Len(prop)

        pos1 = InStr(pos1, tagstr, "=")
        If pos1 = 0 Then
            Exit Function
        End If


        Do
            pos1 = pos1 + 1
            propbeg = Mid(tagstr, pos1, 1)
        Loop While propbeg = " "

        ' Worked case: for <TD colspan="2"> the value starts after the opening quote and ends
        ' before the matching one, giving 2; for <TD colspan=2> it runs to the next space or, with
        ' none, to the last character, so the '>' is left out and the result is again 2.
        If propbeg = "'" Or propbeg = """" Then
            pos1 = pos1 + 1
            pos2 = InStr(pos1, tagstr, propbeg)
        Else
            pos2 = InStr(pos1, tagstr, " ")
        End If

        If pos2 = 0 Then pos2 = Len(tagstr)

        ' pos1 and pos2 are relative to the tag text; adding tag_beg - 1 maps them back into the
        ' full string.
        propvalue = Mid(str_Renamed, pos1 + tag_beg - 1, pos2 - pos1)
        TagPropertyValue = True

    End Function

    ''' <summary>
    ''' Steps through each '&lt;' in pbeg..pend until one starts "&lt;/TD" or "&lt;/TH", so other
    ''' tags inside the cell are passed over, then finds its end as EndTagPos does.
    ''' </summary>
    Private Function EndCellPos(ByRef str_Renamed As String, _
                                ByRef pbeg As Integer, _
                                ByRef pend As Integer, _
                                ByRef tagpbeg As Integer, _
                                ByRef tagpend As Integer) As Boolean
        On Error Resume Next
        tagpbeg = pbeg - 1
        Do
            tagpbeg = InStr(tagpbeg + 1, str_Renamed, "<")
            If tagpbeg = 0 Or tagpbeg > pend Then
                tagpbeg = pend
                tagpend = pend
                EndCellPos = False
                Exit Function
            End If
        Loop Until Mid(str_Renamed, tagpbeg, 4) = "</TD" Or Mid(str_Renamed, tagpbeg, 4) = "</TH"


        Dim __endpos As Integer
        Dim __c As String
        For __endpos = tagpbeg + 4 To pend
            __c = Mid(str_Renamed, __endpos, 1)
            If __c = ">" Then Exit For
            If Asc(__c) > Asc(" ") Then
                __endpos = __endpos - 1
                Exit For
            End If
        Next __endpos

        If __endpos < pend Then
            tagpend = __endpos
        Else

            tagpend = pend
        End If

        EndCellPos = True

    End Function

    ''' <summary>
    ''' Steps through each '&lt;' in pbeg..pend until one starts "&lt;TD" or "&lt;TH" and sets
    ''' tagpend to the first '&gt;' after it, limited to pend; tbl_NextRow2 passes the span to
    ''' TagPropertyValue.
    ''' </summary>
    Private Function BegCellPos(ByRef str_Renamed As String, _
                                ByRef pbeg As Integer, _
                                ByRef pend As Integer, _
                                ByRef tagpbeg As Integer, _
                                ByRef tagpend As Integer) As Boolean
        On Error Resume Next
        tagpbeg = pbeg - 1
        Do
            tagpbeg = InStr(tagpbeg + 1, str_Renamed, "<")
            If tagpbeg = 0 Or tagpbeg > pend Then
                tagpbeg = pend
                tagpend = pend
                BegCellPos = False
                Exit Function
            End If
        Loop Until Mid(str_Renamed, tagpbeg, 3) = "<TD" Or Mid(str_Renamed, tagpbeg, 3) = "<TH"

        Dim tmp As Integer

        tmp = InStr(tagpbeg + 3, str_Renamed, ">")

        If tmp < pend Then
            tagpend = tmp
        Else

            tagpend = pend
        End If
        BegCellPos = True

    End Function

#End Region
End Class
