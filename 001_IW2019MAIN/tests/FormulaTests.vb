''' <summary>
''' Formula fields and the filter: iwCompiler compiles them through the VB compiler front
''' (stubs/vbnc) during an import and in the formula editor.
''' </summary>
Public Class FormulaTests

  ''' <summary>
  ''' A delimited model First,Last,A,B over the given lines, written to a delimited file.
  ''' </summary>
  Friend Shared Function DelimModel(dir As String, ParamArray lines() As String) As iwModel
    Directory.CreateDirectory(dir)
    File.WriteAllLines(Path.Combine(dir, "in.csv"), lines)
    Dim m As New iwModel
    m.Input = New iwiDelim
    m.Input.m_SourceFile = Path.Combine(dir, "in.csv")
    Dim o As New iwoFileDelim
    o.m_OutputFile = Path.Combine(dir, "out.csv")
    o.OutputFieldNames = False
    o.TableAction = iwoBase.iwTableActionEnum.Drop
    m.Output = o
    m.m_LogFile = Path.Combine(dir, "import.log")
    m.ModelFile = Path.Combine(dir, "m.iwm")
    m.Input.Marker_Add(Nothing)
    Dim i As Integer = 0
    For Each n In {"First", "Last", "A", "B"}
      Dim fld As iwiBase_Field = Nothing
      m.Input.Field_Add(fld)
      i += 1
      fld.Name = n
      fld.ColumnNumber = i
    Next
    Return m
  End Function

  Friend Shared Function NewDir() As String
    Return Path.Combine(Path.GetTempPath(), "iw" & Guid.NewGuid.ToString("N"))
  End Function

  ''' <summary>
  ''' The import makes the model's folder the current one, so that is left before deleting it.
  ''' </summary>
  Friend Shared Sub Cleanup(dir As String)
    Environment.CurrentDirectory = Path.GetTempPath()
    Directory.Delete(dir, True)
  End Sub

  Friend Shared Function Run(m As iwModel) As Integer
    Dim sdk As New ImportWizardSDK
    IW_Quiet = True
    Try
      sdk.m_model = m
      Return sdk.Import_Run()
    Finally
      IW_Quiet = False
    End Try
  End Function

  <Fact>
  Public Sub FormulaFieldsAndFilterImportTheKeptRecords()
    Dim dir As String = NewDir()
    Try
      Dim m As iwModel = DelimModel(dir, "John,Smith,1,2", "Ann,Lee,5,6", "Bob,Ray,3,4")
      Dim full As iwiBase_Field = Nothing
      m.Input.Field_Add(full)
      full.Name = "Full"
      full.m_Formula = "[First] & "" "" & [Last]"
      Dim sum As iwiBase_Field = Nothing
      m.Input.Field_Add(sum)
      sum.Name = "Sum"
      sum.m_Formula = "CInt([A]) + CInt([B])"
      sum.m_FormulaEval = iwiBase_Field.FormulaEvalEnum.OnAppendLast
      sum.m_DataType = "Long"
      m.m_Where = "[A] <> ""5"""
      Assert.Equal(0, Run(m))
      Assert.Equal({"""John"",""Smith"",""1"",""2"",""John Smith"",3", """Bob"",""Ray"",""3"",""4"",""Bob Ray"",7"}, File.ReadAllLines(Path.Combine(dir, "out.csv")))
    Finally
      Cleanup(dir)
    End Try
  End Sub

  <Fact>
  Public Sub FormulaWithAnErrorIsReported()
    Dim dir As String = NewDir()
    Try
      Dim m As iwModel = DelimModel(dir, "John,Smith,1,2")
      m.Input.Fields(1).m_Formula = "[First] &"
      Assert.Equal(1, Run(m))
      Dim log As String = File.ReadAllText(m.LogFile_exp)
      Assert.Contains(g_Text("warnCompileFormula") & " ", log)
      Assert.Contains("Formula of Field Last '[First] &'", log)
      Assert.Equal({"""John"",""Smith"",""1"",""2"""}, File.ReadAllLines(Path.Combine(dir, "out.csv")))

      ' The "..." of the field's Formula property opens the editor, which checks the formula and
      ' shows the compiler's message.
      Dim shown As String = Nothing
      Dim t As New Windows.Forms.Timer With {.Interval = 200}
      AddHandler t.Tick, Sub()
                           Dim fe = Windows.Forms.Application.OpenForms.OfType(Of frmEditFormula).FirstOrDefault
                           If fe IsNot Nothing AndAlso fe.txtResult.Text <> "" Then shown = fe.txtResult.Text : fe.Close()
                         End Sub
      t.Start()
      Dim fld As iwiBase_Field = m.Input.Fields(1)
      fld.m_impwiz = New ImportWizardSDK With {.m_model = m}
      fld.DesignItem_Init()
      CType(fld.m_PropertyBag_Specs("Formula"), PropertySpec).Editor_EditValue(CObj(fld.m_Formula))
      t.Stop()
      Assert.StartsWith("Compile Error(s): ", shown)
    Finally
      Cleanup(dir)
    End Try
  End Sub

End Class
