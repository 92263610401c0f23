Imports System.ComponentModel

''' <summary>
''' The settings grids: values set through the bag's PropertyDescriptors, as the PropertyGrid sets
''' them, reach the output, input and field objects, and combo texts are stored as the keys the code
''' reads.
''' </summary>
Public Class PropertyBagTests

  Private Shared Sub SetAndCheck(bag As Object, name As String, value As Object)
    Dim pd As PropertyDescriptor = TypeDescriptor.GetProperties(bag)(name)
    Assert.NotNull(pd)
    pd.SetValue(bag, value)
    Assert.Equal(value, pd.GetValue(bag))
  End Sub

  <Fact>
  Public Sub GridValuesReachTheOutputInputAndField()
    Dim sdk As New ImportWizardSDK
    Dim output As New iwoFileDelim
    sdk.m_model = New iwModel With {.Input = New iwiDelim, .Output = output}
    output.m_impwiz = sdk
    sdk.Model_IsDirty = False

    SetAndCheck(output.PropertyBag, g_Text("propOutputFile"), "/tmp/x.csv")
    SetAndCheck(output.PropertyBag, g_Text("propTableAction"), g_Text("propTableAction_ActionAppend"))
    Assert.Equal("/tmp/x.csv", output.m_OutputFile)
    Assert.Equal(iwoBase.iwTableActionEnum.Append, output.TableAction)
    Assert.True(sdk.Model_IsDirty)

    Dim input As iwiBase = sdk.m_model.Input
    SetAndCheck(input.PropertyBag, "Code Page", "1252 ANSI - Western European")
    Assert.Equal(1252, input.CodePage)

    Dim fld As iwiBase_Field = Nothing
    input.Field_Add(fld)
    SetAndCheck(fld.PropertyBag, g_Text("propConvType"), "Date")
    SetAndCheck(fld.PropertyBag, g_Text("propConvMethod"), "DMY")
    Assert.Equal(iwiBase_Field.ConvTypeEnum.Date, fld.m_ConvType)
    Assert.Equal("DMY", fld.m_ConvDateFormat)
    Assert.Equal("D", fld.TblType)
  End Sub

End Class
