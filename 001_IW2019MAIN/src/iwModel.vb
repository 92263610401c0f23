Imports System.Xml.Serialization
Imports System.IO

''' <summary>
''' An import model (.iwm file): the input with its fields and markers, the output with its
''' settings, the log file, the filter, the passwords and the automation actions. The file is this
''' object written by XmlSerializer; the XmlElement names of the input and output classes are its
''' format, and each input and output is stored with its own type.
''' </summary>
<XmlRoot("ImportModel")> _
<XmlInclude(GetType(iwiDelim)), XmlInclude(GetType(iwiFixed)), XmlInclude(GetType(iwiExcel)), XmlInclude(GetType(iwiHtml)), _
 XmlInclude(GetType(iwiXml)), XmlInclude(GetType(iwiWhole))> _
<XmlInclude(GetType(iwoExcel2007)), XmlInclude(GetType(iwoAccess)), XmlInclude(GetType(iwoFileDelim)), XmlInclude(GetType(iwoFileHtml)), _
 XmlInclude(GetType(iwoFileSql)), XmlInclude(GetType(iwoFileXml)), XmlInclude(GetType(iwoFileDbase)), XmlInclude(GetType(iwoDbOdbc)), _
 XmlInclude(GetType(iwoDbSql)), XmlInclude(GetType(iwoDbOracle)), XmlInclude(GetType(iwoDbMysql)), XmlInclude(GetType(iwoDbPostgres)), _
 XmlInclude(GetType(iwoExcel))> _
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class iwModel

  ''' <summary>
  ''' The value is the index of the action in the automation dialog's lists.
  ''' </summary>
  Public Enum OnImportAction_Enum
    None = 0
    MoveFile = 1
    DeleteFile = 2
    Execute = 3
  End Enum

  ''' <summary>
  ''' Where the model was loaded from or saved to; not stored in the file.
  ''' </summary>
  <XmlIgnore()> Public ModelFile As String = ""

  <XmlElement("Description")> Public ModelDescription As String = ""
  <XmlElement("LogFile")> Public m_LogFile As String = ""
  <XmlElement("Filter")> Public m_Where As String = ""
  <XmlElement("PasswordOpen")> Public m_PasswordOpen As String = ""
  <XmlElement("PasswordModify")> Public m_PasswordModify As String = ""
  <XmlElement("IgnoreConvWarnings")> Public m_IgnoreConvWarnings As Boolean = False

  <XmlElement("OnImportFileOk")> Public m_OnImportFileOk As OnImportAction_Enum = OnImportAction_Enum.None
  <XmlElement("OnImportFileOkArg")> Public m_OnImportFileOkArg As String = ""
  <XmlElement("OnImportFileWarning")> Public m_OnImportFileWarning As OnImportAction_Enum = OnImportAction_Enum.None
  <XmlElement("OnImportFileWarningArg")> Public m_OnImportFileWarningArg As String = ""
  <XmlElement("OnImportOkExecute")> Public m_OnImportOkExecute As String = ""
  <XmlElement("OnImportWarningExecute")> Public m_OnImportWarningExecute As String = ""
  <XmlElement("OnImportFailExecute")> Public m_OnImportFailExecute As String = ""

  <XmlElement("Input")> Public Property Input() As iwiBase
  <XmlElement("Output")> Public Property Output() As iwoBase

  ''' <summary>
  ''' The log file with environment strings expanded; a name without a folder is taken in the model
  ''' file's folder.
  ''' </summary>
  Friend ReadOnly Property LogFile_exp() As String
    Get
      Dim fn As String = IW_ExpandEnviron(m_LogFile)
      If fn <> "" AndAlso Not Path.IsPathRooted(fn) AndAlso InStr(fn, ":") = 0 AndAlso ModelFile <> "" Then
        fn = Path.Combine(FilePathOnly(ModelFile), fn)
      End If
      Return fn
    End Get
  End Property

#Region "Typed outputs"
  ' Each gives the output when it is of that type, else Nothing.
  Friend ReadOnly Property OutputAccess() As iwoAccess
    Get
      Return TryCast(Output, iwoAccess)
    End Get
  End Property
  Friend ReadOnly Property OutputExcel() As iwoExcel
    Get
      Return TryCast(Output, iwoExcel)
    End Get
  End Property
  Friend ReadOnly Property OutputFileDelim() As iwoFileDelim
    Get
      Return TryCast(Output, iwoFileDelim)
    End Get
  End Property
  Friend ReadOnly Property OutputFileHtml() As iwoFileHtml
    Get
      Return TryCast(Output, iwoFileHtml)
    End Get
  End Property
  Friend ReadOnly Property OutputFileSql() As iwoFileSql
    Get
      Return TryCast(Output, iwoFileSql)
    End Get
  End Property
  Friend ReadOnly Property OutputFileXml() As iwoFileXml
    Get
      Return TryCast(Output, iwoFileXml)
    End Get
  End Property
  Friend ReadOnly Property OutputMysql() As iwoDbMysql
    Get
      Return TryCast(Output, iwoDbMysql)
    End Get
  End Property
  Friend ReadOnly Property OutputOracle() As iwoDbOracle
    Get
      Return TryCast(Output, iwoDbOracle)
    End Get
  End Property
  Friend ReadOnly Property OutputSql() As iwoDbSql
    Get
      Return TryCast(Output, iwoDbSql)
    End Get
  End Property
#End Region

#Region "File"
  ''' <summary>
  ''' Reads a model file. A model with an open password asks for it; a wrong password, or none when
  ''' quiet, gives Nothing. Errors reading the file are thrown to the caller.
  ''' </summary>
  Friend Shared Function ModelOpen(ByVal fn As String) As iwModel
    Dim model As iwModel, password As String = ""
    Using fs As New FileStream(fn, FileMode.Open, FileAccess.Read, FileShare.Read)
      model = CType(New XmlSerializer(GetType(iwModel)).Deserialize(fs), iwModel)
    End Using
    If model.m_PasswordOpen <> "" Then
      If Not IW_Quiet Then password = InputBox(g_Text("frmPwdChk_Label"), g_Text("frmPwdChk_Caption"))
      If password <> model.m_PasswordOpen Then
        If Not IW_Quiet Then g_MsgBx(g_Text("frmPwdChk_ErrPwd"), MsgBoxStyle.OkOnly)
        Return Nothing
      End If
    End If
    model.ModelFile = fn
    Return model
  End Function

  ''' <summary>
  ''' Writes the model to fn; False when it could not be written (Err holds the reason).
  ''' </summary>
  Friend Function ModelSave(ByVal fn As String) As Boolean
    Try
      ' Line breaks are written as character references, so multi-line markers and formulas keep
      ' their CR LF when read back.
      Using w As Xml.XmlWriter = Xml.XmlWriter.Create(fn, New Xml.XmlWriterSettings With {.Indent = True, .NewLineHandling = Xml.NewLineHandling.Entitize})
        Call New XmlSerializer(GetType(iwModel)).Serialize(w, Me)
      End Using
      ModelFile = fn
      Return True
    Catch ex As Exception
      Err.Description = ex.Message
      Return False
    End Try
  End Function
#End Region

  ''' <summary>
  ''' One line for the main window listing the automation actions set, or the "no automation" text.
  ''' </summary>
  Friend Function OnImportToString() As String
    Dim acts() As String = {"", "Move file to", "Delete file", "Execute commandline"}
    Dim s As New List(Of String)
    If m_OnImportFileOk <> OnImportAction_Enum.None Then s.Add(g_Text("frmAutomation_Label1") & ": " & Trim(acts(m_OnImportFileOk) & " " & m_OnImportFileOkArg))
    If m_OnImportFileWarning <> OnImportAction_Enum.None Then s.Add(g_Text("frmAutomation_Label2") & ": " & Trim(acts(m_OnImportFileWarning) & " " & m_OnImportFileWarningArg))
    If m_OnImportFailExecute <> "" Then s.Add(g_Text("frmAutomation_Label3") & ": " & m_OnImportFailExecute)
    If m_OnImportOkExecute <> "" Then s.Add(g_Text("frmAutomation_Label4") & ": " & m_OnImportOkExecute)
    If m_OnImportWarningExecute <> "" Then s.Add(g_Text("frmAutomation_Label5") & ": " & m_OnImportWarningExecute)
    If s.Count = 0 Then Return g_Text("iwModel_OnImportNone")
    Return Join(s.ToArray(), "; ")
  End Function

End Class
