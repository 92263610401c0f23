' Writes import records into an Excel worksheet, either in a workbook it opens or creates from
' OutputFile or, when g_AddinAppExcel is set, in the Excel session already running. DatabaseOpen
' must run first, then TableOpen, which finds the header row at m_TableName, maps export fields to
' columns, picks the first free row and, for updates, indexes existing rows by key. RecordInsert
' buffers rows in per-column-block arrays that XlsArr_copy_to_xls writes in bulk, while
' RecordUpdate writes matching rows cell by cell through store_row. TableClose flushes the buffer,
' and DatabaseClose resizes the name, then saves and closes the workbook.
Imports Microsoft.Office.Interop

<System.Runtime.InteropServices.ComVisible(False)> Public Class iwoExcel
    Inherits iwoBase

    <System.Xml.Serialization.XmlElement("OutputFile")> Public m_OutputFile As String = ""
    <System.Xml.Serialization.XmlElement("TableName")> Public m_TableName As String = "" 'cell or range
    <System.Xml.Serialization.XmlElement("DateFormat")> Public m_DateFormat As String = ""
    <System.Xml.Serialization.XmlElement("NumericFormat")> Public m_NumericFormat As String = ""
    <System.Xml.Serialization.XmlElement("OutputFieldNames")> Public m_OutputFieldNames As Boolean = True 'output field names as first line
    <System.Xml.Serialization.XmlElement("ScreenUpdating")> Public m_ScreenUpdating As Boolean = True 'Update screen while copying

    ''' <summary>
    ''' Row index relative to m_XlsRange, where row 1 holds the header, at which the next flushed
    ''' buffer block starts; after the last flush it points just past the data.
    ''' </summary>
    Private m_ExportLineNo As Integer 'Current line number
	''' <summary>
	''' Width of the table in columns, counted from m_XlsRange's first column.
	''' </summary>
	Private m_XlsTableColCount As Integer
    ''' <summary>
    ''' Maps an update key built by UpdKey to an Object array of the relative row numbers carrying
    ''' that key.
    ''' </summary>
    Private m_UpdCollection As Collection 'Collection of rows and update key values
    Private m_XlsRange As Excel.Range
    Private m_XlsWB As Excel.Workbook
	Private m_DbOpened As Boolean = False
	
	Friend Overrides Function StatName() As String
		StatName = "OE"
	End Function
	Public Overrides Function ToString() As String
		ToString = "Excel Spreadsheet"
	End Function
	Friend Overrides Function Capabilities() As CapabilitiesEnum
		' The capability flags are distinct bits, so adding them combines them.
		Capabilities = CapabilitiesEnum.TableAppend + CapabilitiesEnum.RecordUpdate + CapabilitiesEnum.TableDrop + CapabilitiesEnum.RecordInsert
	End Function
	Friend Overrides Sub SetDefaults(ByVal name As String)
        m_TableName = "A1"
        m_OutputFile = name & "_Output.xlsx"
	End Sub
	Friend Overrides Sub PropertyBag_Init()
		Dim p As PropertySpec
        Dim cat As String

        m_PropertyBag = New PropertyBag
        AddHandler m_PropertyBag.GetValue, AddressOf PropertyBag_GetValue
        AddHandler m_PropertyBag.SetValue, AddressOf PropertyBag_SetValue

        cat = "1. " & g_Text("propCat_Mandatory")
        ' In add-in mode the data goes into the running Excel session, so no output file is
        ' offered.
        If g_AddinAppExcel Is Nothing Then
            p = New PropertySpec("OutputFile", g_Text("propExcelFile"), GetType(String), cat, "The output is stored in this file")
            m_PropertyBag.Properties.Add(p.FileOpenDialog_Setup("Select output file", "Excel files (*.xls)|*.xls|All Files (*.*)|*.*"))
            p.m_FileDialog.CheckFileExists = False
        End If
        p = New PropertySpec("CellOrRange", g_Text("propCellOrRange"), GetType(String), cat, g_Text("propCellOrRangeHelp"))
        m_PropertyBag.Properties.Add(p)
		' The base properties are placed in the same mandatory category.
		PropertyBag_Init_BASE(cat)
		
        cat = "2. " & g_Text("propCat_Optional")
		p = New PropertySpec("OutputFieldnames", "Output Fieldnames", GetType(Boolean), cat, "Output fieldnames to the first line of the output file", True)
		m_PropertyBag.Properties.Add(p)
        p = New PropertySpec("DateFormat", g_Text("propDateFormat"), GetType(String), cat, g_Text("propDateFormatHelp"))
		m_PropertyBag.Properties.Add(p.Combo_Setup(New String() {"", "mm/dd/yyyy", "d-mmm-yyyy", "d.m.y", "yyyy-dd-mm", "Or enter own..."}))
        p = New PropertySpec("NumericFormat", g_Text("propNumberFormat"), GetType(String), cat, g_Text("propNumberFormatHelp"))
        m_PropertyBag.Properties.Add(p.Combo_Setup(New String() {"", "#,##0.00", "_($* #,##0.00_)", "0.000E+00", "Or enter own..."}))
        p = New PropertySpec("ScreenUpdating", "Screen Updating", GetType(Boolean), cat, "Update the Excel screen while importing.", True)
        m_PropertyBag.Properties.Add(p)

    End Sub
    Private Sub PropertyBag_GetValue(ByVal sender As System.Object, ByVal e As PropertySpecEventArgs)
        Dim v As Object = Nothing
        ' The base handler gets the first chance and returns True when it supplied the value, so
        ' only this class's own tags reach the Select.
        If PropertyBag_GetValue_BASE((sender), e) Then Exit Sub
        Select Case e.Property.Tag
            Case "OutputFile" : v = m_OutputFile
            Case "CellOrRange" : v = m_TableName
            Case "OutputFieldnames" : v = m_OutputFieldNames
            Case "DateFormat" : v = m_DateFormat
            Case "NumericFormat" : v = m_NumericFormat
            Case "ScreenUpdating" : v = m_ScreenUpdating
        End Select
        e.Value = v
    End Sub
    Private Sub PropertyBag_SetValue(ByVal sender As System.Object, ByVal e As PropertySpecEventArgs)
        Dim v As Object
        ' Same order as in GetValue: base properties are stored by the base handler before this
        ' class's tags are matched.
        If PropertyBag_SetValue_BASE((sender), e) Then Exit Sub
        v = e.Value
        Select Case e.Property.Tag
            Case "OutputFile" : m_OutputFile = CType(v, String)
            Case "CellOrRange" : m_TableName = CType(v, String)
            Case "OutputFieldnames" : m_OutputFieldNames = CType(v, Boolean)
            Case "DateFormat" : m_DateFormat = CType(v, String)
            Case "NumericFormat" : m_NumericFormat = CType(v, String)
            Case "ScreenUpdating" : m_ScreenUpdating = CType(v, Boolean)
        End Select
    End Sub
    Private ReadOnly Property OutputFile As String
        Get
            ' Every use of the output file goes through this property, so the stored setting is
            ' passed through IW_ExpandEnviron each time.
            OutputFile = IW_ExpandEnviron(m_OutputFile)
        End Get
    End Property
    Friend Overrides Sub Dialog_ViewTable()
        ' Standalone, the saved file is handed to the shell. In add-in mode the table is shown in
        ' the running Excel session instead.
        If g_AddinAppExcel Is Nothing Then
            g_Xls.ShellExec(System.IO.Path.GetFullPath(OutputFile))
        Else
            Try
                If g_AddinAppExcel Is Nothing Then
                    g_Xls.ShellExec(System.IO.Path.GetFullPath(OutputFile))
                Else
                    m_XlsWB = g_Xls.App.ActiveWorkbook
                End If
            Catch ex As Exception
                g_MsgBx("Could not open spreadsheet: " & ex.Message)
                Exit Sub
            End Try
            Try
                m_XlsRange = g_Xls.App.Range(m_TableName)
                ' Reading the first cell makes a bad cell or range reference fail here, with its
                ' own message, before the Goto.
                Dim v As Object = m_XlsRange.Cells(1, 1).Value
            Catch ex As Exception
                g_MsgBx("Destination cell or range not found '" & m_TableName & "': " & ex.Message)
                Exit Sub
            End Try
            Try
                ' Turned on so the jump to the table is visible even if an export left updating
                ' off.
                g_Xls.App.ScreenUpdating = True
                g_Xls.App.Goto(m_XlsRange, True)
            Catch ex As Exception
                g_MsgBx("Cell move failed: " & ex.Message)
            End Try
        End If
    End Sub
	Friend Overrides Function DatabaseOpen() As Boolean
        ' Only in standalone mode is a workbook opened: an existing file is opened without
        ' updating links, otherwise a new workbook is added and saved to the path on close.
        If g_AddinAppExcel Is Nothing Then
            Try
                m_XlsWB = Nothing
                If Not FileExists(System.IO.Path.GetFullPath(OutputFile)) Then
                    m_XlsWB = g_Xls.App.Workbooks.Add
                Else
                    m_XlsWB = g_Xls.App.Workbooks.Open(System.IO.Path.GetFullPath(OutputFile), False)
                End If
                ' A read-only workbook could not be saved in DatabaseClose, so it is closed
                ' unsaved and opening fails.
                If m_XlsWB.ReadOnly Then
                    m_import.Log_Message(g_Text("errExcelReadOnly", OutputFile))
                    m_XlsWB.Close(False)
                    m_XlsWB = Nothing
                    Return False
                End If
            Catch ex As Exception
                m_import.Log_Message(g_Text("errOutputFile", OutputFile) & " " & ex.Message)
                If m_XlsWB IsNot Nothing Then
                    Try
                        m_XlsWB.Close(False)
                    Catch
                    End Try
                    m_XlsWB = Nothing
                End If
                Return False
            End Try
        End If
        Try
            ' A failure to set screen updating is ignored and does not stop the open.
            g_Xls.App.ScreenUpdating = m_ScreenUpdating
        Catch ex As Exception
        End Try

        ' Lets DatabaseClose act only once for each successful open.
        m_DbOpened = True
        Return True
    End Function
    Protected Overrides Function TableExists() As Boolean
    End Function
    Protected Overrides Sub TableDrop()
	End Sub
	Friend Overrides Function TableOpen() As Boolean
        Dim i, o As Integer
        Dim rowstr As String
        Dim xls_hv As String
        Dim xlNbrLines As Integer
        Dim xlFirstLine As Integer
        Dim xlcolcount As Integer
        Dim strArray() As String

        Try
            m_XlsRange = g_Xls.App.Range(m_TableName)
            ' The header cell's value decides below whether a header row must be written.
            xls_hv = m_XlsRange.Cells(1, 1).Value
        Catch ex As Exception
            m_import.Log_Message(g_Text("errOutputCell", m_TableName))
            GoTo ExitError
        End Try

        Try
            ' A blank first cell means no table yet, so the header is written from m_Fields. With
            ' a drop action an existing header is rewritten after confirmation; cells below it are
            ' not cleared.
            If xls_hv = "" Then
                If Not TableCreate() Then
                    Return False
                End If
            Else
                If ActionDrop Then
                    If Not ConfirmDrop() Then
                        Return False
                    End If
                    If Not TableCreate() Then
                        Return False
                    End If
                End If
            End If

            xlNbrLines = m_XlsRange.Worksheet.Rows.Count
            xlFirstLine = m_XlsRange.Row
            If m_OutputFieldNames Then
                xlFirstLine += 1
            End If
            ' Row capacity below the first data row. For a sheet of 1048576 rows with the table at
            ' row 1 and field names on, data starts at row 2 and at most 1048575 rows can be
            ' inserted.
            XlsArr_RowNoMax = xlNbrLines - xlFirstLine + 1
            XlsArr_ColNoMax = m_XlsRange.Worksheet.Columns.Count - m_XlsRange.Column + 1

            ' A single cell means the table runs right to the last filled header cell: a header in
            ' A1:D1 with range A1 gives 4 - 1 + 1 = 4 columns.
            If m_XlsRange.Rows.Count = 1 And m_XlsRange.Columns.Count = 1 Then
                ' The output is only one cell, and not a range of cells
                m_XlsTableColCount = m_XlsRange.End(Excel.XlDirection.xlToRight).Column - m_XlsRange.Column + 1
            Else
                m_XlsTableColCount = m_XlsRange.Columns.Count
            End If
            If m_XlsTableColCount = 0 Then
                'Blank first cell: create table
                If Not TableCreate() Then
                    Return False
                End If
                m_XlsTableColCount = m_Fields.Length
            End If


            ' The header names in row 1 are handed to ExportFieldsInit.
            ReDim strArray((m_XlsTableColCount - 1))
            For xlcolcount = 0 To m_XlsTableColCount - 1
                strArray(xlcolcount) = m_XlsRange.Cells(1, xlcolcount + 1).Value
            Next xlcolcount
            If Not ExportFieldsInit((strArray)) Then
                Return False
            End If
            For i = 0 To m_ExportFieldCount - 1
                ' Shifted by one so TblColumn can be passed straight to Cells, which counts from
                ' 1.
                m_ExportFields(i).TblColumn += 1
            Next i

            XlsArr_Init()
            If ActionAppend Then
                ' For a single-cell table the first free row is found per column. With the table
                ' at A1 and UsedRange rows 1 to 10, usedrows = 1 + 10 - 1 + 1 = 11, so each column
                ' is scanned upward from row 12; if the lowest filled row is 10, m_ExportLineNo =
                ' 10 + 1 - 1 + 1 = 11.
                If m_XlsRange.Rows.Count = 1 And m_XlsRange.Columns.Count = 1 Then
                    ' The output is only one cell, and not a range of cells
                    Dim l As Integer
                    Dim usedrows, lastrow, last As Integer
                    usedrows = m_XlsRange.Worksheet.UsedRange.Row + m_XlsRange.Worksheet.UsedRange.Rows.Count - m_XlsRange.Row + 1
                    lastrow = 0
                    For l = 0 To m_XlsTableColCount - 1
                        last = m_XlsRange.Offset(usedrows, l).End(Excel.XlDirection.xlUp).Row
                        If lastrow < last Then lastrow = last
                    Next l
                    m_ExportLineNo = lastrow + 1 - m_XlsRange.Row + 1
                    If m_ExportLineNo < 1 Then m_ExportLineNo = 1
                Else
                    ' For a multi-cell range, appending starts in the row after the range.
                    m_ExportLineNo = m_XlsRange.Rows.Count + 1
                End If
            Else
                ' Without append, output starts right below the header and overwrites existing
                ' rows.
                m_ExportLineNo = 2
            End If

            If ActionUpdate Then
                Dim fld As iwoBase_Field

                m_UpdCollection = New Collection
                ' Indexes every existing data row between the header and the first free row, using
                ' the same "X" plus value key that UpdKey builds from a record, so matching rows
                ' can be found later.
                For o = 2 To m_ExportLineNo - 1
                    rowstr = ""
                    For Each fld In m_UpdFields
                        rowstr += "X"
                        rowstr &= m_XlsRange.Cells(o, fld.TblColumn).Value
                    Next fld
                    UpdCollectionAdd(o, rowstr)
                Next
            End If

            Return True

        Catch ex As Exception
            m_import.Log_Message(g_Text("errOutputCell", m_TableName) & " " & ex.Message)
            Exit Try
        End Try
' DatabaseOpen may have turned screen updating off, so it is restored on failure.
ExitError:
        g_Xls.App.ScreenUpdating = True
        Return False
    End Function
    Friend Overrides Function TableCreate() As Boolean
        Dim i As Integer
        Dim newfield As iwoBase_Field

        For i = 0 To m_Fields.Length - 1
            newfield = m_Fields(i)
            ' Writes field names into row 1 of the range, one per column in m_Fields order; other
            ' cells are left as they are.
            m_XlsRange.Cells(1, i + 1).Value = newfield.Name
            newfield = Nothing
        Next

        Return True
    End Function
    Friend Overrides Function RecordInsert() As Boolean
        On Error Resume Next
		
        ' False when the sheet's row capacity is used up; the record is then not written.
        If Not XlsArr_RecordInsert() Then
            Return False
        End If

        ' After buffering, XlsArr_RowNo already counts this record, so its row is m_ExportLineNo +
        ' XlsArr_RowNo - 1. This also holds after a flush at 1000 rows: m_ExportLineNo has grown
        ' by 1000 and XlsArr_RowNo is 0, giving the same row.
        If ActionUpdate Then UpdCollectionAdd(m_ExportLineNo + XlsArr_RowNo - 1, UpdKey())
        Return True
    End Function
    Friend Overrides Function RecordUpdate() As Boolean
        On Error Resume Next
		Dim i As Integer = 0
		Dim rowstr As String = ""
        Dim v, a As Object

        rowstr = UpdKey()
        Err.Clear()
        ' An unknown key raises an error under On Error Resume Next, so Err.Number tells whether
        ' any row matches.
        v = m_UpdCollection(rowstr)
        If Err.Number = 0 Then
            ' Buffered rows are written first so that a later bulk flush cannot overwrite an
            ' update to a row inserted in this run.
            If XlsArr_RowNo > 0 Then XlsArr_copy_to_xls()
            ' Every row stored under the key is rewritten, so duplicate keys update all their
            ' rows.
            For Each a In v
                Call store_row(a)
                i += 1
            Next a
        End If
		' True only when at least one row was rewritten.
		RecordUpdate = (i > 0)
	End Function
	
	Friend Overrides Sub TableClose()
        ' Writes rows still held in the buffer, fewer than 1000.
        If XlsArr_RowNo > 0 Then
            XlsArr_copy_to_xls()
        End If
	End Sub
    Friend Overrides Sub DatabaseClose()

        On Error Resume Next

        ' Guards against a second close or a close without a successful open.
        If Not m_DbOpened Then
            Exit Sub
        End If
        m_DbOpened = False

        Dim loopc As Integer
        ' Clear lines after output table in case uses is reusing the spreadsheet
        For loopc = 1 To m_XlsTableColCount
            ' Blanks the row after the last written row across the table's width.
            m_XlsRange.Cells(m_ExportLineNo, loopc).Value = Nothing
        Next loopc

        ' Points the workbook name m_TableName at the header plus all written rows, e.g. with data
        ' ending at relative row 10 it covers Cells(1,1) to Cells(10, width). When m_TableName is
        ' not an existing name, the error is ignored under On Error Resume Next.
        g_Xls.App.Names(m_TableName).Value = "=" & m_XlsRange.Worksheet.Name & "!" & g_Xls.App.Range(m_XlsRange.Cells(1, 1), m_XlsRange.Cells(m_ExportLineNo - 1, m_XlsTableColCount)).Address(ReferenceStyle:=Excel.XlReferenceStyle.xlA1)

        g_Xls.App.ScreenUpdating = True
        g_Xls.App.Goto(g_Xls.App.Range(m_XlsRange.Cells(1, 1), m_XlsRange.Cells(m_ExportLineNo - 1, m_XlsTableColCount)), True)

        ' Saving and closing happen only for a workbook this class opened; in add-in mode the
        ' user's workbook stays open unsaved.
        If g_AddinAppExcel Is Nothing Then
            Err.Clear()
            ' Alerts are off so SaveAs overwrites an existing file without asking.
            g_Xls.App.DisplayAlerts = False
            If Not m_XlsWB.ReadOnly Then
                m_XlsWB.SaveAs(System.IO.Path.GetFullPath(OutputFile))
            End If
            If Err.Number <> 0 Then
                m_import.Log_Message(g_Text("errExcelSave", OutputFile) & " " & Err.Description)
            End If

            Err.Clear()
            m_XlsRange = Nothing
            m_XlsWB.Close(False)
            m_XlsWB = Nothing
            If Err.Number <> 0 Then
                m_import.Log_Message(g_Text("warnExcelClose") & " " & Err.Description)
            End If

        End If

    End Sub

    ''' <summary>
    ''' A Collection rejects a duplicate key and cannot replace an item in place. On a duplicate,
    ''' the stored row array is extended, removed and added again. A key seen at rows 3 and 7 ends
    ''' up as {3, 7}.
    ''' </summary>
    ''' <summary>
    ''' The record's key in m_UpdCollection: "X" and the value of each update field, the same shape
    ''' as TableOpen builds from the sheet's cells.
    ''' </summary>
    Private Function UpdKey() As String
        On Error Resume Next
        Dim fld As iwoBase_Field
        UpdKey = ""
        For Each fld In m_UpdFields
            UpdKey += "X"
            UpdKey &= fld.Data
        Next fld
    End Function
    Private Sub UpdCollectionAdd(ByRef row As Integer, ByRef keystr As String)
        On Error Resume Next
        m_UpdCollection.Add(New Object() {row}, keystr)
        If Err.Number = 0 Then Exit Sub
        Dim vals As Object

        vals = m_UpdCollection(keystr)
        ReDim Preserve vals(UBound(vals) + 1)
        vals(UBound(vals)) = row

        m_UpdCollection.Remove(keystr)
        m_UpdCollection.Add(vals, keystr)
    End Sub
    ''' <summary>
    ''' Writes one record straight into the sheet row, setting each cell's number format from the
    ''' first letter of the field's TblType (T text, N numeric, D date) before its value. CRLF is
    ''' replaced by LF so a line break is stored as a single LF.
    ''' </summary>
    Private Sub store_row(ByVal row As Integer)
        On Error Resume Next
		Dim x As String

        Dim fld As iwoBase_Field
        For Each fld In m_ExportFields
            Select Case UCase(Left(fld.TblType, 1))
                Case "T" : m_XlsRange.Cells(row, fld.TblColumn).NumberFormat = "@"
                Case "N" : m_XlsRange.Cells(row, fld.TblColumn).NumberFormat = m_NumericFormat
                Case "D" : m_XlsRange.Cells(row, fld.TblColumn).NumberFormat = m_DateFormat
            End Select
            x = ""
            x = fld.Data
            x = Replace(x, vbCrLf, vbLf)
            m_XlsRange.Cells(row, fld.TblColumn).Value = x
        Next fld
    End Sub


    ''' <summary>
    ''' Rows the sheet can take below the first data row, set in TableOpen.
    ''' </summary>
    Private XlsArr_RowNoMax As Integer
    ''' <summary>
    ''' Rows now buffered, and rows inserted in total, checked against XlsArr_RowNoMax.
    ''' </summary>
    Private XlsArr_RowNo, XlsArr_RowNoTot As Integer
    Private XlsArr_ColNoMax As Integer
    Private XlsArr_ColCnt As Integer
    ''' <summary>
    ''' One entry per export field in column order, telling which block array and which column
    ''' offset receive its value.
    ''' </summary>
    Private XlsArr_Col() As XlsArr_Column
    Private Structure XlsArr_Column
        Dim efld As iwoBase_Field
        Dim arridx As Integer
        Dim c As Integer
    End Structure
    Private XlsArr_ArrCnt As Integer
    ''' <summary>
    ''' One entry per run of adjacent sheet columns, with a 2-D buffer and the first and last Cells
    ''' column of the run.
    ''' </summary>
    Private XlsArr_Arr() As XlsArr_Array
    Private Structure XlsArr_Array
        Dim arr(,) As Object
        Dim colFirst As Integer
        Dim colLast As Integer
    End Structure

    Private Sub XlsArr_Init()
        Dim c, i As Integer
        ' Lookup of export fields by sheet column, grown when a column lies past its end.
        Dim t(100) As iwoBase_Field
        Dim idxFirst As Integer

        XlsArr_RowNoTot = 0
        XlsArr_RowNo = 0
        XlsArr_ColCnt = 0
        ReDim XlsArr_Col(m_ExportFieldCount - 1)
        XlsArr_ArrCnt = 0
        ReDim XlsArr_Arr(m_ExportFieldCount - 1)

        For i = 0 To m_ExportFieldCount - 1
            If t.GetUpperBound(0) < m_ExportFields(i).TblColumn Then
                ReDim Preserve t(m_ExportFields(i).TblColumn + 20)
            End If
            t(m_ExportFields(i).TblColumn) = m_ExportFields(i)
        Next i

        idxFirst = -1

        ' Groups adjacent columns into blocks. With fields at columns 1, 2, 3 and 5, column 4
        ' closes block 0 (colFirst 1, colLast 3, offsets 0 to 2) and column 6 closes block 1
        ' (colFirst 5, colLast 5, offset 0).
        For c = 0 To t.GetUpperBound(0)
            If Not (t(c) Is Nothing) Then
                If idxFirst < 0 Then idxFirst = c

                XlsArr_Col(XlsArr_ColCnt).arridx = XlsArr_ArrCnt
                XlsArr_Col(XlsArr_ColCnt).c = c - idxFirst
                XlsArr_Col(XlsArr_ColCnt).efld = t(c)
                XlsArr_ColCnt += 1

            Else
                If idxFirst > 0 Then
                    ' The buffer holds rows 0 to 1000, more than the 1000 kept before a flush.
                    ReDim XlsArr_Arr(XlsArr_ArrCnt).arr(1000, c - idxFirst)
                    XlsArr_Arr(XlsArr_ArrCnt).colFirst = idxFirst
                    XlsArr_Arr(XlsArr_ArrCnt).colLast = c - 1
                    XlsArr_ArrCnt += 1
                    idxFirst = -1
                End If
            End If
        Next
        ' Trims the array to the blocks actually built.
        ReDim Preserve XlsArr_Arr(XlsArr_ArrCnt - 1)
    End Sub

    Private Function XlsArr_RecordInsert() As Boolean
        ' Static in an instance method, so the limit warning is logged once per instance.
        Static toomanywarn As Boolean = False
        Dim fldc As XlsArr_Column

        ' At capacity, buffered rows are still written, then the record is refused.
        If XlsArr_RowNoTot >= XlsArr_RowNoMax Then
            If XlsArr_RowNo > 0 Then XlsArr_copy_to_xls()
            If Not toomanywarn Then
                m_import.Log_Message(g_Text("warnRecordInsertXls"))
                toomanywarn = True
            End If
            Return False
        End If

        'Add values
        For Each fldc In XlsArr_Col
            Try
                Dim v As Object
                v = fldc.efld.Data
                If TypeOf (v) Is String Then v = Replace(v, vbCrLf, vbLf)
                XlsArr_Arr(fldc.arridx).arr(XlsArr_RowNo, fldc.c) = v
            Catch ex As Exception
                ' A field whose value cannot be read or stored leaves an empty cell.
                XlsArr_Arr(fldc.arridx).arr(XlsArr_RowNo, fldc.c) = Nothing
            End Try
        Next fldc
        XlsArr_RowNo += 1
        XlsArr_RowNoTot += 1
        ' Flushing at 1000 rows keeps each write within the buffer's rows.
        If XlsArr_RowNo = 1000 Then XlsArr_copy_to_xls()

        Return True
    End Function
    Private Sub XlsArr_copy_to_xls()
        Dim i As Integer
        Dim rng As Excel.Range

        For i = 0 To XlsArr_ArrCnt - 1
            ' Each block becomes one Range.Value assignment spanning the buffered rows. Excel
            ' takes only the top-left part of the larger array that fits the range, so unused
            ' buffer rows are not written.
            rng = g_Xls.App.Range(m_XlsRange.Cells(m_ExportLineNo, XlsArr_Arr(i).colFirst), m_XlsRange.Cells(m_ExportLineNo + XlsArr_RowNo - 1, XlsArr_Arr(i).colLast))
            rng.Value = XlsArr_Arr(i).arr
        Next

        ' The next block starts right after the rows just written, and the buffer is reused from
        ' row 0.
        m_ExportLineNo += XlsArr_RowNo
        XlsArr_RowNo = 0
    End Sub

End Class
