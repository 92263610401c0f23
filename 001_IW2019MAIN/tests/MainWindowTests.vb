' The program keeps its state in shared fields (preferences, IW_Quiet, licence), which every
' ImportWizardSDK resets, so test classes must not run at the same time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The main window's import jobs: the import dialog with its log, preferences and automation, and
''' the record limit of the unregistered copy.
''' </summary>
Public Class MainWindowTests

  <Fact>
  Public Sub ImportDialogMovesTheSourceLogsAndShowsTheTable()
    Dim dir As String = FormulaTests.NewDir()
    Dim sdk As New ImportWizardSDK
    Dim editor As String = SW_Prefs("Editor")
    Try
      Dim m As iwModel = FormulaTests.DelimModel(dir, "John,Smith,1,2", "Ann,Lee,5,6")
      m.m_LogFile = "import.log"
      m.m_OnImportFileOk = iwModel.OnImportAction_Enum.MoveFile
      m.m_OnImportFileOkArg = "done"
      sdk.m_model = m
      SW_Prefs("Editor") = "cp %1 " & Path.Combine(dir, "viewed.csv")
      SW_PrefBoolSet("frmImport_OnCompleteClose", True)
      SW_PrefBoolSet("frmImport_OnCompleteViewTable", True)
      IW_Quiet = True
      ' The dialog must close itself (preference); one still open after 30 s is closed here.
      Dim stuck As Boolean = False
      Dim guard As New Windows.Forms.Timer With {.Interval = 30000, .Enabled = True}
      AddHandler guard.Tick, Sub()
                               stuck = True
                               Windows.Forms.Application.OpenForms.OfType(Of frmImport).FirstOrDefault?.Close()
                             End Sub
      Assert.Equal(0, sdk.Import_ShowDialog(Nothing, False))
      guard.Dispose()
      Assert.False(stuck)

      Assert.False(File.Exists(Path.Combine(dir, "in.csv")))
      Assert.True(File.Exists(Path.Combine(dir, "done", "in.csv")))
      Dim logged() As String = File.ReadAllLines(Path.Combine(dir, "import.log")).Select(Function(l) l.Substring(20)).ToArray
      Dim shown() As String = sdk.Import_Messages.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Message"))).ToArray
      Assert.Equal(shown, logged)
      Assert.Contains(logged, Function(l) l.StartsWith("Automation: On File Import OK Move File To "))
      For i As Integer = 1 To 50
        If File.Exists(Path.Combine(dir, "viewed.csv")) Then Exit For
        Threading.Thread.Sleep(100)
      Next
      Assert.Equal(File.ReadAllText(Path.Combine(dir, "out.csv")), File.ReadAllText(Path.Combine(dir, "viewed.csv")))
    Finally
      IW_Quiet = False
      SW_Prefs("Editor") = editor
      SW_PrefBoolSet("frmImport_OnCompleteClose", False)
      SW_PrefBoolSet("frmImport_OnCompleteViewTable", False)
      FormulaTests.Cleanup(dir)
    End Try
  End Sub

  ''' <summary>
  ''' A missing file between two good ones in the source list is logged and skipped: each good
  ''' file is finished once with its own count and gets its own per-file action (moved, not
  ''' deleted as a file with warnings).
  ''' </summary>
  <Fact>
  Public Sub MissingListedFileIsSkippedAndEachGoodFileFinishedOnce()
    Dim dir As String = FormulaTests.NewDir()
    Try
      Dim m As iwModel = FormulaTests.DelimModel(dir, "John,Smith,1,2", "Ann,Lee,5,6")
      File.WriteAllLines(Path.Combine(dir, "in2.csv"), {"Bo,Berg,3,4"})
      m.Input.m_SourceFile = String.Join(vbLf, {"in.csv", "gone.csv", "in2.csv"}.Select(Function(f) Path.Combine(dir, f)))
      m.m_OnImportFileOk = iwModel.OnImportAction_Enum.MoveFile
      m.m_OnImportFileOkArg = "done"
      m.m_OnImportFileWarning = iwModel.OnImportAction_Enum.DeleteFile
      Assert.Equal(1, FormulaTests.Run(m))
      Dim finished() As String = File.ReadAllLines(m.LogFile_exp).Select(Function(l) l.Substring(20)).
                                   Where(Function(l) l.StartsWith(g_Text("iwiBase_Import_LogMsgFinished", "").Split(" "c)(0))).ToArray
      Assert.Equal({g_Text("iwiBase_Import_LogMsgFinished", "2"), g_Text("iwiBase_Import_LogMsgFinished", "1")}, finished)
      Assert.True(File.Exists(Path.Combine(dir, "done", "in.csv")))
      Assert.True(File.Exists(Path.Combine(dir, "done", "in2.csv")))
    Finally
      FormulaTests.Cleanup(dir)
    End Try
  End Sub

  <Fact>
  Public Sub UnregisteredImportStopsAfter30RecordsButPreviewDoesNot()
    Dim dir As String = FormulaTests.NewDir()
    Try
      Dim m As iwModel = FormulaTests.DelimModel(dir, Enumerable.Range(1, 31).Select(Function(i) "n" & i & ",x,1,2").ToArray)
      Assert.Equal(LIC_RegEnum.NotReg, LIC_Reg)
      FormulaTests.Run(m)
      Assert.Equal(30, File.ReadAllLines(Path.Combine(dir, "out.csv")).Length)
      Assert.Contains(g_Text("warnShareware", " "), File.ReadAllText(m.LogFile_exp))

      Dim imp As iwiBase_Import = m.Input.CreateImportClass()
      Assert.True(imp.importInit(m, True))
      Dim n As Integer = 0
      Do While imp.ImportFetchRow()
        n += 1
      Loop
      Assert.Equal(31, n)
    Finally
      FormulaTests.Cleanup(dir)
    End Try
  End Sub

End Class
