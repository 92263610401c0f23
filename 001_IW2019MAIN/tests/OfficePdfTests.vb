Imports DocumentFormat.OpenXml.Packaging
Imports S = DocumentFormat.OpenXml.Spreadsheet

''' <summary>
''' The Office and PDF jobs through their stand-ins: Excel input and output, Access output, PDF
''' input through the fixed-width model.
''' </summary>
Public Class OfficePdfTests

  ''' <summary>Runs the model through the SDK as the program does; it must end with code 0 (the messages show why not).</summary>
  Private Shared Sub Run(m As iwModel)
    Dim sdk As New ImportWizardSDK
    sdk.m_model = m
    IW_Quiet = True
    Try
      ' rc and every message are joined as "rc | msg | msg…" so that a failing assertion shows why
      ' the import did not return 0. The Finally clears the shared quiet flag even when the
      ' assertion throws.
      Dim rc As Integer = sdk.Import_Run()
      Dim s As String = CStr(rc)
      For i As Integer = 0 To sdk.Import_MessageCount() - 1
        s &= " | " & sdk.Import_MessageText(i)
      Next
      Assert.True(rc = 0, s)
    Finally
      IW_Quiet = False
    End Try
  End Sub

  ''' <summary>
  ''' A model with one record marker and fields given as "Name:column" ("Name:start+length" for a
  ''' fixed-width field), with ":N" (number) or ":D" (date, MDY in text) after it where the field
  ''' is not text.
  ''' </summary>
  Private Shared Function NewModel(input As iwiBase, output As iwoBase, src As String, ParamArray fields() As String) As iwModel
    ' Marker_Add(Nothing) adds the one record marker. A spec such as "Amount:11+6:N" splits into a
    ' = {"Amount","11+6","N"} and col = {"11","6"}, giving column 11, fixed start 11, length 6 and
    ' numeric type Double. A fixed-width field spec must have "+length", since col(1) is read for
    ' every iwiFixed_Field.
    Dim m As New iwModel
    m.Input = input
    m.Output = output
    input.m_SourceFile = src
    input.Marker_Add(Nothing)
    For Each f As String In fields
      Dim a() As String = f.Split(":"c), col() As String = a(1).Split("+"c)
      Dim fld As iwiBase_Field = Nothing
      input.Field_Add(fld)
      fld.Name = a(0)
      fld.ColumnNumber = CInt(col(0))
      If TypeOf fld Is iwiFixed_Field Then CType(fld, iwiFixed_Field).m_Start = CInt(col(0)) : CType(fld, iwiFixed_Field).m_Length = CInt(col(1))
      If a.Length > 2 AndAlso a(2) = "N" Then fld.m_ConvType = iwiBase_Field.ConvTypeEnum.Numeric : fld.m_DataType = "Double"
      ' A date field reads its text in month-day-year order, so "03/04/2021" is March 4.
      If a.Length > 2 AndAlso a(2) = "D" Then fld.m_ConvType = iwiBase_Field.ConvTypeEnum.Date : fld.m_DataType = "DateTime" : fld.m_ConvDateFormat = "MDY"
    Next
    Return m
  End Function

  Private Shared Function TempDir() As String
    ' The "N" format gives 32 hex digits without dashes, so each test gets its own new folder.
    Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "office_" & Guid.NewGuid.ToString("N"))).FullName
  End Function

  ''' <summary>An .xlsx with an empty sheet "Notes", then a sheet "Data" of rows of text, numbers and dates (serial numbers in a date format).</summary>
  Private Shared Sub WriteXlsx(fn As String, ParamArray rows()() As Object)
    Using doc As SpreadsheetDocument = SpreadsheetDocument.Create(fn, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook)
      Dim wbp As WorkbookPart = doc.AddWorkbookPart()
      wbp.Workbook = New S.Workbook(New S.Sheets())
      ' Cell format 0 is the default. Format 1 applies built-in number format 14, a date format,
      ' and date cells point to it with StyleIndex 1. The one font, fill and border are the
      ' minimum a stylesheet carries.
      wbp.AddNewPart(Of WorkbookStylesPart)().Stylesheet = New S.Stylesheet(New S.Fonts(New S.Font()), New S.Fills(New S.Fill()), New S.Borders(New S.Border()),
          New S.CellFormats(New S.CellFormat(), New S.CellFormat() With {.NumberFormatId = 14UI, .ApplyNumberFormat = True}))
      Dim notes As WorksheetPart = wbp.AddNewPart(Of WorksheetPart)()
      notes.Worksheet = New S.Worksheet(New S.SheetData())
      ' Notes is added first with SheetId 1 and Data second. The tests rely on this order: range
      ' "2" picks Data, and the design dialog lists Notes$ before Data$.
      wbp.Workbook.Sheets.AppendChild(New S.Sheet() With {.Name = "Notes", .SheetId = 1UI, .Id = wbp.GetIdOfPart(notes)})
      Dim sd As New S.SheetData()
      For Each row In rows
        ' Cells get no CellReference, so their position comes only from their order in the row.
        Dim r As S.Row = sd.AppendChild(New S.Row())
        For Each v In row
          Dim c As S.Cell = r.AppendChild(New S.Cell())
          If TypeOf v Is String Then
            ' Inline strings keep the text in the cell itself, so no shared string table part is
            ' needed.
            c.DataType = S.CellValues.InlineString
            c.InlineString = New S.InlineString(New S.Text(CStr(v)))
          Else
            ' A Date becomes its OLE Automation serial number in a date-styled cell. Formatting
            ' with the invariant culture writes 12.5 as "12.5" on any machine culture.
            If TypeOf v Is Date Then c.StyleIndex = 1UI : v = CDate(v).ToOADate()
            c.CellValue = New S.CellValue(CDbl(v).ToString(Globalization.CultureInfo.InvariantCulture))
          End If
        Next
      Next
      Dim wsp As WorksheetPart = wbp.AddNewPart(Of WorksheetPart)()
      wsp.Worksheet = New S.Worksheet(sd)
      wbp.Workbook.Sheets.AppendChild(New S.Sheet() With {.Name = "Data", .SheetId = 2UI, .Id = wbp.GetIdOfPart(wsp)})
    End Using
  End Sub

  <Fact>
  Public Sub ExcelInputImportsIntoDelimitedFile()
    Dim dir As String = TempDir()
    Try
      Dim src As String = Path.Combine(dir, "in.xlsx")
      WriteXlsx(src, {"Smith", 12.5, #3/4/2021#}, {"Jones", 7, #12/31/2020#})
      Dim xi As New iwiExcel
      ' "Data$" names the second sheet, so the empty Notes sheet is not read.
      xi.m_ExcelRange = "Data$"
      Dim outp As New iwoFileDelim
      outp.m_OutputFile = Path.Combine(dir, "out.csv")
      outp.OutputFieldNames = False
      outp.DateFormat = "yyyy-MM-dd"
      Run(NewModel(xi, outp, src, "Name:1", "Amount:2:N", "When:3:D"))
      ' Text comes out quoted, numbers unquoted and without trailing zeros, and the VB literal
      ' #3/4/2021# (month first) as 2021-03-04.
      Assert.Equal({"""Smith"",12.5,2021-03-04", """Jones"",7,2020-12-31"}, File.ReadAllLines(outp.m_OutputFile))
    Finally
      Directory.Delete(dir, True)
    End Try
  End Sub

  <Fact>
  Public Sub ExcelOutputWritesFieldNamesAndRowsAtTheGivenCell()
    Dim dir As String = TempDir()
    Try
      Dim src As String = Path.Combine(dir, "in.xlsx")
      WriteXlsx(src, {"Smith", 12.5, #3/4/2021#}, {"Jones", 7, #12/31/2020#})
      Dim xi As New iwiExcel
      ' "2" reads the same Data rows as "Data$" does, because Data is the second sheet written.
      xi.m_ExcelRange = "2"
      Dim xo As New iwoExcel
      xo.m_OutputFile = Path.Combine(dir, "out.xlsx")
      ' For Excel output, the table name is the top-left cell: names go on row 3 from column B,
      ' and records go on rows 4 and 5.
      xo.m_TableName = "B3"
      Run(NewModel(xi, xo, src, "Name:1", "Amount:2:N", "When:3:D"))
      Using doc As SpreadsheetDocument = SpreadsheetDocument.Open(xo.m_OutputFile, False)
        Dim cells = doc.WorkbookPart.WorksheetParts.First.Worksheet.Descendants(Of S.Cell)().ToList
        Assert.Equal({"B3", "C3", "D3", "B4", "C4", "D4", "B5", "C5", "D5"}, cells.Select(Function(c) c.CellReference.Value).ToArray)
        ' Numbers read back as invariant text and dates as their serial number, since InnerText is
        ' the stored cell value.
        Assert.Equal({"Name", "Amount", "When", "Smith", "12.5", CStr(#3/4/2021#.ToOADate()), "Jones", "7", CStr(#12/31/2020#.ToOADate())},
                     cells.Select(Function(c) c.InnerText).ToArray)
      End Using

      ' Updated by the key Name, the record's number and date cells stay a number and a date.
      WriteXlsx(src, {"Jones", 99.25, #6/1/2025#})
      xo.TableAction = iwoBase.iwTableActionEnum.Append
      xo.RecordAction = iwoBase.iwRecordActionEnum.Update
      Dim m As iwModel = NewModel(New iwiExcel With {.m_ExcelRange = "2"}, xo, src, "Name:1", "Amount:2:N", "When:3:D")
      m.Input.Fields(0).m_UpdateKey = True
      Run(m)
      Using doc As SpreadsheetDocument = SpreadsheetDocument.Open(xo.m_OutputFile, False)
        Dim cells = doc.WorkbookPart.WorksheetParts.First.Worksheet.Descendants(Of S.Cell)().Where(Function(c) c.CellReference.Value.EndsWith("5")).ToList
        Assert.Equal({"Jones", "99.25", CStr(#6/1/2025#.ToOADate())}, cells.Select(Function(c) c.InnerText).ToArray)
        ' A cell with no DataType holds a number. The date cell must also keep its StyleIndex, or
        ' it would show as a bare serial number.
        Assert.True(cells(1).DataType Is Nothing AndAlso cells(2).DataType Is Nothing AndAlso cells(2).StyleIndex IsNot Nothing)
      End Using
    Finally
      Directory.Delete(dir, True)
    End Try
  End Sub

  ''' <summary>
  ''' Both Access engines (2007 as iwoAccess picks it with DAO 12 present, 2003 as it picks it
  ''' without): drop creates the table, append adds to it, update rewrites the keyed records (dates
  ''' as SQL literals, its fields in another order than the table's columns), drop replaces the table.
  ''' </summary>
  <Fact>
  Public Sub AccessOutputCreatesAppendsUpdatesAndDrops()
    Dim dir As String = TempDir()
    Try
      Dim src As String = Path.Combine(dir, "in.xlsx"), upd As String = Path.Combine(dir, "upd.xlsx")
      WriteXlsx(src, {"Smith", 12.5, #3/4/2021#}, {"Jones", 7, #12/31/2020#})
      WriteXlsx(upd, {"Smith", 99, #1/2/2022 1:45:00 PM#})
      ' Runs the same four steps against each database file, each starting from a Drop.
      For Each fn As String In {"out.accdb", "out.mdb"}
        Dim db As String = Path.Combine(dir, fn)
        Dim go = Sub(action As iwoBase.iwTableActionEnum, rec As iwoBase.iwRecordActionEnum, file As String)
                   Dim acc As New iwoAccess
                   ' For .mdb, the private m_acc field is swapped for an iwoAccess2003 built on
                   ' the same acc, so the 2003 engine handles this file.
                   If fn.EndsWith(".mdb") Then GetType(iwoAccess).GetField("m_acc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(acc, New iwoAccess2003(acc))
                   acc.m_DatabaseFile = db
                   acc.m_TableName = "People"
                   acc.TableAction = action
                   acc.RecordAction = rec
                   Dim m As iwModel = NewModel(New iwiExcel With {.m_ExcelRange = "Data$"}, acc, file,
                     If(rec = iwoBase.iwRecordActionEnum.Update, {"Amount:2:N", "When:3:D", "Name:1"}, {"Name:1", "Amount:2:N", "When:3:D"}))
                   m.Input.Fields.First(Function(x) x.Name = "Name").m_UpdateKey = True
                   Run(m)
                 End Sub
        go(iwoBase.iwTableActionEnum.Drop, iwoBase.iwRecordActionEnum.Insert, src)
        ' Dates with no time read back at 00:00.
        Assert.Equal({"Smith|12.5|2021-03-04 00:00", "Jones|7|2020-12-31 00:00"}, ReadAccess(db))
        go(iwoBase.iwTableActionEnum.Append, iwoBase.iwRecordActionEnum.Insert, src)
        ' Append with Insert adds the same two records again, giving 4.
        Assert.Equal(4, ReadAccess(db).Length)
        go(iwoBase.iwTableActionEnum.Append, iwoBase.iwRecordActionEnum.Update, upd)
        ' Both Smith records take 99 and the upd time 13:45, while both Jones records stay as they
        ' were.
        Assert.Equal({"Smith|99|2022-01-02 13:45", "Jones|7|2020-12-31 00:00", "Smith|99|2022-01-02 13:45", "Jones|7|2020-12-31 00:00"}, ReadAccess(db))
        go(iwoBase.iwTableActionEnum.Drop, iwoBase.iwRecordActionEnum.Insert, upd)
        ' Drop replaces the table, leaving only the single upd record.
        Assert.Equal({"Smith|99|2022-01-02 13:45"}, ReadAccess(db))
      Next
    Finally
      Directory.Delete(dir, True)
    End Try
  End Sub

  ''' <summary>
  ''' The records of table People as "Name|Amount|When", read from the database file, which the
  ''' DAO stand-in keeps as an SQLite file.
  ''' </summary>
  Friend Shared Function ReadAccess(fn As String, Optional sql As String = "SELECT Name, Amount, [When] FROM People") As String()
    Dim lst As New List(Of String)
    ' The database file is opened through Mono.Data.Sqlite. Each record becomes one "|"-joined
    ' string, with dates as "yyyy-MM-dd HH:mm" and every other value through CStr.
    Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & fn)
      cn.Open()
      Using rdr = New Mono.Data.Sqlite.SqliteCommand(sql, cn).ExecuteReader()
        Do While rdr.Read
          lst.Add(String.Join("|", Enumerable.Range(0, rdr.FieldCount).Select(Function(i) If(TypeOf rdr(i) Is Date, CDate(rdr(i)).ToString("yyyy-MM-dd HH:mm"), CStr(rdr(i))))))
        Loop
      End Using
    End Using
    Return lst.ToArray
  End Function

  ''' <summary>A one-page PDF showing the lines in 10 point Courier, written by hand.</summary>
  Private Shared Sub WritePdf(fn As String, ParamArray lines() As String)
    ' A text object with font F1 at 10 points and 12 points of leading starts at (72,720). T*
    ' moves down one line between the Tj strings. Lines go inside parentheses unescaped, so they
    ' must not contain "(", ")" or "\".
    Dim content As String = "BT /F1 10 Tf 12 TL 72 720 Td " & String.Join(" T* ", lines.Select(Function(l) "(" & l & ") Tj")) & " ET"
    ' Objects are numbered 1 to 5 in array order, and references such as "4 0 R" (the content
    ' stream) and "5 0 R" (the font) depend on that order. /Length counts characters, which equals
    ' bytes because the file is ASCII.
    Dim objs() As String = {"<< /Type /Catalog /Pages 2 0 R >>", "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
      "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Resources << /Font << /F1 5 0 R >> >> /Contents 4 0 R >>",
      "<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf & content & vbLf & "endstream",
      "<< /Type /Font /Subtype /Type1 /BaseFont /Courier >>"}
    Dim sb As New System.Text.StringBuilder("%PDF-1.4" & vbLf)
    ' Entry 0 is the free head with generation 65535. Each object's entry holds its offset, taken
    ' before the object is appended, as 10 digits.
    Dim xref As String = "xref" & vbLf & "0 " & (objs.Length + 1) & vbLf & "0000000000 65535 f " & vbLf
    For i As Integer = 0 To objs.Length - 1
      xref &= sb.Length.ToString("D10") & " 00000 n " & vbLf
      sb.Append((i + 1) & " 0 obj" & vbLf & objs(i) & vbLf & "endobj" & vbLf)
    Next
    Dim start As Integer = sb.Length
    ' startxref gives the offset of the "xref" keyword, so a reader can find the table from the
    ' file's end.
    sb.Append(xref & "trailer << /Size " & (objs.Length + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & start & vbLf & "%%EOF")
    ' ASCII writing makes each character one byte, so the StringBuilder lengths used above are
    ' true byte offsets.
    File.WriteAllText(fn, sb.ToString, System.Text.Encoding.ASCII)
  End Sub

  <Fact>
  Public Sub PdfInputImportsThroughFixedWidthModel()
    Dim dir As String = TempDir()
    Try
      Dim src As String = Path.Combine(dir, "in.pdf")
      ' Columns line up with the fields: name in 1–10, amount right-aligned in 11–16 (" 12.50",
      ' "100.25"), and date in 19–28.
      WritePdf(src, "Smith      12.50  03/04/2021", "Jones       7.00  12/31/2020", "Brown     100.25  01/15/2022")
      Dim fi As New iwiFixed
      fi.m_PdfEnabled = True
      fi.m_PdfCharSpacing = 0
      Dim outp As New iwoFileDelim
      outp.m_OutputFile = Path.Combine(dir, "out.csv")
      outp.OutputFieldNames = False
      outp.DateFormat = "yyyy-MM-dd"
      ' 1-based starts: "Name:1+10" takes columns 1–10, "Amount:11+6" takes 11–16 and "When:19+10"
      ' takes 19–28.
      Run(NewModel(fi, outp, src, "Name:1+10", "Amount:11+6:N", "When:19+10:D"))
      Assert.Equal({"""Smith"",12.5,2021-03-04", """Jones"",7,2020-12-31", """Brown"",100.25,2022-01-15"}, File.ReadAllLines(outp.m_OutputFile))
    Finally
      Directory.Delete(dir, True)
    End Try
  End Sub

  ''' <summary>
  ''' The design dialog lists the sheets, and Build Model takes the field names from the header
  ''' line in the chosen case and characters.
  ''' </summary>
  <Fact>
  Public Sub ExcelDesignDialogListsTheSheetsAndBuildsNamesFromTheHeader()
    Dim dir As String = TempDir()
    Try
      Dim src As String = Path.Combine(dir, "in.xlsx")
      WriteXlsx(src, {"Name", "Unit Price", "When"}, {"Smith", 12.5, #3/4/2021#})
      Dim sdk As New ImportWizardSDK
      ' No field specs are passed, so the model has a marker but no fields, and any field names
      ' must come from Build.
      sdk.m_model = NewModel(New iwiExcel With {.m_ExcelRange = "Data$", .FieldNameLine_io = 1,
                                                .FieldNameCase_io = iwiBase.FieldNameCaseEnum.UpperCase,
                                                .FieldNameChars_io = iwiBase.FieldNameCharsEnum.ReplaceWithUnderscore}, New iwoFileDelim, src)
      Dim items() As String = Nothing
      Dim frm As New iwiExcel_frmDesign
      ' Shown fires once the form is displayed. The sheet list is captured before Build, and Close
      ' lets ShowForm return so the asserts can run.
      AddHandler frm.Shown, Sub()
                              items = frm.txtExcelRange.Items.Cast(Of String).ToArray
                              frm.cmdBuild.PerformClick()
                              frm.Close()
                            End Sub
      frm.ShowForm(sdk)
      ' Both sheets are listed in workbook order, including the empty Notes sheet.
      Assert.Equal({"Notes$", "Data$"}, items)
      Assert.Equal({"NAME", "UNIT_PRICE", "WHEN"}, sdk.m_model.Input.Fields_io.Select(Function(f) f.Name))
    Finally
      Directory.Delete(dir, True)
    End Try
  End Sub

End Class
