' Stand-in for Excel's Workbook and Sheets (Microsoft.Office.Interop.Excel); see ExcelApplication.vb.
' A workbook is read whole from its .xlsx file into memory and written whole on SaveAs, both through
' DocumentFormat.OpenXml: cell values (text, numbers, booleans, dates), number formats, sheet names,
' the active sheet and defined names. Other content of a file (formulas, fonts, widths) is not kept.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports S = DocumentFormat.OpenXml.Spreadsheet

Namespace Global.Microsoft.Office.Interop.Excel

    ''' <summary>
    ''' Holds one workbook in memory. Load fills its sheets, cells, active sheet and defined names
    ''' from an .xlsx file, and SaveAs rebuilds the whole file through Save and WriteCell, which
    ''' turn each distinct number format into a cell style as cells are written. Because of that,
    ''' the style lists are rebuilt on every save.
    ''' </summary>
    Public Class Workbook
        Implements _Workbook

        Private m_Workbooks As Workbooks
        Friend m_Sheets As New List(Of Worksheet)
        Friend m_ActiveSheet As Worksheet
        ''' <summary>Defined names and their formula text with a leading "=".</summary>
        Friend m_Names As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private m_FullName As String = ""
        Private m_ReadOnly As Boolean
        ' Number formats gathered while saving: format code -> cellXfs index.
        Private m_XfIndex As Dictionary(Of String, UInteger)
        Private m_NumFmts As S.NumberingFormats
        Private m_Xfs As S.CellFormats

        ' Built-in number formats by id (ECMA-376 18.8.30); "" where the id is not fixed.
        Private Shared ReadOnly s_Builtin() As String = {"General", "0", "0.00", "#,##0", "#,##0.00", "", "", "", "", "0%", "0.00%", "0.00E+00", "# ?/?", "# ??/??", "m/d/yyyy", "d-mmm-yy", "d-mmm", "mmm-yy", "h:mm AM/PM", "h:mm:ss AM/PM", "h:mm", "h:mm:ss", "m/d/yyyy h:mm", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "mm:ss", "[h]:mm:ss", "mmss.0", "##0.0E+0", "@"}

        Friend Sub New(ByVal wbs As Workbooks)
            m_Workbooks = wbs
        End Sub

        Public ReadOnly Property [ReadOnly]() As Boolean Implements _Workbook.ReadOnly
            Get
                Return m_ReadOnly
            End Get
        End Property

        Public ReadOnly Property Worksheets() As Sheets Implements _Workbook.Worksheets
            Get
                Return New Sheets(Me)
            End Get
        End Property

        ''' <summary>The folder of the workbook's file; "" before it is first saved.</summary>
        Public ReadOnly Property Path() As String
            Get
                If m_FullName = "" Then Return ""
                Return System.IO.Path.GetDirectoryName(m_FullName)
            End Get
        End Property

        ''' <summary>Unsaved changes are dropped unless SaveChanges is True.</summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal Filename As Object = Nothing, Optional ByVal RouteWorkbook As Object = Nothing) Implements _Workbook.Close
            ' Excel shows a dialog asking whether to save when SaveChanges is omitted and the
            ' workbook has changes. This stub never asks, and it ignores DisplayAlerts and
            ' RouteWorkbook.
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then SaveAs(If(Filename, m_FullName))
            m_Workbooks.m_List.Remove(Me)
        End Sub

        ''' <summary>Writes an .xlsx file whatever the name's extension; only Filename is used.</summary>
        Public Sub SaveAs(Optional ByVal Filename As Object = Nothing, Optional ByVal FileFormat As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal ReadOnlyRecommended As Object = Nothing, Optional ByVal CreateBackup As Object = Nothing, Optional ByVal AccessMode As XlSaveAsAccessMode = XlSaveAsAccessMode.xlNoChange, Optional ByVal ConflictResolution As Object = Nothing, Optional ByVal AddToMru As Object = Nothing, Optional ByVal TextCodepage As Object = Nothing, Optional ByVal TextVisualLayout As Object = Nothing, Optional ByVal Local As Object = Nothing) Implements _Workbook.SaveAs
            ' An existing file of that name is replaced without any prompt, whatever DisplayAlerts
            ' is set to. Excel asks before overwriting when DisplayAlerts is True.
            Save(System.IO.Path.GetFullPath(CStr(Filename)))
            m_FullName = System.IO.Path.GetFullPath(CStr(Filename))
            m_ReadOnly = False
        End Sub

        ''' <summary>True when the format code shows a date or time (d, m, y, h or s outside quotes and brackets).</summary>
        Friend Shared Function IsDateFormat(ByVal code As String) As Boolean
            code = Regex.Replace(code, "\[[^\]]*\]|""[^""]*""|\\.|_.|\*.", "")
            Return code <> "General" AndAlso Regex.IsMatch(code, "[dmyhs]", RegexOptions.IgnoreCase)
        End Function

        Friend Sub Load(ByVal filename As String, ByVal bReadOnly As Boolean)
            m_FullName = filename
            m_ReadOnly = bReadOnly OrElse (System.IO.File.GetAttributes(filename) And System.IO.FileAttributes.ReadOnly) <> 0
            Using doc As SpreadsheetDocument = SpreadsheetDocument.Open(filename, False)
                Dim wbp As WorkbookPart = doc.WorkbookPart
                Dim strs As New List(Of String)
                If wbp.SharedStringTablePart IsNot Nothing Then
                    For Each si As S.SharedStringItem In wbp.SharedStringTablePart.SharedStringTable.Elements(Of S.SharedStringItem)()
                        strs.Add(si.InnerText)
                    Next
                End If
                ' The format code of each cell style, by style index.
                Dim fmts As New List(Of String)
                Dim ss As S.Stylesheet = If(wbp.WorkbookStylesPart Is Nothing, Nothing, wbp.WorkbookStylesPart.Stylesheet)
                If ss IsNot Nothing AndAlso ss.CellFormats IsNot Nothing Then
                    For Each xf As S.CellFormat In ss.CellFormats.Elements(Of S.CellFormat)()
                        Dim id As UInteger = If(xf.NumberFormatId Is Nothing, 0UI, xf.NumberFormatId.Value)
                        Dim code As String = If(id < s_Builtin.Length, s_Builtin(CInt(id)), "")
                        If ss.NumberingFormats IsNot Nothing Then
                            For Each nf As S.NumberingFormat In ss.NumberingFormats.Elements(Of S.NumberingFormat)()
                                If nf.NumberFormatId.Value = id Then code = nf.FormatCode.Value
                            Next
                        End If
                        fmts.Add(code)
                    Next
                End If

                For Each sh As S.Sheet In wbp.Workbook.Sheets.Elements(Of S.Sheet)()
                    ' Chart sheets are not worksheets.
                    Dim wsp As WorksheetPart = TryCast(wbp.GetPartById(sh.Id.Value), WorksheetPart)
                    If wsp Is Nothing Then Continue For
                    Dim ws As New Worksheet(Me, sh.Name.Value)
                    m_Sheets.Add(ws)
                    Dim r As Integer = 0
                    For Each row As S.Row In wsp.Worksheet.Descendants(Of S.Row)()
                        ' Row and cell references may be left out; then they follow the previous one.
                        r = If(row.RowIndex Is Nothing, r + 1, CInt(row.RowIndex.Value))
                        Dim c As Integer = 0
                        For Each cel As S.Cell In row.Elements(Of S.Cell)()
                            Dim r2, c2 As Integer
                            If cel.CellReference IsNot Nothing AndAlso Worksheet.ParseCell(cel.CellReference.Value, r2, c2) Then c = c2 Else c += 1
                            Dim sFmt As String = ""
                            If cel.StyleIndex IsNot Nothing AndAlso cel.StyleIndex.Value < fmts.Count Then sFmt = fmts(CInt(cel.StyleIndex.Value))
                            ws.SetFormat(r, c, sFmt)
                            ws.SetValue(r, c, ReadValue(cel, strs, sFmt))
                        Next
                    Next
                Next
                m_ActiveSheet = m_Sheets(0)
                Dim wv As S.WorkbookView = If(wbp.Workbook.BookViews Is Nothing, Nothing, wbp.Workbook.BookViews.GetFirstChild(Of S.WorkbookView)())
                If wv IsNot Nothing AndAlso wv.ActiveTab IsNot Nothing AndAlso wv.ActiveTab.Value < m_Sheets.Count Then m_ActiveSheet = m_Sheets(CInt(wv.ActiveTab.Value))
                If wbp.Workbook.DefinedNames IsNot Nothing Then
                    For Each dn As S.DefinedName In wbp.Workbook.DefinedNames.Elements(Of S.DefinedName)()
                        ' Names scoped to one sheet (those with a localSheetId) are kept here as
                        ' workbook-wide names, unlike Excel, which keeps their scope. A later name
                        ' with the same text, compared without regard to case, replaces an earlier
                        ' one.
                        m_Names(dn.Name.Value) = "=" & dn.Text
                    Next
                End If
            End Using
        End Sub

        ''' <summary>Numbers in a date or time format come back as Date, as Excel's Value gives them.</summary>
        Private Shared Function ReadValue(ByVal cel As S.Cell, ByVal strs As List(Of String), ByVal sFmt As String) As Object
            Dim sText As String = If(cel.CellValue Is Nothing, Nothing, cel.CellValue.Text)
            Dim t As S.CellValues = If(cel.DataType Is Nothing, S.CellValues.Number, cel.DataType.Value)
            If t = S.CellValues.InlineString Then Return If(cel.InlineString Is Nothing, Nothing, cel.InlineString.InnerText)
            If sText Is Nothing Then Return Nothing
            Select Case t
                Case S.CellValues.SharedString : Return strs(CInt(sText))
                Case S.CellValues.Boolean : Return sText.Trim() = "1" OrElse sText.Trim().ToLower() = "true"
                Case S.CellValues.Date : Return Date.Parse(sText, CultureInfo.InvariantCulture)
                Case S.CellValues.Number
                    Dim d As Double = Double.Parse(sText, CultureInfo.InvariantCulture)
                    If IsDateFormat(sFmt) Then Return Date.FromOADate(d)
                    Return d
                Case Else : Return sText
            End Select
        End Function

        Private Sub Save(ByVal filename As String)
            m_XfIndex = New Dictionary(Of String, UInteger)
            m_NumFmts = New S.NumberingFormats()
            m_Xfs = New S.CellFormats(New S.CellFormat() With {.NumberFormatId = 0UI})
            Using doc As SpreadsheetDocument = SpreadsheetDocument.Create(filename, SpreadsheetDocumentType.Workbook)
                Dim wbp As WorkbookPart = doc.AddWorkbookPart()
                Dim ssp As WorkbookStylesPart = wbp.AddNewPart(Of WorkbookStylesPart)()
                wbp.Workbook = New S.Workbook(New S.BookViews(New S.WorkbookView() With {.ActiveTab = CUInt(System.Math.Max(0, m_Sheets.IndexOf(m_ActiveSheet)))}))
                Dim shs As S.Sheets = wbp.Workbook.AppendChild(New S.Sheets())
                For i As Integer = 0 To m_Sheets.Count - 1
                    Dim wsp As WorksheetPart = wbp.AddNewPart(Of WorksheetPart)()
                    Dim sd As New S.SheetData()
                    Dim row As S.Row = Nothing
                    Dim keys As List(Of Long) = m_Sheets(i).m_Cells.Keys.ToList()
                    keys.Sort()
                    For Each k As Long In keys
                        Dim r As Integer = CInt(k >> 14)
                        Dim c As Integer = CInt(k And 16383) + 1
                        If row Is Nothing OrElse row.RowIndex.Value <> r Then row = sd.AppendChild(New S.Row() With {.RowIndex = CUInt(r)})
                        row.AppendChild(WriteCell(m_Sheets(i).m_Cells(k), Worksheet.CellName(r, c, False)))
                    Next
                    wsp.Worksheet = New S.Worksheet(sd)
                    shs.AppendChild(New S.Sheet() With {.Name = m_Sheets(i).Name, .SheetId = CUInt(i + 1), .Id = wbp.GetIdOfPart(wsp)})
                Next
                If m_Names.Count > 0 Then
                    Dim dns As S.DefinedNames = wbp.Workbook.AppendChild(New S.DefinedNames())
                    For Each kv As KeyValuePair(Of String, String) In m_Names
                        dns.AppendChild(New S.DefinedName(kv.Value.TrimStart("="c)) With {.Name = kv.Key})
                    Next
                End If
                ssp.Stylesheet = New S.Stylesheet()
                If m_NumFmts.HasChildren Then ssp.Stylesheet.AppendChild(m_NumFmts)
                ssp.Stylesheet.Append(New S.Fonts(New S.Font()), _
                                      New S.Fills(New S.Fill(New S.PatternFill() With {.PatternType = S.PatternValues.None}), New S.Fill(New S.PatternFill() With {.PatternType = S.PatternValues.Gray125})), _
                                      New S.Borders(New S.Border()), m_Xfs)
            End Using
        End Sub

        ''' <summary>Dates are written as serial numbers with the cell's format, or m/d/yyyy when it has no date format.</summary>
        Private Function WriteCell(ByVal x As XlCell, ByVal ref As String) As S.Cell
            Dim cel As New S.Cell() With {.CellReference = ref}
            Dim sFmt As String = x.Format
            Select Case Convert.GetTypeCode(x.Value)
                Case TypeCode.Empty, TypeCode.DBNull
                Case TypeCode.Boolean
                    cel.DataType = S.CellValues.Boolean
                    cel.CellValue = New S.CellValue(If(CBool(x.Value), "1", "0"))
                Case TypeCode.DateTime
                    cel.CellValue = New S.CellValue(CDate(x.Value).ToOADate().ToString("R", CultureInfo.InvariantCulture))
                    If Not IsDateFormat(sFmt) Then sFmt = "m/d/yyyy"
                Case TypeCode.String, TypeCode.Char, TypeCode.Object
                    cel.DataType = S.CellValues.InlineString
                    cel.InlineString = New S.InlineString(New S.Text(x.Value.ToString()) With {.Space = SpaceProcessingModeValues.Preserve})
                Case Else
                    cel.CellValue = New S.CellValue(Convert.ToDouble(x.Value).ToString("R", CultureInfo.InvariantCulture))
            End Select
            If sFmt <> "" AndAlso sFmt <> "General" Then
                If Not m_XfIndex.ContainsKey(sFmt) Then
                    Dim id As Integer = Array.IndexOf(s_Builtin, sFmt)
                    If id < 0 Then
                        id = 164 + m_NumFmts.ChildElements.Count
                        m_NumFmts.AppendChild(New S.NumberingFormat() With {.NumberFormatId = CUInt(id), .FormatCode = sFmt})
                    End If
                    m_Xfs.AppendChild(New S.CellFormat() With {.NumberFormatId = CUInt(id), .ApplyNumberFormat = True})
                    m_XfIndex(sFmt) = CUInt(m_Xfs.ChildElements.Count - 1)
                End If
                cel.StyleIndex = m_XfIndex(sFmt)
            End If
            Return cel
        End Function
    End Class

    ''' <summary>The worksheets of a workbook, by 1-based number or by name.</summary>
    Public Class Sheets
        Private m_Workbook As Workbook

        Friend Sub New(ByVal wb As Workbook)
            m_Workbook = wb
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                If TypeOf Index Is String Then
                    Dim ws As Worksheet = m_Workbook.m_Sheets.Find(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If ws Is Nothing Then Throw New ArgumentException("No sheet '" & CStr(Index) & "'")
                    Return ws
                End If
                Return m_Workbook.m_Sheets(CInt(Index) - 1)
            End Get
        End Property
    End Class

End Namespace
