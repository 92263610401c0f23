' Base for every import input type: it holds the file-reading settings, which are serialized to
' XML and shown in the designer through a PropertyBag. The bag's GetValue and SetValue events are
' routed to the m_ fields, and each set raises PropertyValueChanged. PropertyBag_Specs_Init must
' build the spec table before PropertyBag_AddTag picks specs from it. SourceFileFirst must be read
' before SourceFileNext, SourceFileCount or SourceFileIndex, because it creates the file walker
' they share. Derived types supply the Fields and Markers storage, the design dialog, the import
' class and the Init that creates the bag.
Imports System.ComponentModel

<System.Runtime.InteropServices.ComVisible(False)> _
Partial Public MustInherit Class iwiBase
  Implements IiwDesignItem

#Region "Constructor and Control"

  ''' <summary>
  ''' Year2000Cutoff starts at 30, the same default its property spec shows. Every other setting
  ''' starts as empty or zero.
  ''' </summary>
  Protected Sub New()
    m_YY1900Cutoff = 30
    m_SourceFile = ""
    m_FirstCharOffset = 0
    m_LineLength = 0
    m_CodePage = ""
    m_NewLineDelim_FR = ""
    m_SkipNumLines = 0
    m_IsDirty = False
    m_FieldNameLine = 0
    m_FieldNameChars = iwiBase.FieldNameCharsEnum.KeepSpecialChars
    m_FieldNameCase = iwiBase.FieldNameCaseEnum.KeepCase
  End Sub

  ''' <summary>
  ''' Specs are only stored here, keyed by tag; none of them appear in the grid until
  ''' PropertyBag_AddTag adds them. Calling this again replaces both the spec table and the bag.
  ''' </summary>
  Protected Sub PropertyBag_Specs_Init()
    m_PropertyBag_Specs = New Hashtable
    m_PropertyBag = New PropertyBag
    ' Grid reads and writes reach the m_ fields only through these two handlers.
    AddHandler m_PropertyBag.GetValue, AddressOf PropertyBag_GetValue
    AddHandler m_PropertyBag.SetValue, AddressOf PropertyBag_SetValue
    
    Dim ps As PropertySpec
    
    ps = New PropertySpec("Year2000Cutoff", _
      "Year 2000 Cutoff", GetType(Integer), "Model Properties", _
      "Assigns two digit years to the 20th or 21th century, " + _
      "any two digit year smaller than this number is in the 21th century.", _
      30)
    PropertyBag_Build(ps)

    ps = New PropertySpec("FirstByteOffset", _
      "First Char Offset", GetType(Integer), "Model Properties", _
      "This number of characters is skipped from the start of the file.", _
      0)
    PropertyBag_Build(ps)

    ps = New PropertySpec("SkipNumLines", _
      "Skip Number of Lines", GetType(Integer), "Model Properties", _
      "This number of lines is skipped from the start of file. " + _
      "For example: when set to 1 this skips the field names in the first line.", _
      0)
    PropertyBag_Build(ps)

    ps = New PropertySpec("LineLength", _
      "Line Length", GetType(Integer), "Model Properties", _
      "The number of characters for a fixed line length, " + _
      "set to 0 for variable length (delimited) lines.", _
      0)
    PropertyBag_Build(ps)

    ps = New PropertySpec("CodePage", _
      "Code Page", GetType(String), "Model Properties", _
      "Code page to use. Leave blank to use the system code page.", _
      "")
    ' Combo_Setup returns the spec, so it is assigned back to ps. Each entry starts with its
    ' number, which the CodePage property parses; for example "1252 ANSI - Western European" gives
    ' 1252.
    ps = ps.Combo_Setup("Select from list or enter codepage number", _
      "0 Use System Codepage", _
      "1200 Unicode little-endian, UTF-16LE, USC-2LE", _
      "1201 Unicode big-endian, UTF-16BE, USC-2BE", _
      "437 OEM - United Stated (DOS)", _
      "720 OEM - Arabic", _
      "737 OEM - Greek 437G", _
      "775 OEM - Baltic: Estonian, Latvian, Lithuanian", _
      "850 OEM - European Latin1", _
      "852 OEM - East European Latin2", _
      "855 OEM - Cyrillic", _
      "857 OEM - Turkish", _
      "858 OEM - European Latin1 with euro symbol", _
      "860 OEM - Portugese", _
      "861 OEM - Islandic", _
      "862 OEM - Hebrew", _
      "863 OEM - Canadian French", _
      "864 OEM - Arabic", _
      "865 OEM - Nordic", _
      "866 OEM - Cyrillic Russian", _
      "874 ANSI/OEM - Thai", _
      "932 ANSI/OEM - Japanese Shift JIS", _
      "936 ANSI/OEM - Simplified Chinese GBK", _
      "949 ANSI/OEM - Korean", _
      "950 ANSI/OEM - Traditional Chinese Big5 Taiwan", _
      "1250 ANSI - Eastern European", _
      "1251 ANSI - Cyrillic", _
      "1252 ANSI - Western European", _
      "1253 ANSI - Greek", _
      "1254 ANSI - Turkish", _
      "1255 ANSI - Hebrew", _
      "1256 ANSI - Arabic", _
      "1257 ANSI - Baltic", _
      "1258 ANSI - Vietnamese", _
      "10000 MAC - Roman", _
      "10001 MAC - Japanese", _
      "10004 MAC - Arabic", _
      "10029 MAC - Latin2", _
      "28591 ISO 8859-1 Latin 1", _
      "28592 ISO 8859-2 Central Europe", _
      "28593 ISO 8859-3 Latin 3", _
      "28594 ISO 8859-4 Baltic", _
      "28595 ISO 8859-5 Cyrillic", _
      "28596 ISO 8859-6 Arabic", _
      "28597 ISO 8859-7 Greek", _
      "28598 ISO 8859-8 Hebrew Visual Ordering", _
      "28599 ISO 8859-9 Latin 5", _
      "28605 ISO 8859-15 Latin 9", _
      "38598 ISO 8859-8 Hebrew Logical Ordering", _
      "65000 UTF-7  (UCS Transformation Format 7-bit)", _
      "65001 UTF-8 (UCS Transformation Format 8-bit)")
    PropertyBag_Build(ps)

    ps = New PropertySpec("NewLineDelimiter", _
      "New Line Delimiter", GetType(String), "Model Properties", _
      "The character(s) that delimite lines in the file. " + _
      "Leave blank to accept {13}{10} or {10} as new line delimiter.", _
      "")
    PropertyBag_Build(ps)

  End Sub

  Private Sub PropertyBag_Build(ByRef ps As PropertySpec)
    ' Hashtable.Add throws on a duplicate key, so each tag built above must be unique.
    m_PropertyBag_Specs.Add(ps.Tag, ps)
  End Sub

#End Region

#Region "Properties"
  
  ''' <summary>
  ''' Unlike the public m_ fields, m_SkipNumLines is Friend and is saved to XML only through this
  ''' property.
  ''' </summary>
  <System.Xml.Serialization.XmlElement("SkipNumLines")> _
  Overridable Property SkipNumLines() As Integer
    Get
      Return m_SkipNumLines
    End Get
    Set(ByVal value As Integer)
      m_SkipNumLines = value
    End Set
  End Property

#End Region

#Region "Events"

  Friend Event PropertyValueChanged As IiwDesignItem.PropertyValueChangedEventHandler Implements IiwDesignItem.PropertyValueChanged

#End Region

#Region "IiwDesignItem"

  ''' <summary>
  ''' Created lazily: the derived DesignItem_Init is expected to build m_PropertyBag; if it does
  ''' not, Nothing is returned.
  ''' </summary>
  Friend ReadOnly Property PropertyBag() As PropertyBag Implements IiwDesignItem.PropertyBag
    Get
      If m_PropertyBag Is Nothing Then
        DesignItem_Init()
      End If
      Return m_PropertyBag
    End Get
  End Property

  Friend Function DesignItem_TreeNodeCaption() As String Implements IiwDesignItem.TreeNodeCaption
    Return g_Text("propImportProperties")
  End Function

  Friend Function DesignItem_PropertiesCaption() As String Implements IiwDesignItem.PropertiesCaption
    Return g_Text("propImportProperties")
  End Function

#End Region

#Region "Methods"

  ''' <summary>
  ''' The spec object in the table is shared with the bag. A category set here therefore stays on
  ''' that spec for later lookups of the same tag.
  ''' </summary>
  Friend Sub PropertyBag_AddTag(ByVal tag As String, ByVal category As String)
    Dim ps As PropertySpec

    'Collect property specification information
    ps = CType(m_PropertyBag_Specs(tag), PropertySpec)

    'Set category for this property, if specified
    If category <> "" Then ps.Category = category

    'Add Property spec to PropertyBag
    m_PropertyBag.Properties.Add(ps)

  End Sub

  Friend Overridable Sub PropertyBag_GetValue(ByVal sender As Object, _
    ByVal e As PropertySpecEventArgs)
    ' Tags not listed leave e.Value untouched, so overrides in derived types can handle their own
    ' tags. The "FirstByteOffset" tag maps to m_FirstCharOffset.
    Select Case e.Property.Tag
      Case "Year2000Cutoff"
        e.Value = m_YY1900Cutoff
      Case "FirstByteOffset"
        e.Value = m_FirstCharOffset
      Case "LineLength"
        e.Value = m_LineLength
      Case "CodePage"
        e.Value = m_CodePage
      Case "NewLineDelimiter"
        e.Value = m_NewLineDelim_FR
      Case "SkipNumLines"
        e.Value = m_SkipNumLines
    End Select
  End Sub

  Friend Overridable Sub PropertyBag_SetValue(ByVal sender As Object, _
    ByVal e As PropertySpecEventArgs)
    ' A value that fails to convert to the field's type is skipped and the field keeps its old
    ' value. PropertyValueChanged is still raised, as it is for every set, even one with an
    ' unknown tag.
    On Error Resume Next

    Select Case e.Property.Tag
      Case "Year2000Cutoff"
        m_YY1900Cutoff = e.Value

      Case "FirstByteOffset"
        m_FirstCharOffset = e.Value

      Case "LineLength"
        m_LineLength = e.Value

      Case "CodePage"
        m_CodePage = e.Value

      Case "NewLineDelimiter"
        m_NewLineDelim_FR = e.Value

      Case "SkipNumLines"
        m_SkipNumLines = e.Value
    End Select

    RaiseEvent PropertyValueChanged(Me)  'Message to container
  End Sub

  'Return true when there is a change that is not saved yet.
  Friend Property IsDirty() As Boolean
    Get
      Return (m_IsDirty)
    End Get
    Set(ByVal value As Boolean)
      If value = True Then
        m_IsDirty = True
      Else
        m_IsDirty = False
      End If
    End Set
  End Property

  ''' <summary>
  ''' Takes the text before the first space as the number, for example "65001 UTF-8 (...)" gives
  ''' 65001. A blank or non-numeric value fails the conversion and gives 0, which the list labels as
  ''' the system code page.
  ''' </summary>
  Friend ReadOnly Property CodePage() As Integer
    Get
      Dim codepageNum As Integer = 0
      Try
        codepageNum = CType(Split(m_CodePage, " ", 2)(0), Integer)
      Catch ex As Exception

      End Try
      Return codepageNum
    End Get
  End Property

  Friend ReadOnly Property SourceFile_exp() As String
    Get
      ' The environment expansion is redone on every read; the result is not cached.
      Return IW_ExpandEnviron(m_SourceFile)
    End Get
  End Property

  ''' <summary>
  ''' Returns Prefix plus one more than the largest numeric suffix among fields that start with
  ''' Prefix. For example, Field1, Field7 and FieldX give Field8, since Val("X") is 0. With no match
  ''' the result is Field1.
  ''' </summary>
  Friend Function NextFieldName(Optional ByVal Prefix As String = "Field") As String
    Dim max As Integer = 0
    Dim no As Integer
    On Error Resume Next
    For Each fld As iwiBase_Field In Fields
      If Left(fld.Name, Len(Prefix)) = Prefix Then
        ' no is reset so that a suffix failing conversion counts as 0 rather than keeping the
        ' previous field's number.
        no = 0
        no = Val(Mid(fld.Name, Len(Prefix) + 1))
        If max < no Then max = no
      End If
    Next
    Return Prefix & CStr(max + 1)
  End Function

  ''' <summary>
  ''' Returns the first marker with the field's m_MarkerNo, or Nothing when there is no match or no
  ''' Markers list.
  ''' </summary>
  Friend Function Marker_FindForField(ByVal fld As iwiBase_Field) As iwiBase_Marker
    Dim mkr As iwiBase_Marker
    If (Markers IsNot Nothing) Then
      For Each mkr In Markers
        If mkr.m_MarkerNo = fld.m_MarkerNo Then Return mkr
      Next
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' Largest m_ColumnNumber among the fields; 0 when there are no fields or every column number is
  ''' 0 or less.
  ''' </summary>
  Friend Function ModelFieldNoMax() As Integer
    Dim mdlFldNoMax As Integer = 0
    If Fields IsNot Nothing Then
      For Each fld As iwiBase_Field In Fields
        If mdlFldNoMax < fld.m_ColumnNumber Then mdlFldNoMax = fld.m_ColumnNumber
      Next
    End If
    Return mdlFldNoMax
  End Function

  ''' <summary>
  ''' Returns the most negative m_Line as a positive count. For example, lines -2, 0 and 3 give 2;
  ''' if no line is negative the result is 0.
  ''' </summary>
  Friend Function MostNegLineOffset() As Integer
    Dim LineOffsetMostNeg As Integer = 0
    If Fields IsNot Nothing Then
      For Each fld As iwiBase_Field In Fields
        If LineOffsetMostNeg > fld.m_Line Then LineOffsetMostNeg = fld.m_Line
      Next
    End If
    Return -LineOffsetMostNeg
  End Function

#Region "Multiple source files"

  ''' <summary>
  ''' Each read makes a new walker and restarts listing from the expanded SourceFile.
  ''' </summary>
  Friend ReadOnly Property SourceFileFirst() As String
    Get
      m_MultiDir = New clsMultiDir
      Return m_MultiDir.MultiDir(SourceFile_exp)
    End Get
  End Property

  Friend ReadOnly Property SourceFileNext() As String
    Get
      ' MultiDir("") continues the list from the walker made by SourceFileFirst and returns ""
      ' once it is exhausted; the loop below ends on that "".
      Return m_MultiDir.MultiDir("")
    End Get
  End Property

  Friend ReadOnly Property SourceFileCount() As Integer
    Get
      Return m_MultiDir.FileCount
    End Get
  End Property

  Friend ReadOnly Property SourceFileIndex() As Integer
    Get
      Return m_MultiDir.FileIndex
    End Get
  End Property

  ''' <summary>
  ''' Returns the first listed file that opens for shared binary read, or "" if none opens. As a
  ''' side effect it resets m_MultiDir to the start of the list.
  ''' </summary>
  Friend ReadOnly Property SourceFileFirstCanOpen() As String
    Get
      Dim Fnum As Integer = FreeFile()
      Dim Filecheck As String
      On Error Resume Next

      Dim MD As New clsMultiDir
      ' MD is advanced once here, so its next call yields the second file, following the first one
      ' taken from SourceFileFirst.
      Filecheck = MD.MultiDir(SourceFile_exp)

      Filecheck = SourceFileFirst  'set multidir to beginning of list
      Do While Filecheck <> ""
        Err.Clear()
        FileOpen(Fnum, Filecheck, OpenMode.Binary, OpenAccess.Read, _
                   OpenShare.Shared)
        ' The open is only a test; the file is closed after the loop whether or not a file opened.
        If Err.Number = 0 Then Exit Do

        FileClose(Fnum)
        Filecheck = MD.MultiDir("")  'get next file
      Loop
      FileClose(Fnum)
      Return Filecheck
    End Get
  End Property

  Friend Function SourceFileFirstCanOpen_OrDialog() As String

    Dim FileToOpen As String = SourceFileFirstCanOpen
    If FileToOpen <> "" Then Return FileToOpen

    ' From here on, Nothing rather than "" means no file: it is returned when the user declines or
    ' cancels.
    FileToOpen = Nothing

    If MsgBoxResult.Yes = MsgBox("No source file found, do you want to select a source file?", _
              MsgBoxStyle.YesNo, g_SoftwareName) Then

      Dim Dialog1 As System.Windows.Forms.OpenFileDialog
      Dialog1 = New System.Windows.Forms.OpenFileDialog()

      With Dialog1
        .Title = "Select source file"
        .Filter = "All Files (*.*)|*.*|Text Files (*.txt)|*.txt"
        .FileName = ""
        .Multiselect = True
        ' Several files may be selected, but only .FileName, the first selection, is returned.
        If .ShowDialog() = Windows.Forms.DialogResult.OK Then FileToOpen = .FileName
      End With

      Dialog1.Dispose()

    End If

    Return FileToOpen

  End Function

#End Region

#Region "Field name convert"

  ''' <summary>
  ''' Behaviour depends on m_FieldNameChars. Characters that are not letters or digits (Unicode
  ''' letters count as letters) are kept, removed, or replaced by an underscore or a space.
  ''' </summary>
  Friend Function FieldNameCharsConvert(ByVal s As String) As String
    Dim i As Integer
    If s Is Nothing Then Return ""
    Select Case m_FieldNameChars
      Case iwiBase.FieldNameCharsEnum.KeepSpecialChars
      Case iwiBase.FieldNameCharsEnum.RemoveSpecialChars
        ' The walk goes from the end so that removing a character does not shift the characters
        ' still to visit.
        For i = s.Length - 1 To 0 Step -1
          If Char.IsLetterOrDigit(s.Chars(i)) = False Then
            s = s.Substring(0, i) & s.Substring(i + 1)
          End If
        Next
      Case iwiBase.FieldNameCharsEnum.ReplaceWithUnderscore, _
           iwiBase.FieldNameCharsEnum.ReplaceWithSpace
        ' A space is itself a special character, so a run collapses to one space. For example,
        ' "Net.Price ($)" becomes "Net Price  " after the loop, "Net Price" after Trim, and
        ' "Net_Price" in underscore mode.
        For i = s.Length - 1 To 0 Step -1
          If Char.IsLetterOrDigit(s.Chars(i)) = False Then
            'delete if next char is also a (undesired) special char
            If i < (s.Length - 1) AndAlso _
                  s.Chars(i + 1) = " " Then
              s = s.Substring(0, i) & s.Substring(i + 1)
            Else
              s = s.Substring(0, i) & " " & s.Substring(i + 1)
            End If
          End If
        Next
        s = Trim(s)
        If m_FieldNameChars = iwiBase.FieldNameCharsEnum.ReplaceWithUnderscore Then
          s = s.Replace(" ", "_")
        End If
    End Select

    Return s
  End Function

  ''' <summary>
  ''' ProperCase uses StrConv, which capitalises the first letter of each word and lowercases the
  ''' rest.
  ''' </summary>
  Friend Function FieldNameCaseConvert(ByVal s As String) As String
    If s Is Nothing Then Return ""
    Select Case m_FieldNameCase
      Case iwiBase.FieldNameCaseEnum.KeepCase
      Case iwiBase.FieldNameCaseEnum.LowerCase
        s = s.ToLower
      Case iwiBase.FieldNameCaseEnum.UpperCase
        s = s.ToUpper
      Case iwiBase.FieldNameCaseEnum.ProperCase
        s = StrConv(s, VbStrConv.ProperCase)
    End Select
    Return s
  End Function

#End Region

#End Region

#Region "Model settings and members the input types override"

  Public Enum FieldNameCharsEnum
    KeepSpecialChars
    RemoveSpecialChars
    ReplaceWithUnderscore
    ReplaceWithSpace
  End Enum

  Public Enum FieldNameCaseEnum
    KeepCase
    LowerCase
    UpperCase
    ProperCase
  End Enum

  ''' <summary>
  ''' Public fields with these element names are written to the model XML. The element name
  ''' FirstCharOffset differs from the grid tag FirstByteOffset.
  ''' </summary>
  <System.Xml.Serialization.XmlElement("SourceFile")> Public m_SourceFile As String
  <System.Xml.Serialization.XmlElement("Year2000Cutoff")> Public m_YY1900Cutoff As Integer
  <System.Xml.Serialization.XmlElement("FirstCharOffset")> Public m_FirstCharOffset As Integer
  <System.Xml.Serialization.XmlElement("LineLength")> Public m_LineLength As Integer
  <System.Xml.Serialization.XmlElement("CodePage")> Public m_CodePage As String
  <System.Xml.Serialization.XmlElement("NewLineDelimiter")> Public m_NewLineDelim_FR As String
  ''' <summary>
  ''' These Friend fields are not written to XML by XmlSerializer; only the SkipNumLines property
  ''' saves m_SkipNumLines.
  ''' </summary>
  Friend m_SkipNumLines As Integer
  Friend m_IsDirty As Boolean
  Friend m_FieldNameLine As Integer
  Friend m_FieldNameChars As FieldNameCharsEnum
  Friend m_FieldNameCase As FieldNameCaseEnum
  Friend m_PropertyBag_Specs As Hashtable
  Friend m_PropertyBag As PropertyBag
  Friend m_MultiDir As clsMultiDir

  ''' <summary>
  ''' Fields and markers are saved through these, so the model file holds each item with its own
  ''' type. A loaded list goes through Field_Add and Marker_Add, which store it in the typed array.
  ''' </summary>
  <System.Xml.Serialization.XmlArray("Fields"), System.Xml.Serialization.XmlArrayItem("Field")> _
  Public Property Fields_io() As iwiBase_Field()
    Get
      Return Fields
    End Get
    Set(ByVal value As iwiBase_Field())
      ' Clearing first makes an assignment replace the list rather than append to it. A Nothing
      ' array leaves the list empty.
      Fields = Nothing
      If value Is Nothing Then Exit Property
      For Each fld As iwiBase_Field In value
        Field_Add(fld)
      Next
    End Set
  End Property

  <System.Xml.Serialization.XmlArray("Markers"), System.Xml.Serialization.XmlArrayItem("Marker")> _
  Public Property Markers_io() As iwiBase_Marker()
    Get
      Return Markers
    End Get
    Set(ByVal value As iwiBase_Marker())
      Markers = Nothing
      If value Is Nothing Then Exit Property
      For Each mrk As iwiBase_Marker In value
        Marker_Add(mrk)
      Next
    End Set
  End Property

  ''' <summary>
  ''' DesignItem_Init is relied on by the PropertyBag getter to create the bag.
  ''' </summary>
  Friend MustOverride Function DesignItem_Init() As Boolean Implements IiwDesignItem.Init
  ''' <summary>
  ''' Short code of the input type, used for the usage counters and error reports.
  ''' </summary>
  Friend MustOverride Function StatName() As String
  Friend MustOverride Function CreateImportClass() As iwiBase_Import
  Friend MustOverride Property Fields() As iwiBase_Field()
  Friend MustOverride Sub Field_Delete(ByRef fld As iwiBase_Field)
  Friend MustOverride Function Field_Add(ByRef fld As iwiBase_Field) As iwiBase_Field
  Friend MustOverride Sub ShowDesignDialog(ByVal impwiz As ImportWizardSDK)
  Friend MustOverride Property Markers() As iwiBase_Marker()
  Friend MustOverride Sub Marker_Delete(ByRef arri As iwiBase_Marker)
  Friend MustOverride Function Marker_Add(ByRef arri As iwiBase_Marker) As Integer

  ''' <summary>
  ''' A VB event can be raised only in the class that declares it, so derived types and containers
  ''' raise PropertyValueChanged through this method, with their own sender.
  ''' </summary>
  Friend Sub RaiseEventPropertyValueChanged(ByVal sender As IiwDesignItem) Implements IiwDesignItem.RaiseEventPropertyValueChanged
    RaiseEvent PropertyValueChanged(sender)
  End Sub

#End Region

End Class
