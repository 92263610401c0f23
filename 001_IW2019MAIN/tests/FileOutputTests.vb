Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports System.Globalization
Imports System.Xml.Linq

''' <summary>
''' The file outputs (delimited, HTML, SQL script, XML, dBase, Excel 2007): a delimited input of
''' three records (the last with an empty name and date) imported through the program writes the
''' file, read back here.
''' </summary>
Public Class FileOutputTests

  ''' <summary>
  ''' The quotes keep the second record's comma inside its name, and its ampersand tests each
  ''' format's escaping; the third record leaves Name and Day empty, so every test below also shows
  ''' how its output writes a missing text and a missing date.
  ''' </summary>
  Private Const Lines As String = "Smith,12.5,2024/01/05" & vbCrLf & """Jones & Co, A"",1234.5,2023/12/31" & vbCrLf & ",-3," & vbCrLf

  ''' <summary>Imports the lines (Name text, Amount number, Day date as Y/M/D) into output.</summary>
  Private Shared Sub Run(output As iwoBase, Optional text As String = Lines)
    ' The source is a temporary file, deleted in the Finally block once the import has read it.
    Dim src As String = Path.GetTempFileName()
    File.WriteAllText(src, text)
    Dim input As New iwiDelim
    input.m_SourceFile = src
    input.Marker_Add(Nothing)
    Dim names() As String = {"Name", "Amount", "Day"}
    For i As Integer = 0 To 2
      Dim fld As iwiBase_Field = Nothing
      input.Field_Add(fld)
      fld.Name = names(i)
      fld.ColumnNumber = i + 1
      ' Amount is parsed as a number and Day as a date read year, month, day, so "2024/01/05"
      ' becomes 5 January 2024; Name keeps its text.
      If i = 1 Then fld.m_ConvType = iwiBase_Field.ConvTypeEnum.Numeric : fld.m_DataType = "Double"
      If i = 2 Then fld.m_ConvType = iwiBase_Field.ConvTypeEnum.Date : fld.m_DataType = "DateTime" : fld.m_ConvDateFormat = "YMD"
    Next
    Dim sdk As New ImportWizardSDK
    sdk.m_model = New iwModel With {.Input = input, .Output = output}
    ' IW_Quiet is reset in Finally even when the import or the assertion throws, so later tests
    ' start unquiet.
    IW_Quiet = True
    Try
      ' A non-zero result from Import_Run fails the test here.
      Assert.Equal(0, sdk.Import_Run())
    Finally
      IW_Quiet = False
      File.Delete(src)
    End Try
  End Sub

  <Fact>
  Public Sub DelimitedFileIsWrittenThenAppended()
    Dim fn As String = Path.GetTempFileName()
    Try
      ' With "#,##0.00", 1234.5 is written unquoted as 1,234.50, so that line holds one more comma
      ' than fields; text fields are quoted, and the empty name and date stay empty.
      Dim o As New iwoFileDelim With {.m_OutputFile = fn, .DateFormat = "mm/dd/yyyy", .NumericFormat = "#,##0.00"}
      o.TableAction = iwoBase.iwTableActionEnum.Drop
      Run(o)
      ' Append adds the Lee line after the first run's lines without writing the header again.
      o.TableAction = iwoBase.iwTableActionEnum.Append
      Run(o, "Lee,7,2024/02/29" & vbCrLf)
      Assert.Equal({"""Name"",""Amount"",""Day""", """Smith"",12.50,01/05/2024", """Jones & Co, A"",1,234.50,12/31/2023", ",-3.00,", _
                    """Lee"",7.00,02/29/2024"}, File.ReadAllLines(fn))
    Finally
      File.Delete(fn)
    End Try
  End Sub

  <Fact>
  Public Sub HtmlFileHasTableCells()
    Dim fn As String = Path.GetTempFileName()
    Try
      ' "d-mmm-yyyy" writes 5-Jan-2024; amounts keep their plain form (12.5) and the ampersand is
      ' written as &amp;.
      Dim o As New iwoFileHtml With {.m_OutputFile = fn, .DateFormat = "d-mmm-yyyy"}
      o.TableAction = iwoBase.iwTableActionEnum.Drop
      Run(o)
      Assert.Equal("<html><body><table border=1>" & vbNewLine & "<tr><td>Name</td><td>Amount</td><td>Day</td></tr>" & vbNewLine & _
                   "<tr><td>Smith</td><td>12.5</td><td>5-Jan-2024</td></tr>" & vbNewLine & _
                   "<tr><td>Jones &amp; Co, A</td><td>1234.5</td><td>31-Dec-2023</td></tr>" & vbNewLine & _
                   "<tr><td></td><td>-3</td><td></td></tr>" & vbNewLine & "</table></body></html>", File.ReadAllText(fn))
    Finally
      File.Delete(fn)
    End Try
  End Sub

  <Fact>
  Public Sub SqlScriptCreatesAndInsertsThenAppendsUpdates()
    Dim fn As String = Path.GetTempFileName()
    Try
      ' The date format carries its own quotes, so each date lands in the script as a SQL string
      ' literal.
      Dim o As New iwoFileSql With {.m_OutputFile = fn, .m_TableName = "Sales", .m_DateFormat = "'yyyy-mm-dd'"}
      o.TableAction = iwoBase.iwTableActionEnum.Drop
      Run(o)
      o.TableAction = iwoBase.iwTableActionEnum.Append
      ' On append with Update, the new record becomes an UPDATE that sets every field, and the
      ' apostrophe in O'Neil is doubled; blank lines are filtered out before the comparison.
      o.RecordAction = iwoBase.iwRecordActionEnum.Update
      Run(o, "O'Neil,7,2024/03/01" & vbCrLf)
      Assert.Equal({"CREATE TABLE Sales (Name Text, Amount Double, Day Date);", _
                    "INSERT INTO Sales (Name,Amount,Day) VALUES ('Smith', 12.5, '2024-01-05');", _
                    "INSERT INTO Sales (Name,Amount,Day) VALUES ('Jones & Co, A', 1234.5, '2023-12-31');", _
                    "INSERT INTO Sales (Name,Amount,Day) VALUES (NULL, -3, NULL);", _
                    "UPDATE Sales SET Name='O''Neil', Amount=7, Day='2024-03-01';"}, File.ReadAllLines(fn).Where(Function(l) l <> ""))
    Finally
      File.Delete(fn)
    End Try
  End Sub

  <Fact>
  Public Sub XmlFileHasRecordElements()
    Dim fn As String = Path.GetTempFileName()
    Try
      Dim o As New iwoFileXml With {.m_OutputFile = fn, .m_DateFormat = "yyyy-mm-dd", .m_NumericFormat = "0.00"}
      o.TableAction = iwoBase.iwTableActionEnum.Drop
      Run(o)
      Assert.Equal({"Smith|12.50|2024-01-05", "Jones & Co, A|1234.50|2023-12-31", "|-3.00|"}, _
                   XDocument.Load(fn).Root.Elements("Record").Select(Function(r) r.Element("Name").Value & "|" & r.Element("Amount").Value & "|" & r.Element("Day").Value))
    Finally
      File.Delete(fn)
    End Try
  End Sub

  <Fact>
  Public Sub DbaseFileHasHeaderAndRecordsAndIsReplaced()
    Dim fn As String = Path.GetTempFileName()
    Try
      Dim o As New iwoFileDbase With {.m_OutputFile = fn}
      o.TableAction = iwoBase.iwTableActionEnum.Drop
      ' Four Old records are written first, so the second Drop run must replace the file: the
      ' count reads 3, not 4 or 7.
      Run(o, "Old,1,2000/01/01" & vbCrLf & "Old,2,2000/01/01" & vbCrLf & "Old,3,2000/01/01" & vbCrLf & "Old,4,2000/01/01" & vbCrLf)
      Run(o)
      Dim b() As Byte = File.ReadAllBytes(fn)
      Dim txt As String = System.Text.Encoding.ASCII.GetString(b)
      ' Version, record count, header and record length, then the field descriptors.
      Assert.Equal({3, 3, 32 + 3 * 32 + 1, 1 + 254 + 20 + 8}, {b(0), BitConverter.ToInt32(b, 4), BitConverter.ToInt16(b, 8), BitConverter.ToInt16(b, 10)})
      ' Each descriptor starts at 32 + 32·i, with an 11-byte zero-padded name, the type letter at
      ' offset 11 (43 = 32 + 11) and the length at offset 16 (48 = 32 + 16).
      Assert.Equal({"Name:C:254", "Amount:N:20", "Day:D:8"}, {0, 1, 2}.Select(Function(i) txt.Substring(32 + 32 * i, 11).TrimEnd(ChrW(0)) & ":" & txt(43 + 32 * i) & ":" & b(48 + 32 * i)))
      ' 129 + 3 × 283 + 1 = 979 bytes; byte 128 is the header's terminator 13, and the last byte
      ' is 26.
      Assert.Equal(129 + 3 * 283 + 1, b.Length)
      Assert.Equal({13, 26}, {b(128), b(b.Length - 1)})
      Dim recs = {0, 1, 2}.Select(Function(i) txt.Substring(129 + 283 * i, 283)).ToArray
      ' Each record starts with its deletion flag, a space, hence " Smith"; the empty name trims
      ' to "".
      Assert.Equal({" Smith", " Jones & Co, A", ""}, recs.Select(Function(r) r.Substring(0, 255).TrimEnd))
      Assert.Equal({12.5, 1234.5, -3}, recs.Select(Function(r) Double.Parse(r.Substring(255, 20), CultureInfo.InvariantCulture)))
      ' Day is stored as eight YYYYMMDD digits, and the empty date as 00000000.
      Assert.Equal({"20240105", "20231231", "00000000"}, recs.Select(Function(r) r.Substring(275, 8)))
    Finally
      File.Delete(fn)
    End Try
  End Sub

  <Fact>
  Public Sub Excel2007FileHasCells()
    Dim fn As String = Path.GetTempFileName() & ".xlsx"
    Try
      Dim o As New iwoExcel2007 With {.m_OutputFile = fn, .m_TableName = "Sales"}
      o.TableAction = iwoBase.iwTableActionEnum.Drop
      ' Two UTF-16 surrogates form one character outside the basic plane, which must reach cell A5
      ' unchanged.
      Dim smile As String = "Smile " & ChrW(&HD83D) & ChrW(&HDE00)
      Run(o, Lines & smile & ",1,2024/01/05" & vbCrLf)
      Using doc As SpreadsheetDocument = SpreadsheetDocument.Open(fn, False)
        Assert.Equal("Sales", doc.WorkbookPart.Workbook.Descendants(Of Sheet)().Single.Name.Value)
        Dim cells = doc.WorkbookPart.WorksheetParts.Single.Worksheet.Descendants(Of Cell)()
        ' Dates are compared as OLE Automation serial numbers, and the third record has no C4
        ' cell, so its missing date writes no cell at all.
        Assert.Equal({"A1=Name", "B1=Amount", "C1=Day", "A2=Smith", "B2=12.5", "C2=" & New Date(2024, 1, 5).ToOADate, _
                      "A3=Jones & Co, A", "B3=1234.5", "C3=" & New Date(2023, 12, 31).ToOADate, "A4=", "B4=-3", _
                      "A5=" & smile, "B5=1", "C5=" & New Date(2024, 1, 5).ToOADate}, _
                     cells.Select(Function(c) c.CellReference.Value & "=" & c.CellValue.Text))
      End Using
    Finally
      File.Delete(fn)
    End Try
  End Sub

End Class
