Imports System.Windows.Forms

''' <summary>
''' The input types from design dialog to imported records: each model is started in frmNew and
''' built in the type's own design dialog (opened by ShowDesignDialog; the dialogs are driven from a
''' timer while they are shown), previewed through the SDK without an output and imported into a
''' delimited file.
''' </summary>
Public Class InputTests
  Implements IDisposable

  Private m_Dir As String
  Private m_Dirs As New List(Of String)

  Public Sub Dispose() Implements IDisposable.Dispose
    For Each d As String In m_Dirs
      Try
        Directory.Delete(d, True)
      Catch ex As IOException
      End Try
    Next
  End Sub

  ''' <summary>
  ''' Writes the files (name, text, ...) to a new folder and starts a model on the first one as
  ''' frmNew does: its type choice for the file, or the given one, and Next.
  ''' </summary>
  Private Function NewWizard(Of T As iwiBase)(pick As Func(Of frmNew, RadioButton), ParamArray files() As String) As ImportWizardSDK
    m_Dir = Path.Combine(Path.GetTempPath(), "iwin_" & Guid.NewGuid.ToString("N"))
    m_Dirs.Add(m_Dir)
    For i As Integer = 0 To files.Length - 1 Step 2
      Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(m_Dir, files(i))))
      File.WriteAllText(Path.Combine(m_Dir, files(i)), files(i + 1), Text.Encoding.GetEncoding(1252))
    Next
    Dim wiz As New ImportWizardSDK
    IW_Quiet = True
    Dim input As iwiBase = Nothing
    Drive(Sub() input = New frmNew().SelectImportType(Path.Combine(m_Dir, files(0))),
          Sub(f)
            If pick IsNot Nothing Then pick(CType(f, frmNew)).Checked = True
            CType(f, frmNew).StartBottom_cmdNext.PerformClick()
          End Sub)
    Assert.IsType(Of T)(input)
    wiz.m_model = New iwModel With {.Input = input, .ModelFile = Path.Combine(m_Dir, "m.iwm"), .m_LogFile = "m.log"}
    input.m_SourceFile = Path.Combine(m_Dir, files(0))
    Return wiz
  End Function

  ''' <summary>
  ''' Runs show, which opens a dialog, and act on the shown dialog, then closes it.
  ''' </summary>
  Private Shared Sub Drive(show As Action, act As Action(Of Form))
    Dim err As Exception = Nothing, ran As Boolean
    Dim t As New Timer With {.Interval = 300}
    AddHandler t.Tick, Sub()
                         t.Stop()
                         Dim f As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                         Try
                           ran = True
                           act(f)
                         Catch ex As Exception
                           err = ex
                         End Try
                         If f.Visible Then f.Close()
                       End Sub
    t.Start()
    show()
    t.Dispose()
    If err IsNot Nothing Then Throw New Exception("dialog: " & err.Message, err)
    Assert.True(ran, "dialog did not open")
  End Sub

  Private Shared Sub Design(wiz As ImportWizardSDK, act As Action(Of Form))
    Drive(Sub() wiz.m_model.Input.ShowDesignDialog(wiz), act)
  End Sub

  ''' <summary>
  ''' Sets a property as the property grid does.
  ''' </summary>
  Private Shared Sub GridSet(item As IiwDesignItem, tag As String, value As Object)
    item.PropertyBag.OnSetValue(New PropertySpecEventArgs(item.PropertyBag(tag), value))
  End Sub

  Private Shared Function Field(input As iwiBase, name As String) As iwiBase_Field
    Return input.Fields.Single(Function(f) f.Name = name)
  End Function

  ''' <summary>
  ''' The rows the SDK hands out without an output, as "a|b|c" with dates as yyyy-MM-dd.
  ''' </summary>
  Private Shared Function Preview(wiz As ImportWizardSDK) As String()
    Dim rows As New List(Of String)
    Assert.True(wiz.Import_Init(False))
    Do While wiz.Import_FetchRow()
      Dim vals As New List(Of String)
      For i As Integer = 0 To wiz.Import_FieldCount() - 1
        Dim v As Object = wiz.Import_FieldData(i)
        vals.Add(If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd"), cstr1(v)))
      Next
      rows.Add(String.Join("|", vals))
    Loop
    Return rows.ToArray
  End Function

  Private Shared Function Messages(wiz As ImportWizardSDK) As String
    Return String.Join(vbLf, wiz.Import_Messages().Rows.Cast(Of DataRow).Select(Function(r) r("Message").ToString))
  End Function

  Private Function Import(wiz As ImportWizardSDK) As String()
    Dim o As New iwoFileDelim With {.m_OutputFile = Path.Combine(m_Dir, "out.csv"), .TextQualifier_FR = "", .DateFormat = "yyyy-MM-dd"}
    o.TableAction = iwoBase.iwTableActionEnum.Drop
    wiz.m_model.Output = o
    Assert.True(wiz.Import_Run() = 0, Messages(wiz))
    Return File.ReadAllLines(o.m_OutputFile)
  End Function

  ''' <summary>
  ''' Calls a handler of the form, as its control's event does (a text selection, a right click).
  ''' </summary>
  Private Shared Sub Raise(f As Form, handler As String, ParamArray args() As Object)
    f.GetType.GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, args)
  End Sub

  Private Shared Sub SelectNode(ctl As iwiBase_ctlModel, item As Object)
    ctl.txtModel.SelectedNode = ctl.txtModel_FindNodeByTag(item)
  End Sub

  <Fact>
  Public Sub DelimitedAndFixedModelsFromTheirDialogsPreviewAndImport()
    Try
      ' Delimited: field names from line 1 (upper case, special characters removed), a date field,
      ' a code page, a quoted name holding the delimiter and a doubled quote.
      Dim wiz As ImportWizardSDK = NewWizard(Of iwiDelim)(Nothing, "a.csv", "Name;Born (d);Amount" & vbCrLf & "Müller;31.12.2019;1.5" & vbCrLf & "Jones;01.02.2020;2" & vbCrLf & """Lee; """"Al"""""";15.03.2021;3" & vbCrLf)
      Design(wiz, Sub(f)
                    Dim d As iwiDelim_frmDesign = CType(f, iwiDelim_frmDesign)
                    GridSet(wiz.m_model.Input, "CodePage", "1252 ANSI - Western European")
                    d.txtFieldNameLine.Value = 1
                    d.txtFieldNameCase.SelectedIndex = iwiBase.FieldNameCaseEnum.UpperCase
                    d.txtFieldNameChars.SelectedIndex = iwiBase.FieldNameCharsEnum.RemoveSpecialChars
                    d.cmdApply.PerformClick()
                    GridSet(Field(wiz.m_model.Input, "BORND"), "ConvType", "Date")
                    GridSet(Field(wiz.m_model.Input, "BORND"), "ConvMethod", "DMY")
                  End Sub)
      Assert.Equal({"NAME", "BORND", "AMOUNT"}, wiz.m_model.Input.Fields.Select(Function(x) x.Name).ToArray)
      Assert.Equal({"Müller|2019-12-31|1.5", "Jones|2020-02-01|2", "Lee; ""Al""|2021-03-15|3"}, Preview(wiz))
      Assert.Equal({"NAME,BORND,AMOUNT", "Müller,2019-12-31,1.5", "Jones,2020-02-01,2", "Lee; ""Al"",2021-03-15,3"}, Import(wiz))

      ' Fixed width: a record marker, a header marker whose field repeats into the records, and a
      ' discard marker on the rule that drops the line after it, the total line that the record
      ' marker would match too.
      wiz = NewWizard(Of iwiFixed)(Nothing, "r.txt", "Region: North" & vbCrLf & "Name      Born        Amount" & vbCrLf &
                      "Smith     31.12.2019     1.5" & vbCrLf & "Jones     01.02.2020       2" & vbCrLf & New String("-"c, 28) & vbCrLf & "Total     01.01.2021     3.5" & vbCrLf)
      Design(wiz, Sub(f)
                    Dim d As iwiFixed_frmDesign = CType(f, iwiFixed_frmDesign)
                    Dim inp As iwiBase = wiz.m_model.Input
                    SelectNode(d.ctlModel, inp.Markers(0))
                    d.FileSel.txtMarkerZoom.Text = "@         ##.##.####"
                    Raise(f, "FileSel_aaHighlight", 0, 2, 10, 1)
                    Raise(f, "FileSel_aaHighlight", 10, 2, 10, 1)
                    Raise(f, "FileSel_aaHighlight", 20, 3, 8, 1)
                    Raise(f, "FileSel_aaCreateMarker", 0)
                    d.FileSel.txtMarkerZoom.Text = "Region:"
                    Raise(f, "FileSel_aaHighlight", 8, 0, 5, 1)
                    Raise(f, "FileSel_aaCreateMarker", 4)
                    GridSet(inp.Markers(2), "MarkerType", "Discard")
                    GridSet(inp.Markers(2), "LineOffset", 1)
                    For i As Integer = 0 To 3
                      GridSet(inp.Fields(i), "FieldName", {"Name", "Born", "Amount", "Region"}(i))
                    Next
                  End Sub)
      Assert.Equal(iwiBase_Field.ConvTypeEnum.Date, Field(wiz.m_model.Input, "Born").m_ConvType)
      Assert.Equal({"Smith|2019-12-31|1.5|North", "Jones|2020-02-01|2|North"}, Preview(wiz))
      Assert.Equal({"Name,Born,Amount,Region", "Smith,2019-12-31,1.5,North", "Jones,2020-02-01,2,North"}, Import(wiz))
    Finally
      IW_Quiet = False
    End Try
  End Sub

  <Fact>
  Public Sub HtmlXmlAndWholeFileModelsFromTheirDialogsPreviewAndImport()
    Try
      ' HTML: the table picked in the tree, field names from its first row, then a second table
      ' whose cell holds a "<" that opens no tag.
      Dim wiz As ImportWizardSDK = NewWizard(Of iwiHtml)(Nothing, "t.html", "<html><body><p>x</p><table border=1><tr><th>Name</th><th>Born</th></tr>" &
                                             "<tr><td>Smith</td><td><b>2019-12-31</b></td></tr>" & vbCrLf & "<tr><td>Jones</td><td>2020-02-01</td></tr></table>" &
                                             "<table><tr><td>Brown <3</td><td>2021-03-04</td></tr></table></body></html>")
      Design(wiz, Sub(f)
                    Dim d As iwiHtml_frmDesign = CType(f, iwiHtml_frmDesign)
                    Assert.Equal("Name", d.DataGridPreview.Item(0, 0))
                    d.txtFieldNameLine.Value = 1
                    d.cmdBuild.PerformClick()
                    GridSet(wiz.m_model.Input, "HtmlTables", "1-2")
                    GridSet(Field(wiz.m_model.Input, "Born"), "ConvType", "Date")
                    GridSet(Field(wiz.m_model.Input, "Born"), "ConvMethod", "YMD")
                  End Sub)
      Assert.Equal({"Smith|2019-12-31", "Jones|2020-02-01", "Brown <3|2021-03-04"}, Preview(wiz))
      Assert.Equal({"Name,Born", "Smith,2019-12-31", "Jones,2020-02-01", "Brown <3,2021-03-04"}, Import(wiz))

      ' XML: the record element picked in the tree gives the fields; the record element's own
      ' field is deleted in the model tree.
      wiz = NewWizard(Of iwiXml)(Nothing, "p.xml", "<?xml version=""1.0""?>" & vbCrLf & "<people><person id=""1""><name>Smith</name><born>31.12.2019</born></person>" &
                      "<person id=""2""><name>Jones</name><born>01.02.2020</born></person></people>")
      Design(wiz, Sub(f)
                    Dim d As iwiXml_frmDesign = CType(f, iwiXml_frmDesign)
                    d.Filetree.SelectedNode = d.Filetree.Nodes(0).Nodes(0).Nodes(0)
                    d.cmdBuildModel.PerformClick()
                    SelectNode(d.ctlModel, Field(wiz.m_model.Input, "person"))
                    d.ctlModel.txtModel_Delete()
                    GridSet(Field(wiz.m_model.Input, "born"), "ConvType", "Date")
                    GridSet(Field(wiz.m_model.Input, "born"), "ConvMethod", "DMY")
                  End Sub)
      ' The tree keeps the elements in a hash, so the field order follows it.
      Dim names() As String = wiz.m_model.Input.Fields.Select(Function(x) x.Name).ToArray
      Dim rec = Function(sep As String, id As String, n As String, b As String) String.Join(sep, names.Select(Function(k) {id, n, b}(Array.IndexOf({"#id", "name", "born"}, k))))
      Assert.Equal({rec("|", "1", "Smith", "2019-12-31"), rec("|", "2", "Jones", "2020-02-01")}, Preview(wiz))
      Assert.Equal({rec(",", "#id", "name", "born"), rec(",", "1", "Smith", "2019-12-31"), rec(",", "2", "Jones", "2020-02-01")}, Import(wiz))

      ' Whole file: one record per file of the mask, here with its subfolders ("-r").
      wiz = NewWizard(Of iwiWhole)(Function(n) n.txtWhole, "a.txt", "first", "sub/b.txt", "second", "c.csv", "other")
      wiz.m_model.Input.m_SourceFile = "-r " & Path.Combine(m_Dir, "*.txt")
      Design(wiz, Sub(f) Assert.Equal(2, CType(f, iwiWhole_frmDesign).Filetree.Nodes.Count))
      Assert.Equal({"FileName,FilePath,FileContents", "a.txt," & m_Dir & "/,first", "b.txt," & m_Dir & "/sub/,second"}, Import(wiz))
    Finally
      IW_Quiet = False
    End Try
  End Sub

  ''' <summary>
  ''' A footer's field goes to the records above it, also to the record on the line where the
  ''' footer is looked for.
  ''' </summary>
  <Fact>
  Public Sub FixedFooterMarkerFillsTheRecordsAboveIt()
    Try
      Dim wiz As ImportWizardSDK = NewWizard(Of iwiFixed)(Nothing, "f.txt", "Item A" & vbCrLf & "Item B" & vbCrLf & "Sum 3" & vbCrLf & "Item C" & vbCrLf & "Sum 4" & vbCrLf)
      Dim inp As iwiBase = wiz.m_model.Input
      For Each m As String In {"Record:Item:6", "Footer:Sum:5"}
        Dim mrk As iwiBase_Marker = Nothing
        Dim no As Integer = inp.Marker_Add(mrk) + 1
        mrk.m_MarkerNo = no
        mrk.Type_FR = Split(m, ":")(0)
        mrk.MarkerString = Split(m, ":")(1)
        Dim fld As New iwiFixed_Field With {.Name = Split(m, ":")(1), .Start = CInt(Split(m, ":")(2)), .m_RepeatNoImport = (mrk.m_Type = iwiBase_Marker.MarkerTypeEnum.Footer)}
        fld.m_MarkerNo = mrk.m_MarkerNo
        inp.Field_Add(fld)
      Next
      Assert.Equal({"Item,Sum", "A,3", "B,3", "C,4"}, Import(wiz))
    Finally
      IW_Quiet = False
    End Try
  End Sub

End Class
