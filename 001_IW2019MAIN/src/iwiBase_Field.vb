Imports System.Xml.Serialization
Imports System.Text.RegularExpressions

''' <summary>
''' Base of the field of every input type: what is read (the derived class's column, line or
''' path), how it is converted, and how it goes to the output. The XML element names below are the
''' saved model format. The XmlInclude list lets a model file hold each field with its own type.
''' </summary>
<XmlInclude(GetType(iwiDelim_Field)), XmlInclude(GetType(iwiFixed_Field)), XmlInclude(GetType(iwiExcel_Field)), _
 XmlInclude(GetType(iwiHtml_Field)), XmlInclude(GetType(iwiXml_Field)), XmlInclude(GetType(iwiWhole_Field))> _
<System.Runtime.InteropServices.ComVisible(False)> _
Public MustInherit Class iwiBase_Field
  Implements IiwDesignItem

  Public Enum ConvTypeEnum
    Text
    Numeric
    [Date]
    Formula
    Variable
    MultiLine
  End Enum

  Public Enum ConvVariableEnum
    FileName
    FileContents
    FileDateTime
    FileFull
    FilePath
    LineNo
    RecordID
    RecordNo
    TotalRecordID
    TotalRecordNo
  End Enum

  Public Enum FormulaEvalEnum
    OnLoadFirst
    OnLoadLast
    OnAppendFirst
    OnAppendLast
  End Enum

#Region "Saved settings"
  <XmlElement("Name")> Public Name As String = ""
  <XmlElement("ConvType")> Public m_ConvType As ConvTypeEnum = ConvTypeEnum.Text
  <XmlElement("ConvVariable")> Public m_ConvVariable As ConvVariableEnum = ConvVariableEnum.FileName
  <XmlElement("ConvDateFormat")> Public m_ConvDateFormat As String = ""
  <XmlElement("ConvNumberFractionMark")> Public m_ConvNumberFractionMark As String = "."
  <XmlElement("ConvTextTrim")> Public m_ConvTextTrim As Boolean = True
  <XmlElement("DataType")> Public m_DataType As String = "Text"
  <XmlElement("DefaultValue")> Public m_DefaultValue As String = ""
  <XmlElement("UpdateKey")> Public m_UpdateKey As Boolean = False
  <XmlElement("Skip")> Public m_Skip As Boolean = False
  <XmlElement("RepeatEmpty")> Public m_RepeatEmpty As Boolean = False
  <XmlElement("RepeatNoImport")> Public m_RepeatNoImport As Boolean = False
  <XmlElement("DelimFieldNo")> Public m_DelimFieldNo As Integer = 0
  <XmlElement("Delimiter")> Public m_Delimiter_FR As String = "{COMMA}"
  <XmlElement("DelimTextQual")> Public m_DelimTextQual_FR As String = """"
  <XmlElement("Formula")> Public m_Formula As String = ""
  <XmlElement("FormulaEval")> Public m_FormulaEval As FormulaEvalEnum = FormulaEvalEnum.OnLoadLast
#End Region

#Region "Position, set by the derived field"
  Friend m_MarkerNo As Integer = 1
  Friend m_Line As Integer = 0
  Friend m_ColumnNumber As Integer = 1

  Friend Property ColumnNumber() As Integer
    Get
      Return m_ColumnNumber
    End Get
    Set(ByVal value As Integer)
      m_ColumnNumber = value
    End Set
  End Property
#End Region

#Region "Import state"
  Friend m_PropertyBag As PropertyBag
  Friend m_PropertyBag_Specs As Hashtable
  Friend m_impwiz As ImportWizardSDK
  ''' <summary>
  ''' The output field this field's value goes to during an import; fields with the same name
  ''' share one.
  ''' </summary>
  Friend DataField As iwoBase_Field
  Friend i_Delimiter As String
  Friend i_DelimTextQual As String
  Friend i_FormulaFunctionName As String
  Friend i_FormulaUsed As Boolean
  Friend i_MarkerFound As Boolean
  Friend i_RegExp As Regex
  Friend i_RegExpField As Integer
  Friend i_RegExpUsed As Boolean
#End Region

#Region "Derived names"
  ''' <summary>
  ''' The field name as an identifier for formulas: letters, digits and underscores only, with an
  ''' underscore in front when it would start with a digit. "Net Amount ($)" gives "NetAmount".
  ''' </summary>
  Friend Shared Function GetScriptFieldName(ByVal name As String) As String
    Dim s As String = ""
    If name IsNot Nothing Then
      For Each c As Char In name
        If Char.IsLetterOrDigit(c) Or c = "_"c Then s &= c
      Next
    End If
    If s = "" OrElse Char.IsDigit(s.Chars(0)) Then s = "_" & s
    Return s
  End Function

  Friend ReadOnly Property ScriptFieldName() As String
    Get
      Return GetScriptFieldName(Name)
    End Get
  End Property

  Friend ReadOnly Property ConvType() As String
    Get
      Return [Enum].GetName(GetType(ConvTypeEnum), m_ConvType)
    End Get
  End Property

  Friend ReadOnly Property ConvVariableName() As String
    Get
      Return [Enum].GetName(GetType(ConvVariableEnum), m_ConvVariable)
    End Get
  End Property

  ''' <summary>
  ''' The type code the outputs read: the first letter is T (text), N (number) or D (date); "TL"
  ''' is long text (Memo), "NL" a whole number (Long) and "ND" a double.
  ''' </summary>
  Friend ReadOnly Property TblType() As String
    Get
      Select Case m_DataType
        Case "Memo" : Return "TL"
        Case "Double" : Return "ND"
        Case "Long" : Return "NL"
        Case "DateTime" : Return "D"
      End Select
      Return "T"
    End Get
  End Property
#End Region

#Region "Design item"
  Friend Event PropertyValueChanged(ByVal sender As IiwDesignItem) Implements IiwDesignItem.PropertyValueChanged

  Friend Sub RaiseEventPropertyValueChanged(ByVal sender As IiwDesignItem) Implements IiwDesignItem.RaiseEventPropertyValueChanged
    RaiseEvent PropertyValueChanged(sender)
  End Sub

  Friend MustOverride Function DesignItem_TreeNodeCaption() As String Implements IiwDesignItem.TreeNodeCaption
  Friend MustOverride Function DesignItem_Init() As Boolean Implements IiwDesignItem.Init

  Friend Function DesignItem_PropertiesCaption() As String Implements IiwDesignItem.PropertiesCaption
    Return g_Text("propNodeField") & " " & Name
  End Function

  Friend ReadOnly Property PropertyBag() As PropertyBag Implements IiwDesignItem.PropertyBag
    Get
      If m_PropertyBag Is Nothing Then DesignItem_Init()
      Return m_PropertyBag
    End Get
  End Property

  ''' <summary>
  ''' Registers the specs every field type shares and a new, empty bag. The derived DesignItem_Init
  ''' picks the ones it shows with PropertyBag_AddTag. The shared tags are answered here, the
  ''' derived class's own ones by its PropertyBag_GetValue and PropertyBag_SetValue.
  ''' </summary>
  Friend Sub PropertyBag_Specs_Init()
    m_PropertyBag_Specs = New Hashtable
    m_PropertyBag = New PropertyBag
    AddHandler m_PropertyBag.GetValue, AddressOf PropertyBag_GetValue_Base
    AddHandler m_PropertyBag.SetValue, AddressOf PropertyBag_SetValue_Base

    Dim convTypes As New ArrayList({"Text", "Numeric", "Date", "Formula", "Variable"})
    If TypeOf Me Is iwiFixed_Field Then convTypes.Add("MultiLine")

    Spec_Add("FieldName", "propFieldName", GetType(String), "")
    Spec_Add("ConvType", "propConvType", GetType(String), "Text").Combo_Setup(CType(convTypes.ToArray(GetType(String)), String()))
    AddHandler Spec_Add("ConvMethod", "propConvMethod", GetType(String), "").Combo_Setup(Nothing).Combo_GetValuesEvent, AddressOf ConvMethod_GetValues
    Spec_Add("DefaultValue", "propDefaultValue", GetType(String), "")
    Spec_Add("ColumnNumber", "propColumnNo", GetType(Integer), 1)
    Spec_Add("MarkerNo", "propMarkerNo", GetType(Integer), 1)
    Spec_Add("Line", "propLine", GetType(Integer), 0)
    Spec_Add("Start", "propStart", GetType(Integer), 1)
    Spec_Add("Length", "propLength", GetType(Integer), 1)
    Spec_Add("DataType", "propDataType", GetType(String), "Text").Combo_Setup("Text", "Memo", "Double", "Long", "DateTime")
    Spec_Add("UpdateKey", "propUpdateKey", GetType(Boolean), False)
    Spec_Add("Skip", "propSkip", GetType(Boolean), False)
    Spec_Add("RepeatEmpty", "propRepeatEmpty", GetType(Boolean), False)
    Spec_Add("RepeatNoImport", "propRepeatNoImport", GetType(Boolean), False)
    Spec_Add("DelimFieldNo", "propDelimFieldNo", GetType(Integer), 0)
    Spec_Add("Delimiter", "propDelimiter", GetType(String), "{COMMA}").Combo_Setup("{COMMA}", "{TAB}", "{SPACE}", ";", ":", "|")
    Spec_Add("DelimTextQual", "propDelimTextQual", GetType(String), """").Combo_Setup("""", "'", "{NONE}")
    Spec_Add("FormulaName", "propFormulaName", GetType(String), "")
    AddHandler Spec_Add("Formula", "propFormula", GetType(String), "").Editor_Setup().Editor_EditValueEvent, AddressOf Formula_EditValue
    Spec_Add("FormulaEval", "propFormulaEval", GetType(String), "OnLoadLast").Combo_Setup([Enum].GetNames(GetType(FormulaEvalEnum)))
  End Sub

  ''' <summary>
  ''' The "..." of Formula opens the formula editor; OK there stores the edited formula.
  ''' </summary>
  Private Sub Formula_EditValue(ByVal ps As PropertySpec, ByRef value As Object)
    Dim s As String = CStr(value)
    If frmEditFormula.DialogFormula(m_impwiz, Me, s) Then value = s
  End Sub

  Private Function Spec_Add(ByVal tag As String, ByVal textTag As String, ByVal type As Type, ByVal defaultValue As Object) As PropertySpec
    Dim ps As New PropertySpec(tag, g_Text(textTag), type, "", g_Text(textTag & "Help"), defaultValue)
    m_PropertyBag_Specs.Add(tag, ps)
    Return ps
  End Function

  ''' <summary>
  ''' Same as iwiBase.PropertyBag_AddTag: shows a registered spec in the given category.
  ''' </summary>
  Friend Sub PropertyBag_AddTag(ByVal tag As String, ByVal category As String)
    Dim ps As PropertySpec = CType(m_PropertyBag_Specs(tag), PropertySpec)
    If category <> "" Then ps.Category = category
    m_PropertyBag.Properties.Add(ps)
  End Sub

  ''' <summary>
  ''' The choices for the conversion method follow the conversion type: trimming for text, the
  ''' fraction mark for numbers, the date format for dates and the variable for variables.
  ''' </summary>
  Private Sub ConvMethod_GetValues(ByVal ps As PropertySpec)
    Select Case m_ConvType
      Case ConvTypeEnum.Text : ps.Combo_Setup("Trim", "No Trim")
      Case ConvTypeEnum.Numeric : ps.Combo_Setup(".", ",")
      Case ConvTypeEnum.Date : ps.Combo_Setup("", "MDY", "DMY", "YMD", "MDYHNS", "DMYHNS", "YMDHNS", "YYYYMMDD", "DDMMYYYY", "MMDDYYYY", "YYMMDD")
      Case ConvTypeEnum.Variable : ps.Combo_Setup([Enum].GetNames(GetType(ConvVariableEnum)))
      Case Else : ps.Combo_Setup(Nothing)
    End Select
  End Sub

  Private Sub PropertyBag_GetValue_Base(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
    Select Case e.Property.Tag
      Case "FieldName" : e.Value = Name
      Case "ConvType" : e.Value = ConvType
      Case "ConvMethod"
        Select Case m_ConvType
          Case ConvTypeEnum.Text : e.Value = IIf(m_ConvTextTrim, "Trim", "No Trim")
          Case ConvTypeEnum.Numeric : e.Value = m_ConvNumberFractionMark
          Case ConvTypeEnum.Date : e.Value = m_ConvDateFormat
          Case ConvTypeEnum.Variable : e.Value = ConvVariableName
          Case Else : e.Value = ""
        End Select
      Case "DefaultValue" : e.Value = m_DefaultValue
      Case "DataType" : e.Value = m_DataType
      Case "UpdateKey" : e.Value = m_UpdateKey
      Case "Skip" : e.Value = m_Skip
      Case "RepeatEmpty" : e.Value = m_RepeatEmpty
      Case "RepeatNoImport" : e.Value = m_RepeatNoImport
      Case "DelimFieldNo" : e.Value = m_DelimFieldNo
      Case "Delimiter" : e.Value = m_Delimiter_FR
      Case "DelimTextQual" : e.Value = m_DelimTextQual_FR
      Case "FormulaName" : e.Value = ScriptFieldName
      Case "Formula" : e.Value = m_Formula
      Case "FormulaEval" : e.Value = [Enum].GetName(GetType(FormulaEvalEnum), m_FormulaEval)
    End Select
    PropertyBag_GetValue(sender, e)
  End Sub

  ''' <summary>
  ''' A new conversion type also sets the matching data type, so a new table gets a fitting column.
  ''' The derived handler runs after the shared tags are stored, then the grid is refreshed and the
  ''' tree told.
  ''' </summary>
  Private Sub PropertyBag_SetValue_Base(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
    Select Case e.Property.Tag
      Case "FieldName" : Name = CStr(e.Value)
      Case "ConvType"
        m_ConvType = CType([Enum].Parse(GetType(ConvTypeEnum), CStr(e.Value), True), ConvTypeEnum)
        Select Case m_ConvType
          Case ConvTypeEnum.Text : m_DataType = "Text"
          Case ConvTypeEnum.Numeric : m_DataType = "Double"
          Case ConvTypeEnum.Date : m_DataType = "DateTime"
        End Select
      Case "ConvMethod"
        Select Case m_ConvType
          Case ConvTypeEnum.Text : m_ConvTextTrim = (CStr(e.Value) <> "No Trim")
          Case ConvTypeEnum.Numeric : m_ConvNumberFractionMark = CStr(e.Value)
          Case ConvTypeEnum.Date : m_ConvDateFormat = CStr(e.Value)
          Case ConvTypeEnum.Variable : m_ConvVariable = CType([Enum].Parse(GetType(ConvVariableEnum), CStr(e.Value), True), ConvVariableEnum)
        End Select
      Case "DefaultValue" : m_DefaultValue = CStr(e.Value)
      Case "DataType" : m_DataType = CStr(e.Value)
      Case "UpdateKey" : m_UpdateKey = CBool(e.Value)
      Case "Skip" : m_Skip = CBool(e.Value)
      Case "RepeatEmpty" : m_RepeatEmpty = CBool(e.Value)
      Case "RepeatNoImport" : m_RepeatNoImport = CBool(e.Value)
      Case "DelimFieldNo" : m_DelimFieldNo = CInt(e.Value)
      Case "Delimiter" : m_Delimiter_FR = CStr(e.Value)
      Case "DelimTextQual" : m_DelimTextQual_FR = CStr(e.Value)
      Case "Formula" : m_Formula = CStr(e.Value)
      Case "FormulaEval" : m_FormulaEval = CType([Enum].Parse(GetType(FormulaEvalEnum), CStr(e.Value), True), FormulaEvalEnum)
    End Select
    PropertyBag_SetValue(sender, e)
    PropertyBag_Refresh()
    If m_impwiz IsNot Nothing Then m_impwiz.Model_IsDirty = True
    RaiseEvent PropertyValueChanged(Me)
  End Sub

  Friend Overridable Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
  End Sub

  Friend Overridable Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
  End Sub

  ''' <summary>
  ''' Shows or hides specs that depend on other values; fields with such specs override it.
  ''' </summary>
  Friend Overridable Sub PropertyBag_Refresh()
  End Sub
#End Region

#Region "Methods"
  ''' <summary>
  ''' A copy with the same settings and its own property bag and import state.
  ''' </summary>
  Friend Function Clone() As iwiBase_Field
    Dim fld As iwiBase_Field = CType(MemberwiseClone(), iwiBase_Field)
    fld.m_PropertyBag = Nothing
    fld.m_PropertyBag_Specs = Nothing
    fld.DataField = Nothing
    Return fld
  End Function

  ''' <summary>
  ''' Sets the conversion from sample text picked in a design dialog: a date such as "12/31/2019",
  ''' "31.12.2019" or "2019-12-31" gives a date conversion with its format, a number such as
  ''' "1,234.50" or "1.234,50" a numeric one with its fraction mark; other text stays text.
  ''' </summary>
  Friend Sub DateNumFormat_Guess(ByVal text As String)
    Dim s As String = Trim(text)
    If s = "" Then Exit Sub
    Dim m As Match = Regex.Match(s, "^(\d{1,4})([./-])(\d{1,2})\2(\d{1,4})$")
    If m.Success Then
      m_ConvType = ConvTypeEnum.Date
      m_DataType = "DateTime"
      If m.Groups(1).Value.Length = 4 Then
        m_ConvDateFormat = "YMD"
      ElseIf m.Groups(2).Value = "." Or Val(m.Groups(1).Value) > 12 Then
        m_ConvDateFormat = "DMY"
      Else
        m_ConvDateFormat = "MDY"
      End If
    ElseIf Regex.IsMatch(s, "^[-+(]?[\d.,]*\d[)-]?$") Then
      m_ConvType = ConvTypeEnum.Numeric
      m_DataType = "Double"
      ' The fraction mark is the last "." or "," when two or fewer digits follow it.
      Dim p As Integer = Math.Max(s.LastIndexOf("."c), s.LastIndexOf(","c))
      If p >= 0 AndAlso Regex.IsMatch(s.Substring(p + 1), "^\d{1,2}\)?-?$") Then
        m_ConvNumberFractionMark = s.Substring(p, 1)
      Else
        m_ConvNumberFractionMark = "."
      End If
    End If
  End Sub
#End Region

End Class
