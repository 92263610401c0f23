''' <summary>
''' Reads a worksheet of an Excel workbook row by row and feeds the rows to the shared marker
''' buffer. OpenFile and Designer_OpenFile both go through OpenFile_Local, which opens the workbook
''' read-only, picks the sheet from m_ExcelRange, measures the used area and creates a new buffer
''' that pulls rows through LoadFieldOfNextLine. LoadFieldOfNextLine reads the sheet in blocks of
''' rows into m_tbl, and m_r tracks the next row across calls. GetFieldData and Designer_FieldNames
''' then read from that buffer, so a file must be opened before they are called.
''' </summary>
Friend Class iwiExcel_Feeder
    Inherits iwiBase_Feeder

    ''' <summary>
    ''' Rough number of cells fetched from Excel per block; the block's row count is derived from it
    ''' in OpenFile_Local.
    ''' </summary>
    Const CHUNK_CELL_COUNT As Integer = 20000
    Private m_iwiExcel As iwiExcel

    Dim m_wb As Microsoft.Office.Interop.Excel.Workbook
    Dim m_sh As Microsoft.Office.Interop.Excel.Worksheet
    Dim m_tbl(,) As Object
    Dim m_r As Integer
    Dim m_c_count, m_r_count, m_r_chunk_size, m_r_chunk_start As Integer

    Friend Overrides Sub Init()
        'IWI_EXCEL-------------------------
        '"iwi" ist hier immer "iwiExcel"-------
        m_iwiExcel = m_iwi

    End Sub

    Friend Overrides Function OpenFile(ByVal filename As String) As Boolean

        ' The line count and the margin are both the most negative line offset plus 10, so fields
        ' that refer to earlier lines still find them in the buffer.
        OpenFile = OpenFile_Local(False, filename, _
                                  m_iwi.ModelFieldNoMax(), m_iwi.MostNegLineOffset() + 10, _
                                  m_iwi.MostNegLineOffset() + 10)

    End Function
    Friend Overrides Function Designer_OpenFile(ByVal filename As String, ByVal numfields As Integer, ByVal numlines As Integer) As Boolean

        Designer_OpenFile = OpenFile_Local(True, filename, numfields, numlines, 0)

    End Function
    Friend Overrides Function Designer_FieldNames() As String()

        Dim fn() As String

        ' m_FieldNameLine counts from 1, and the buffer counts from 0; a value of 0 or less means
        ' there is no header line.
        If (m_iwi.m_FieldNameLine > 0) Then
            fn = m_Buf.Design_GetFieldNames(m_iwi.m_FieldNameLine - 1)
        Else
            fn = Nothing
        End If
        If fn Is Nothing Then Return Nothing
        Dim i As Integer
        For i = 0 To fn.Length - 1
            fn(i) = m_iwi.FieldNameCaseConvert(fn(i))
            fn(i) = m_iwi.FieldNameCharsConvert(fn(i))
            ' A header cell that is empty after conversion gets a name from its position, for
            ' example the third column becomes "Field3".
            If fn(i) = "" Then fn(i) = "Field" & (i + 1)
        Next
        Return fn

    End Function

    Private Function OpenFile_Local(ByVal designmode As Boolean, _
                                    ByVal filename As String, _
                                    ByVal numfields As Integer, _
                                    ByVal numlines As Integer, _
                                    ByVal numlinesmargin As Integer _
                                    ) As Boolean

        Static lastfilename As String
        Static lastrange As String
        Static lastresult As Boolean

        If g_Xls.App() Is Nothing Then Return False

        ' In design mode the same file and sheet setting give back the cached result without
        ' rereading the sheet.
        If designmode AndAlso lastfilename = filename AndAlso lastrange = m_iwiExcel.m_ExcelRange Then
            Return lastresult
        End If

        'prüfen, ob immer noch dieselbe Datei vorliegt, wenn in PERL ein Reset erfolgt ist
        If m_wb Is Nothing Or (lastfilename <> filename) Then
            'Excel-----------------------------------------------------
            m_wb = g_Xls.App().Workbooks.Open(filename, False, True)
            lastfilename = filename
        End If
        lastrange = m_iwiExcel.m_ExcelRange
        m_tbl = Nothing
        Try
            Dim iExcelRange As Integer
            ' A non-numeric sheet setting is reported, and the first sheet is used instead. A sheet name
            ' as the design dialog stores it ("Sheet1$", as the Excel driver lists sheets) picks that sheet.
            If Right(m_iwiExcel.m_ExcelRange, 1) <> "$" AndAlso Not Integer.TryParse(m_iwiExcel.m_ExcelRange, iExcelRange) Then
                m_ErrorMessageDelegate(basSWLang.g_Text("warnExcelRange", m_iwiExcel.m_ExcelRange, filename))
                iExcelRange = 1
            End If
            ' A numeric setting selects the sheet by index. A "$" setting skips TryParse, leaves
            ' iExcelRange at 0, and selects the sheet by its name without the "$".
            m_sh = m_wb.Worksheets(If(iExcelRange > 0, CObj(iExcelRange), m_iwiExcel.m_ExcelRange.TrimEnd("$"c)))
            With m_sh.Cells
                Dim c1 As Integer = 1
                ' The last used cell sets the area read, always counted from A1.
                Dim c2 As Integer = .SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeLastCell).Column
                Dim r1 As Integer = 1
                Dim r2 As Integer = .SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeLastCell).Row
                m_c_count = c2 - c1 + 1
                m_r_count = r2 - r1 + 1
                ' Rows per block come from the column count, for example 9 columns give 20000 / 10
                ' + 1 = 2001 rows.
                m_r_chunk_size = CInt(CHUNK_CELL_COUNT / (m_c_count + 1) + 1)
                ' Starting one block before row 0 makes the first LoadFieldOfNextLine call load a
                ' block.
                m_r_chunk_start = -m_r_chunk_size
                m_r = 0
            End With
        Catch ex As Exception
            ' Design mode fails quietly, while a normal open reports the sheet setting together
            ' with the Excel error.
            If Not designmode Then m_ErrorMessageDelegate(basSWLang.g_Text("warnExcelRange", m_iwiExcel.m_ExcelRange, filename) & " " & ex.Message)
            lastresult = False
            OpenFile_Local = False
            Exit Function
        End Try

        If m_sh Is Nothing Then Return False

        m_Buf = Nothing
        ' Each successful open gets a new buffer, so rows from an earlier sheet are not carried
        ' over.
        m_Buf = New iwiBaseMrk_Buf(m_iwi)
        If designmode Then
            m_Buf.Design_BufOpen(AddressOf LoadFieldOfNextLine, numfields, numlines, numlinesmargin)
        Else
            m_Buf.DiscardMarkers_Init()
            m_Buf.BufOpen(AddressOf LoadFieldOfNextLine, numfields, numlines, numlinesmargin)
        End If

        lastresult = True
        OpenFile_Local = True

    End Function

    Friend Overrides Sub CloseFile()

        ' Errors while closing are ignored, and m_wb is cleared anyway, so IsFileOpen then returns
        ' False.
        On Error Resume Next
        'Excel-----------------------------------------------------
        If Not m_wb Is Nothing Then m_wb.Close()
        m_wb = Nothing

    End Sub
    Friend Overrides Function GetFieldData(ByRef fld As iwiBase_Field, ByVal Line As Integer) As Object
        ' The field's own line offset is added to the requested line before the buffer is read.
        Return m_Buf.GetField(Line + fld.m_Line, fld.m_ColumnNumber)
    End Function
    Friend Overrides Function IsFileOpen() As Boolean

        Return Not m_wb Is Nothing

    End Function

    Friend Overrides Function ProgressPercent() As Single
        Return 50
    End Function

    Private Function LoadFieldOfNextLine(ByVal MaxFields As Integer) As Object()

        Dim ccount As Integer
        Dim result() As Object


        ' Returning Nothing once every used row has been read tells the buffer the sheet has
        ' ended.
        If Not m_r < m_r_count Then Return Nothing

        ' When m_r passes the current block, the next block is read from Excel in one call. Its
        ' rows may extend past the last used row, but the check above keeps them from being read.
        If Not m_r < (m_r_chunk_start + m_r_chunk_size) Then
            m_r_chunk_start = m_r
            Dim r As Microsoft.Office.Interop.Excel.Range = m_sh.Range(m_sh.Cells(m_r_chunk_start + 1, 1), m_sh.Cells(m_r_chunk_start + m_r_chunk_size, m_c_count))
            m_tbl = r.Value2
        End If

        If m_tbl Is Nothing Then Return Nothing

        ' Value2 gives a 1-based array, so the first row of a block has offset 1.
        Dim lineoffset As Integer = m_r - m_r_chunk_start + 1

        ' The array holds MaxFields + 1 slots. Slot 0 holds column 1 as text, and slots 1 onward
        ' hold the raw cell values.
        ReDim result(MaxFields)

        ccount = m_c_count
        ' Columns beyond MaxFields are dropped, and slots beyond the sheet's columns stay Nothing.
        If ccount > MaxFields Then ccount = MaxFields

        If m_tbl(lineoffset, 1) IsNot Nothing Then
            result(0) = m_tbl(lineoffset, 1).ToString
        Else
            result(0) = ""
        End If

        Dim c As Integer
        For c = 1 To ccount
            Try
                result(c) = m_tbl(lineoffset, c)
                ' Empty cells become "", so callers never get Nothing for a column that exists on
                ' the sheet.
                If result(c) Is Nothing Then result(c) = ""
            Catch ex As Exception
                result(c) = ""
            End Try
        Next

        m_r += 1

        LoadFieldOfNextLine = result

    End Function
End Class
