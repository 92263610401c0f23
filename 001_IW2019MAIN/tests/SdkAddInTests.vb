''' <summary>
''' ImportWizardSDK as other programs use it (a saved model, its rows, its run) and iwAddIn as an
''' Office host drives it.
''' </summary>
Public Class SdkAddInTests

  ''' <summary>A saved delimited model Name,Qty over a header line and two rows, written to out.csv.</summary>
  Private Shared Function SavedModel(dir As String) As String
    Directory.CreateDirectory(dir)
    File.WriteAllLines(Path.Combine(dir, "in.csv"), {"Name,Qty", "Apple,3", "Pear,5"})
    Dim m As New iwModel
    Dim inp As New iwiDelim
    inp.m_SourceFile = Path.Combine(dir, "in.csv")
    inp.FieldNameLine_io = 1
    inp.SkipNumLines = 1
    inp.Marker_Add(Nothing)
    m.Input = inp
    Dim o As New iwoFileDelim
    o.m_OutputFile = Path.Combine(dir, "out.csv")
    o.TableAction = iwoBase.iwTableActionEnum.Drop
    m.Output = o
    m.m_LogFile = Path.Combine(dir, "import.log")
    Dim i As Integer = 0
    ' ColumnNumber counts from 1, while Fields is indexed from 0, so Fields(1) below is Qty.
    For Each n In {"Name", "Qty"}
      Dim fld As iwiBase_Field = Nothing
      m.Input.Field_Add(fld)
      i += 1
      fld.Name = n
      fld.ColumnNumber = i
    Next
    ' Making Qty a numeric Long is why its type reads NL and why the output writes 3 and 5
    ' unquoted while the text Name is quoted.
    m.Input.Fields(1).m_ConvType = iwiBase_Field.ConvTypeEnum.Numeric
    m.Input.Fields(1).m_DataType = "Long"
    Dim fn As String = Path.Combine(dir, "m.iwm")
    Assert.True(m.ModelSave(fn))
    Return fn
  End Function

  <Fact>
  Public Sub SdkOpensModelFetchesRowsAndRunsIt()
    ' A new folder for each run keeps repeated runs from sharing files.
    Dim dir As String = Path.Combine(Path.GetTempPath(), "sdk" & Guid.NewGuid.ToString("N"))
    ' Opening a model changes the current folder to the model's. It is reset before the delete so
    ' the current folder is not left inside the folder being removed.
    Dim cwd As String = Path.GetTempPath()
    IW_Quiet = True
    Try
      Dim sdk As New ImportWizardSDK
      Assert.True(sdk.Model_Open(SavedModel(dir)))
      Assert.True(sdk.Import_Init())
      Dim rows As New List(Of String)
      Do While sdk.Import_FetchRow()
        Dim s As String = ""
        For i As Integer = 0 To sdk.Import_FieldCount() - 1
          s &= sdk.Import_FieldName(i) & "=" & CStr(sdk.Import_FieldData(i)) & ";"
        Next
        rows.Add(s)
      Loop
      Assert.Equal({"Name=Apple;Qty=3;", "Name=Pear;Qty=5;"}, rows)
      Assert.Equal({"T", "NL"}, {sdk.Import_FieldType(0), sdk.Import_FieldType(1)})
      ' Import_Run returns 0 for a run without warnings or failures. With TableAction Drop,
      ' out.csv holds only this run's rows under a quoted header.
      Assert.Equal(0, sdk.Import_Run())
      Assert.Equal({"""Name"",""Qty""", """Apple"",3", """Pear"",5"}, File.ReadAllLines(Path.Combine(dir, "out.csv")))
      Assert.Contains(sdk.Import_Messages.Rows.Cast(Of DataRow), Function(r) CStr(r("Message")).Contains("START IMPORT"))
      ' Without a model there is nothing to save.
      Assert.True(sdk.Model_Close())
      ' Quiet, the failed save of a closed model is only reported as False.
      sdk.App_Quiet = True
      Assert.False(sdk.Model_Save(Path.Combine(dir, "closed.iwm")))
    Finally
      IW_Quiet = False
      Environment.CurrentDirectory = cwd
      Directory.Delete(dir, True)
    End Try
  End Sub

  ''' <summary>The go run in each host writes the model's rows into the host's workbook or database.</summary>
  <Fact>
  Public Sub AddInGoRunLeavesRecordsInTheHostsOutput()
    Dim dir As String = Path.Combine(Path.GetTempPath(), "addin" & Guid.NewGuid.ToString("N"))
    Dim cwd As String = Path.GetTempPath()
    IW_Quiet = True
    Try
      Dim fn As String = SavedModel(dir)
      Dim xl As New Microsoft.Office.Interop.Excel.Application
      xl.Workbooks.Add()
      Dim addin As New iwAddIn(xl)
      ' In Excel, DestTable names the top-left cell, so the header lands in row 2 from column B
      ' and the rows follow below it.
      Assert.Equal(0, addin.ImportWizardGo(fn, DestTable:="B2"))
      addin.Close()
      Assert.Equal({"Name", "Qty", "Apple", "3", "Pear", "5"}, {"B2", "C2", "B3", "C3", "B4", "C4"}.Select(Function(c) CStr(xl.Range(c).Value)))

      Dim acc As New Microsoft.Office.Interop.Access.Application(Path.Combine(dir, "db.accdb"))
      addin = New iwAddIn(acc)
      ' In Access, DestTable is the table the rows go into, in the host's database file.
      Assert.Equal(0, addin.ImportWizardGo(fn, DestTable:="Fruit"))
      addin.Close()
      Assert.Equal({"Apple|3", "Pear|5"}, OfficePdfTests.ReadAccess(Path.Combine(dir, "db.accdb"), "SELECT Name, Qty FROM Fruit"))
    Finally
      IW_Quiet = False
      ' The add-in runs leave the client type and program name set for an Office host, so they are
      ' set back to the SDK values for other tests.
      SW_ClientType = SW_ClientTypeEnum.SDK
      g_SoftwareName = "Import Wizard 2019"
      Environment.CurrentDirectory = cwd
      Directory.Delete(dir, True)
    End Try
  End Sub

End Class
