''' <summary>
''' Program-wide pieces: UI text, registration, preferences and the command line.
''' </summary>
Public Class ProgramTests

  ''' <summary>
  ''' The English table, and the language file langs\language.txt beside the program when one is
  ''' installed, with no folder for the locale.
  ''' </summary>
  <Fact>
  Public Sub TextTableFillsArguments()
    ' The built-in English text is checked first, so the German result below can only come from
    ' the loaded language file.
    Assert.Equal("Model file 'x.iwm' not found.", g_Text("CmdLineErrModelNotFound", "x.iwm"))
    Dim dir As String = Path.Combine(Windows.Forms.Application.StartupPath, "langs")
    Directory.CreateDirectory(dir)
    Try
      ' Each line of the language file is a key, a tab and the text, and %1% marks where the first
      ' argument goes.
      File.WriteAllText(Path.Combine(dir, "language.txt"), "CmdLineErrModelNotFound" & vbTab & "Modell '%1%' fehlt." & vbLf)
      SW_LangLoad()
      Assert.Equal("Modell 'x.iwm' fehlt.", g_Text("CmdLineErrModelNotFound", "x.iwm"))
    Finally
      ' The folder is removed and the languages are loaded again, so later tests see the English
      ' table.
      Directory.Delete(dir, True)
      SW_LangLoad()
    End Try
  End Sub

  <Fact>
  Public Sub WrongRegistrationIsRefusedAndStaysUnregistered()
    ' IW_Quiet is cleared in Finally so the setting does not carry over into other tests.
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
      ' The in-memory value is changed after saving, so the second SW_Init must read the saved
      ' value back from storage.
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
    ' Nothing returned means no error. The model name comes back through fn and the /go switch
    ' through go.
    Assert.Null(basMain.CmdLine_Parse({"/home/u/sales.iwm", "/go"}, fn, go))
    Assert.Equal("/home/u/sales.iwm", fn)
    Assert.True(go)
    ' An unknown switch returns the error text instead of Nothing.
    Assert.Equal("Unknown switch: '/x'", basMain.CmdLine_Parse({"/x"}, fn, go))
  End Sub

End Class
