Imports System.Xml.Serialization

''' <summary>
''' The model file: every input and output type, with fields, markers and settings, is written by
''' ModelSave and read back by ModelOpen.
''' </summary>
Public Class ModelTests

  ''' <summary>
  ''' Builds a model with a non-default value in each setting the round trip checks: a where clause,
  ''' log file, ignored conversion warnings, move-on-success action, fail command, code page, and
  ''' one numeric field with a comma fraction mark, formula, update key and column 3. Field_Add
  ''' hands the new field back through its argument, which is why fld starts as Nothing and is then
  ''' filled in.
  ''' </summary>
  Private Shared Function NewModel(input As iwiBase, output As iwoBase) As iwModel
    Dim m As New iwModel
    m.Input = input
    m.Output = output
    m.ModelDescription = "desc"
    m.m_LogFile = "x.log"
    m.m_Where = "Amount > 2"
    m.m_IgnoreConvWarnings = True
    m.m_OnImportFileOk = iwModel.OnImportAction_Enum.MoveFile
    m.m_OnImportFileOkArg = "done"
    m.m_OnImportFailExecute = "echo fail"
    input.m_SourceFile = "C:\in\*.csv"
    input.m_CodePage = "1252 ANSI - Western European"
    Dim fld As iwiBase_Field = Nothing
    input.Field_Add(fld)
    fld.Name = "Amount"
    fld.m_ConvType = iwiBase_Field.ConvTypeEnum.Numeric
    fld.m_ConvNumberFractionMark = ","
    fld.m_Formula = "[Amount] * 2"
    fld.m_UpdateKey = True
    fld.ColumnNumber = 3
    fld.m_Line = 1
    Return m
  End Function

  ''' <summary>
  ''' The Return expression runs ModelOpen before Finally deletes the temp file, so the model is
  ''' read first. The file is removed even when the save or the open throws.
  ''' </summary>
  Private Shared Function RoundTrip(m As iwModel) As iwModel
    Dim fn As String = Path.GetTempFileName()
    Try
      Assert.True(m.ModelSave(fn))
      Return iwModel.ModelOpen(fn)
    Finally
      File.Delete(fn)
    End Try
  End Function

  <Fact>
  Public Sub EveryInputAndOutputTypeRoundTrips()
    Dim inputs() As iwiBase = {New iwiDelim, New iwiFixed, New iwiExcel, New iwiHtml, New iwiXml, New iwiWhole}
    Dim outputs() As iwoBase = iwoBase.GetOutputs()
    ' Runs as many times as the longer list, and i Mod length wraps the shorter one, so every
    ' input and every output type is saved at least once. For example, with 6 inputs and 8
    ' outputs, i = 6 pairs inputs(0) with outputs(6).
    For i As Integer = 0 To Math.Max(inputs.Length, outputs.Length) - 1
      Dim input As iwiBase = inputs(i Mod inputs.Length)
      Dim output As iwoBase = outputs(i Mod outputs.Length)
      output.SetDefaults("Sales")
      output.TableAction = iwoBase.iwTableActionEnum.Drop
      Dim m As iwModel = NewModel(input, output)
      ' Only delimited and fixed-width models get a marker. Its string holds a CR LF and a "<NEW
      ' LINE>" token, so saving must keep both.
      If TypeOf input Is iwiDelim OrElse TypeOf input Is iwiFixed Then
        Dim mrk As iwiBase_Marker = Nothing
        input.Marker_Add(mrk)
        mrk.m_MarkerNo = 2
        mrk.MarkerString = "##-##" & vbCrLf & "<NEW LINE>"
        mrk.Type_FR = "Header"
      End If
      Dim back As iwModel = RoundTrip(m)
      Dim what As String = input.GetType.Name & "/" & output.GetType.Name
      Assert.True(back.Input.GetType Is input.GetType, what)
      Assert.True(back.Output.GetType Is output.GetType, what)
      ' Comparing the whole XML form catches any property lost between ModelSave and ModelOpen.
      ' The field checks below give a clearer failure for the settings that matter most.
      Assert.Equal(Xml(m), Xml(back))
      Assert.Equal("Amount", back.Input.Fields(0).Name)
      Assert.Equal(iwiBase_Field.ConvTypeEnum.Numeric, back.Input.Fields(0).m_ConvType)
      Assert.Equal(iwModel.OnImportAction_Enum.MoveFile, back.m_OnImportFileOk)
      Assert.Equal("Amount > 2", back.m_Where)
      Assert.Equal(output.TableAction, back.Output.TableAction)
    Next
  End Sub

  Private Shared Function Xml(m As iwModel) As String
    Dim sw As New StringWriter
    Call New XmlSerializer(GetType(iwModel)).Serialize(sw, m)
    Return sw.ToString
  End Function

  ''' <summary>A quiet SDK has no one to ask for the open password, so the model is refused.</summary>
  <Fact>
  Public Sub OpenPasswordRefusesTheModelWhenNoneIsGiven()
    Dim m As iwModel = NewModel(New iwiDelim, New iwoFileDelim)
    m.m_PasswordOpen = "secret"
    Dim fn As String = Path.GetTempFileName()
    Try
      m.ModelSave(fn)
      Dim sdk As New ImportWizardSDK With {.App_Quiet = True}
      ' With App_Quiet set, the SDK cannot ask for the password, so opening returns this error
      ' text and no model is loaded.
      Assert.Equal("Error opening file", sdk.Model_Open_errstr(fn))
      Assert.False(sdk.Model_IsLoaded)

      ' The change dialog: a modify section that fails leaves the open password as it was.
      sdk.m_model = m
      ' A Windows Forms timer ticks on the UI thread's message loop, so the tick runs while the
      ' modal password dialog is open. Stopping the timer first makes it fill in the form only
      ' once. OK is clicked with a wrong modify password, then Cancel closes the dialog.
      Dim tmr As New Windows.Forms.Timer With {.Interval = 300}
      AddHandler tmr.Tick, Sub()
                             tmr.Stop()
                             Dim f = Windows.Forms.Application.OpenForms.OfType(Of frmPasswordChange).First
                             f.txtPwdOpenOld.Text = "secret" : f.txtPwdOpen1.Text = "new" : f.txtPwdOpen2.Text = "new"
                             f.txtPwdModifyOld.Text = "wrong"
                             f.cmdOk.PerformClick()
                             f.cmdCancel.PerformClick()
                           End Sub
      tmr.Start()
      sdk.Dialog_PasswordChange()
      Assert.Equal("secret", sdk.Prop_PasswordOpen)
    Finally
      ' Resets the shared quiet flag so that later tests do not run quiet.
      IW_Quiet = False
      File.Delete(fn)
    End Try
  End Sub

End Class
