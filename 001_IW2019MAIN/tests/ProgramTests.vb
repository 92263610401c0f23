Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

''' <summary>
''' Program-wide pieces: UI text, the delimited splitter, registration, preferences, the command
''' line and the ox xlsx writer.
''' </summary>
Public Class ProgramTests

  <Fact>
  Public Sub TextTableFillsArguments()
    Assert.Equal("Model file 'x.iwm' not found.", g_Text("CmdLineErrModelNotFound", "x.iwm"))
  End Sub

  <Fact>
  Public Sub QuotedDelimitedLineIsSplit()
    Dim fld() As String = Nothing
    Assert.Equal(4, basIW.IW_ConvertDelimited("a,""b,""""c"""""",,d", ",", """", fld, 1000))
    Assert.Equal({"a", "b,""c""", "", "d"}, fld)
  End Sub

  <Fact>
  Public Sub WrongRegistrationIsRefusedAndStaysUnregistered()
    IW_Quiet = True
    Try
      Assert.False(LIC_SaveToRegistry("ABCD-1234-EFGH-5678-IJKL-9012"))
      Assert.Equal(LIC_RegEnum.NotReg, LIC_Reg)
      Assert.False(New ImportWizardSDK().App_IsRegistered())
    Finally
      IW_Quiet = False
    End Try
  End Sub

  <Fact>
  Public Sub SavedPreferencesAreReadBackAfterInit()
    SW_Init()
    Dim old As String = SW_Prefs("Editor")
    Try
      SW_Prefs("Editor") = "myeditor %1"
      SW_PrefBoolSet("frmImport_OnCompleteClose", True)
      SW_PrefsSave()
      SW_Prefs("Editor") = "changed"
      SW_Init()
      Assert.Equal("myeditor %1", SW_Prefs("Editor"))
      Assert.True(SW_PrefBool("frmImport_OnCompleteClose"))
    Finally
      SW_Prefs("Editor") = old
      SW_PrefBoolSet("frmImport_OnCompleteClose", False)
      SW_PrefsSave()
    End Try
  End Sub

  <Fact>
  Public Sub CommandLineFindsModelRunSwitchAndUnknownSwitch()
    Dim fn As String = Nothing, go As Boolean
    Assert.Null(basMain.CmdLine_Parse({"/home/u/sales.iwm", "/go"}, fn, go))
    Assert.Equal("/home/u/sales.iwm", fn)
    Assert.True(go)
    Assert.Equal("Unknown switch: '/x'", basMain.CmdLine_Parse({"/x"}, fn, go))
  End Sub

  <Fact>
  Public Sub OxWritesCellsThatOpenXmlReadsBack()
    Dim fn As String = Path.GetTempFileName() & ".xlsx"
    Try
      Dim wb As New ox.xl_workbook(fn)
      Dim sh As ox.xl_sheet = wb.AddSheet("Data")
      sh.CellText(1, 1, ox.xl_Style.Bold, "Name")
      sh.CellText(2, 1, ox.xl_Style.Normal, "Smith")
      sh.CellText(2, 2, ox.xl_Style.Num2, "12.5")
      sh.Close()
      wb.Close()
      Using doc As SpreadsheetDocument = SpreadsheetDocument.Open(fn, False)
        Dim cells = doc.WorkbookPart.WorksheetParts.First.Worksheet.Descendants(Of Cell)().ToList
        Assert.Equal({"A1", "A2", "B2"}, cells.Select(Function(c) c.CellReference.Value).ToArray)
        Assert.Equal({"Name", "Smith", "12.5"}, cells.Select(Function(c) c.CellValue.Text).ToArray)
      End Using
    Finally
      File.Delete(fn)
    End Try
  End Sub

End Class
