' Writes imported records to a text output file, either as delimited text or as an HTML table.
' DatabaseOpen turns the saved delimiter, qualifier and line-end settings into the private
' m_delim_* fields, opens a StreamWriter that either appends or overwrites, and writes the
' optional header row. RecordInsert then writes one line per record from those fields, and
' DatabaseClose writes the file trailer and closes the stream. The HTML subclass only changes the
' file-type flag in its constructor, so the same code emits table markup with HTML-encoded text.
' The PropertyBag handlers map property-grid tags to the serialized fields.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility.VB6

#Region "Delim.Files"
<ComVisible(False)> Public Class iwoFileDelim
  Inherits iwoBase
  'saved properties
  <Xml.Serialization.XmlElement("OutputFile")> Public m_OutputFile As String = ""
  'output: delimited file
  <Xml.Serialization.XmlElement("Delimiter")> Public Delimiter_FR As String = "{COMMA}"
  ''' <summary>
  ''' The default qualifier is a single double-quote character.
  ''' </summary>
  <Xml.Serialization.XmlElement("TextQualifier")> Public TextQualifier_FR As String = """"
  <Xml.Serialization.XmlElement("LineDelimiter")> Public LineDelimiter_FR As String = "{NEWLINE}"
  <Xml.Serialization.XmlElement("DateFormat")> Public DateFormat As String = ""
  <Xml.Serialization.XmlElement("NumericFormat")> Public NumericFormat As String = ""
  <Xml.Serialization.XmlElement("OutputFieldNames")> Public OutputFieldNames As Boolean = True
  Protected Enum filetype_enum
    Delim = 1
    Html = 2
  End Enum
  ''' <summary>
  ''' Chooses the markup in DatabaseOpen and which options PropertyBag_Init offers; the HTML
  ''' subclass sets it in its constructor.
  ''' </summary>
  Protected m_filetype As filetype_enum = filetype_enum.Delim
  'data shared by the whole object
  Private m_File As System.IO.StreamWriter
  Private m_delim As Boolean
  Private m_delim_Delimiter As String
  Private m_delim_TextQual As String
  Private m_delim_TextQualReplace As String
  Private m_delim_NumericFormat As String
  Private m_delim_DateFormat As String
  Private m_delim_ShowFieldNames As Boolean
  Private m_delim_Prefix As String
  Private m_delim_Postfix As String
  Private m_delim_FilePrefix As String
  Private m_delim_FilePrefixAppend As String
  Private m_delim_FilePostfix As String
  Friend Overrides Function StatName() As String
    Return "OD"
  End Function
  Public Overrides Function ToString() As String
    Return "Delimited File"
  End Function
  Friend Overrides Function Capabilities() As iwoBase.CapabilitiesEnum
    ' TableCreate is not offered, and its override returns False.
    Return iwoBase.CapabilitiesEnum.TableAppend Or iwoBase.CapabilitiesEnum.TableDrop Or iwoBase.CapabilitiesEnum.RecordInsert
  End Function
  Friend Overrides Sub Dialog_ViewTable()
    ImportWizardSDK.Dialog_FileEditor(OutputFile)
  End Sub
  Friend Overrides Sub SetDefaults(ByVal name As String)
    ' For example, name "Orders" gives "Orders_Output.csv".
    m_OutputFile = name + "_Output.csv"
  End Sub
  Friend ReadOnly Property OutputFile() As String
    Get
      ' The raw m_OutputFile is what gets serialized and edited; this property returns it after
      ' IW_ExpandEnviron, and it does so on each read.
      Return IW_ExpandEnviron(m_OutputFile)
    End Get
  End Property
  Friend Overrides Function DatabaseOpen() As Boolean
    ' The existing file is deleted only after the user confirms, and declining makes the whole
    ' open fail.
    If ActionDrop Then
      If TableExists() Then
        If Not ConfirmDrop() Then Return False
        TableDrop()
      End If
    End If
    With m_import
      Dim i As Integer
      Try
        ' Each field's column index is its position, so the output columns follow DataFields
        ' order.
        For i = 0 To .DataFields.Length - 1
          .DataFields(i).TblColumn = i
        Next
        m_delim_DateFormat = Me.DateFormat
        m_delim_NumericFormat = Me.NumericFormat
        m_delim_ShowFieldNames = Me.OutputFieldNames
        Select Case m_filetype
          ' Any value other than Html, including Delim, takes the delimited branch.
          Case Is <> filetype_enum.Html
            m_delim_Delimiter = _
              unfriendly_Delim(Me.Delimiter_FR)
            m_delim_TextQual = _
              Trim$(unfriendly_Delim(Me.TextQualifier_FR))
            ' Doubling is the escape for embedded qualifiers: with qualifier " the value a"b is
            ' written as "a""b".
            m_delim_TextQualReplace = m_delim_TextQual & m_delim_TextQual
            ' An empty qualifier becomes Nothing, which makes WriteText write values unquoted.
            If m_delim_TextQual = "" Then _
              m_delim_TextQual = Nothing
            m_delim_Prefix = ""
            ' An empty line delimiter falls back to vbNewLine.
            If Me.LineDelimiter_FR = "" Then _
              m_delim_Postfix = vbNewLine _
            Else _
              m_delim_Postfix = _
                unfriendly_Delim(Me.LineDelimiter_FR)
            ' Delimited files get no file header or trailer.
            m_delim_FilePrefix = ""
            m_delim_FilePrefixAppend = ""
            m_delim_FilePostfix = ""
          Case filetype_enum.Html
            m_delim_Prefix = "<tr><td>"
            ' HTML output is never quoted; WriteText HTML-encodes the text instead.
            m_delim_TextQual = Nothing
            m_delim_Postfix = "</td></tr>" & vbNewLine
            m_delim_Delimiter = "</td><td>"
            m_delim_FilePrefix = "<html><body><table border=1>" & vbNewLine
            m_delim_FilePrefixAppend = "<table>" & vbNewLine
            m_delim_FilePostfix = "</table></body></html>"
        End Select
        ' In append mode only the append prefix is written ("<table>" for HTML, nothing for
        ' delimited files), and no header row.
        If Me.ActionAppend Then
          m_File = New System.IO.StreamWriter(Me.OutputFile, True)
          m_File.Write(m_delim_FilePrefixAppend)
        Else
          m_File = New System.IO.StreamWriter(Me.OutputFile, False)
          m_File.Write(m_delim_FilePrefix)
          If m_delim_ShowFieldNames Then
            m_File.Write(m_delim_Prefix)
            ' Field 0 is written first and the delimiter goes before each later name, so there is
            ' no trailing delimiter. If there are no fields, index 0 throws and the Catch below
            ' handles it.
            WriteText(.DataFields(0).Name)
            For i = 1 To .DataFields.Length - 1
              m_File.Write(m_delim_Delimiter)
              WriteText(.DataFields(i).Name)
            Next
            m_File.Write(m_delim_Postfix)
          End If
        End If
      Catch x As Exception
        ' Any failure is logged with the path and closes the writer through DatabaseClose, and the
        ' open then reports failure.
        m_import.Log_Message(g_Text("errOutputFile", New Object() {Me.OutputFile}) + " " + x.Message)
        Me.DatabaseClose()
        Return False
      End Try
    End With
    Return True
  End Function
  Protected Overrides Function TableExists() As Boolean
    Return FileExists(Me.OutputFile)
  End Function
  Protected Overrides Sub TableDrop()
    Try
      ' A failed delete is ignored.
      Kill(Me.OutputFile)
    Catch x As Exception
    End Try
  End Sub
  Friend Overrides Function TableOpen() As Boolean
    Return True
  End Function
  Friend Overrides Function TableCreate() As Boolean
    Return False
  End Function
  Friend Overrides Function RecordInsert() As Boolean
    Dim i As Integer
    Dim a, d As Object
    With m_import
      ' If a field write fails, the handler logs that field's name and data. Resume Next then
      ' continues after the failing statement, so one bad field does not drop the rest of the
      ' record.
      On Error GoTo caught
      m_File.Write(m_delim_Prefix)
      WriteField(0)
      For i = 1 To .DataFields.Length - 1
        m_File.Write(m_delim_Delimiter)
        WriteField(i)
      Next
      m_File.Write(m_delim_Postfix)
      Return True
caught:
      ' The range check is there because i is still 0 while the prefix or field 0 is being
      ' written.
      If (i >= 0 And i < .DataFields.Length) Then
        a = .DataFields(i).Name
        d = .DataFields(i).Data
      End If
      m_import.Log_Message(g_Text("warnRecordAppend", _
                 New Object() {Err().Description, a, d}))
      Resume Next
    End With
  End Function
  Friend Overrides Function RecordUpdate() As Boolean
    Return False
  End Function
  Friend Overrides Sub TableClose()
  End Sub
  Friend Overrides Sub DatabaseClose()
    On Error Resume Next
    ' Because of On Error Resume Next, this can run when the writer was never opened, as happens
    ' after a failed DatabaseOpen.
    m_File.Write(m_delim_FilePostfix)
    m_File.Close()
  End Sub
  Private Sub WriteField(ByVal i As Integer)
    With m_import
      ' The first letter of TblType selects the path: "N" uses the numeric format, "D" uses the
      ' date format, and anything else goes out as text. For example, type "N", value 1234.5 and
      ' format "#,##0.00" give "1,234.50". Formatted values are never wrapped in the qualifier.
      Select Case Left$(.DataFields(i).TblType, 1)
        Case "N"
          WriteFormatted(Support.Format(.DataFields(i).Data, _
                 m_delim_NumericFormat))
        Case "D"
          WriteFormatted(Support.Format(.DataFields(i).Data, m_delim_DateFormat))
        Case Else
          WriteText(.DataFields(i).Data)
      End Select
    End With
  End Sub
  Private Sub WriteFormatted(ByVal s As String)
    ' Only HTML output is encoded here; in delimited output, formatted values are written raw.
    If m_filetype = filetype_enum.Html Then s = System.Net.WebUtility.HtmlEncode(s)
    m_File.Write(s)
  End Sub
  Private Sub WriteText(ByVal s As Object)
    ' Nothing and DBNull write nothing at all, which leaves an empty field between the delimiters.
    If s Is Nothing Or s Is System.DBNull.Value Then
      Exit Sub
    ElseIf m_delim_TextQual Is Nothing Then
      If m_filetype = filetype_enum.Html Then
        m_File.Write(System.Net.WebUtility.HtmlEncode(Convert.ToString(s)))
      Else
        m_File.Write(s)
      End If
    Else
      m_File.Write(m_delim_TextQual)
      ' The value is converted with CStr before any embedded qualifier is doubled.
      m_File.Write(CStr(s).Replace(m_delim_TextQual, m_delim_TextQualReplace))
      m_File.Write(m_delim_TextQual)
    End If
  End Sub
  ''' <summary>
  ''' The list holds the mandatory output file and the base properties, then the optional ones.
  ''' Delimiter, qualifier and line-delimiter entries appear only for non-HTML output.
  ''' </summary>
  Friend Overrides Sub PropertyBag_Init()
    m_PropertyBag = New PropertyBag
    AddHandler m_PropertyBag.GetValue, AddressOf PropertyBag_GetValue
    AddHandler m_PropertyBag.SetValue, AddressOf PropertyBag_SetValue
    'define needed properties
    Dim prop As PropertySpec
    Dim cat As String
    Dim values As String

    cat = "1. " & g_Text("propCat_Mandatory")
    prop = New PropertySpec("OutputFile", g_Text("propOutputFile"), _
                    GetType(String), cat, _
                    "The output is stored in this file", "")
    m_PropertyBag.Properties.Add(prop.FileOpenDialog_Setup("Select output file", _
        "Text files (*.txt)|*.txt|Comma separed values (*.csv)|*.csv|All Files (*.*)|*.*"))
    ' Turned off so that a file name that does not exist yet can be chosen.
    prop.m_FileDialog.CheckFileExists = False
    PropertyBag_Init_BASE(cat)

    cat = "2. " & g_Text("propCat_Optional")
    prop = New PropertySpec("OutputFieldnames", "Output Fieldnames", GetType(Boolean), _
                    cat, "Output fieldnames to the first line of the output file", True)
    m_PropertyBag.Properties.Add(prop)
    If m_filetype <> filetype_enum.Html Then
      prop = New PropertySpec("Delimiter", g_Text("propFDelimiter"), GetType(String), _
                       cat, g_Text("propFDelimiterHelp"), "")
      m_PropertyBag.Properties.Add(prop.Combo_Setup( _
                   Split("{TAB};{SPACE};,;{NEWLINE};Or enter own...", ";")))

      prop = New PropertySpec("TextQualifier", g_Text("propFTextQualifier"), _
                       GetType(String), cat, g_Text("propFTextQualifierHelp"), _
                  "")
      m_PropertyBag.Properties.Add(prop.Combo_Setup( _
                Split(""";';{NONE};Or enter own...", ";")))

      prop = New PropertySpec("LineDelimiter", g_Text("propFLineDelimiter"), _
                       GetType(String), cat, g_Text("propFLineDelimiterHelp"), "{NEWLINE}")
      m_PropertyBag.Properties.Add(prop.Combo_Setup( _
                Split("{NEWLINE};{13}{10};{10};{13};{SPACE};{NONE};Or enter own...", ";")))
    End If
    prop = New PropertySpec("DateFormat", g_Text("propDateFormat"), GetType(String), _
                    cat, g_Text("propDateFormatHelp"), "")
    m_PropertyBag.Properties.Add(prop.Combo_Setup( _
                   New String() {"", ("yyyy-dd-mm hh:nn:ss"), ("mm/dd/yyyy"), ("Or enter own...")}))
    prop = New PropertySpec("NumericFormat", g_Text("propNumberFormat"), GetType(String), _
                    cat, g_Text("propNumberFormatHelp"), "")
    m_PropertyBag.Properties.Add(prop.Combo_Setup(New String() {"", ("#,##0.00"), ("Or enter own...")}))

  End Sub

  ''' <summary>
  ''' The base handler runs first and returns True when it owns the tag. Tags not listed here return
  ''' Nothing.
  ''' </summary>
  Private Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
    If PropertyBag_GetValue_BASE(sender, e) Then Exit Sub
    Dim v As Object = Nothing
    With Me
      ' The tag "OutputFieldnames" has to match the PropertySpec tag, not the field's spelling.
      Select Case e.Property.Tag
        Case "OutputFile" : v = .m_OutputFile
        Case "OutputFieldnames" : v = .OutputFieldNames
        Case "Delimiter" : v = .Delimiter_FR
        Case "TextQualifier" : v = .TextQualifier_FR
        Case "LineDelimiter" : v = .LineDelimiter_FR
        Case "DateFormat" : v = .DateFormat
        Case "NumericFormat" : v = .NumericFormat
      End Select
    End With
    e.Value = v
  End Sub
  ''' <summary>
  ''' Each value is assigned through Object, so it is converted late-bound to the field's type.
  ''' </summary>
  Private Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
    If PropertyBag_SetValue_BASE(sender, e) Then Exit Sub
    With Me
      Dim v As Object = e.Value
      Select Case e.Property.Tag
        Case "OutputFile" : .m_OutputFile = v
        Case "OutputFieldnames" : .OutputFieldNames = v
        Case "Delimiter" : .Delimiter_FR = v
        Case "TextQualifier" : .TextQualifier_FR = v
        Case "LineDelimiter" : .LineDelimiter_FR = v
        Case "DateFormat" : .DateFormat = v
        Case "NumericFormat" : .NumericFormat = v
      End Select
    End With
  End Sub
End Class

#End Region
#Region "Html.Files"
<ComVisible(False)> Public Class iwoFileHtml
  Inherits iwoFileDelim
  'output: HTML 
  Public Sub New()
    ' Setting this here means DatabaseOpen emits HTML markup and PropertyBag_Init leaves out the
    ' delimiter options.
    m_filetype = filetype_enum.Html
  End Sub
  Friend Overrides Function StatName() As String
    Return "OH"
  End Function
  Public Overrides Function ToString() As String
    Return "HTML File"
  End Function
  Friend Overrides Sub SetDefaults(ByVal name As String)
    ' For example, name "Orders" gives "Orders_Output.htm".
    m_OutputFile = name + "_Output.htm"
  End Sub
  Friend Overrides Sub Dialog_ViewTable()
    ' The expanded path is made absolute before it is passed to Url_Open.
    Url_Open(System.IO.Path.GetFullPath(Me.OutputFile))
  End Sub
End Class
#End Region
