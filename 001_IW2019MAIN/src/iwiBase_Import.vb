' Runs a row-by-row data import for subclasses that supply the source-specific open, fetch and
' close steps. importInit resets the counters, opens the message log, builds one shared output
' data object per distinct field name, compiles field formulas and an optional filter into named
' functions, prepares regular expressions, and then calls ImportInit_Local. Callers then loop on
' ImportFetchRow, which saves and clears field values and asks ImportFetchRow_Local for the next
' row. Subclasses use ImportFetchRow_NextFile to walk the source file list, and
' ImportFetchRow_FieldConvert_BASE and ImportFetchRow_Append_BASE to convert values, apply the
' filter and count records. When no row comes back, the completion action for the logged severity
' runs and ImportClose ends the run and closes the log.
Imports System.IO
Imports System.Threading
Imports System.Data.Common

Friend MustInherit Class iwiBase_Import

#Region "Variables"
  Private m_CrackBlocker As Boolean = False

  ''' <summary>
  ''' Set by importInit and read by nearly every method afterwards, including the compiled formula
  ''' and filter calls.
  ''' </summary>
  Friend m_model As iwModel

  ''' <summary>
  ''' True only between a successful ImportInit_Local and ImportClose; ImportFetchRow returns False
  ''' at once while it is False.
  ''' </summary>
  Protected m_ImportRunning As Boolean = False
  Friend m_ImportQuiet As Boolean = False

  ''' <summary>
  ''' AllDataFields holds one object per distinct input field name and DataFields only the
  ''' non-skipped ones; both arrays hold the same objects, so a value written through one is seen
  ''' through the other.
  ''' </summary>
  Friend AllDataFields() As iwoBase_Field
  Friend DataFields() As iwoBase_Field

  Private m_PreviewMode As Boolean = False

  ''' <summary>
  ''' Log_Message stops adding table rows at this count; the row that reaches it is replaced by a
  ''' notice that more messages exist.
  ''' </summary>
  Private Const MAX_MESSAGES As Integer = 1000
  Friend m_Messages As DataTable
  Friend m_ErrorCount As Integer
  ''' <summary>
  ''' 0 = nothing logged, 1 = at least one warning, 2 = at least one error; Log_Message only raises
  ''' it, and ImportFetchRow uses it to pick the completion action.
  ''' </summary>
  Friend m_ErrorCode As Integer

  ''' <summary>
  ''' Object built by the compiler that holds the formula functions and the filter; it stays Nothing
  ''' when compiling still fails after the retries in importInit.
  ''' </summary>
  Protected m_Compile_Instance As Object

  Private m_FilterUsed As Boolean
  ''' <summary>
  ''' RecordNo and TotalRecordNo count only records that passed the filter, while RecordID and
  ''' TotalRecordID count every appended record; the per-file values are reset in
  ''' ImportFetchRow_NextFile, the totals only in importInit.
  ''' </summary>
  Protected impvar_RecordNo As Integer 'count for the current file only
  Protected impvar_RecordID As Integer 'can be reset by user
  Protected impvar_TotalRecordNo As Integer 'count of total imported records
  Friend impvar_TotalRecordID As Integer 'can be reset by user
  Protected impvar_File As String
  Protected impvar_FileName As String
  Protected impvar_FilePath As String
  Friend impvar_FileFull As String
  Protected impvar_FileDateTime As Object
  Protected impvar_Line As Integer
  Friend impvar_SourceFileCount As Integer
  Friend impvar_SourceFileIndex As Integer

  ''' <summary>
  ''' i_FormulaUsed is also set when only a filter exists, so that the compile step still runs.
  ''' </summary>
  Protected i_FormulaUsed As Boolean
  Protected i_RegexpUsed As Boolean

#End Region

#Region "Implementation"

  ''' <summary>
  ''' ImportInit_Local opens the source and its result becomes m_ImportRunning; ImportFetchRow_Local
  ''' loads the next row into the fields and returns False at the end or on failure;
  ''' ImportClose_Local releases the source.
  ''' </summary>
  Protected MustOverride Function ImportInit_Local() As Boolean
  Protected MustOverride Function ImportFetchRow_Local() As Boolean
  Protected MustOverride Sub ImportClose_Local()
  Friend MustOverride Function ImportProgress_FilePercent() As Single

#End Region

#Region "Constructor"

  Protected Sub New()
  End Sub

#End Region

#Region "Methods"

  Friend ReadOnly Property IsImportRunning() As Boolean
    Get
      Return m_ImportRunning
    End Get
  End Property

  ''' <summary>
  ''' Reports an exception that is not a thread abort, outside preview and unless the global inhibit
  ''' flag is set. It builds a semicolon-separated summary of the location code (1 from
  ''' ImportFetchRow, 2 from importInit), the input and output stat names, a marker for which add-in
  ''' host object is set, the input field count and the exception text. On Error Resume Next skips
  ''' any step that fails.
  ''' </summary>
  Private Sub UnhandledException(loc As Integer, ex As Exception)
    On Error Resume Next
    If Not TypeOf ex Is ThreadAbortException And Not m_PreviewMode And Not g_InhibitVercheckAndUsage Then
      Log_Message(g_Text("errUnhandled") & " " & ex.ToString)
      Dim const1 As String
      const1 = "L" & loc & ";"
      const1 &= m_model.Input.StatName & ";"
      const1 &= m_model.Output.StatName & ";"
      If Not (g_AddinAppAccess Is Nothing) Then const1 &= "PA;" Else If Not (g_AddinAppExcel Is Nothing) Then const1 &= "PX;" Else const1 &= "PE;"
      If m_model.Input.Fields IsNot Nothing Then const1 &= "F" & m_model.Input.Fields.Length & ";"
      const1 &= ex.ToString
      ' Only when the AutoError preference is on is the summary URL-encoded, joined with
      ' GetIdHttp's value and handed to Url_Open.
      If SW_PrefBool("AutoError") Then
        Dim url As String
        url = "http://lorsanex.com/com/?a=imperr&p=IW14.1.0&b=" & Url_Encode(const1) & "&r=" & GetIdHttp()
        Url_Open(url)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Returns True only when ImportInit_Local succeeds. A run still in progress is closed first, so
  ''' the same instance can be initialised again.
  ''' </summary>
  Friend Function importInit(model As iwModel, PreviewMode As Boolean) As Boolean

    Try

      m_PreviewMode = PreviewMode

      'mini crack test, obfuscation specifically designet for this code
      If LIC_Reg <> 0 Then
        Dim ss As String = ""
        Dim c As String
        For i = 1 To Len(LIC_RegStr)
          c = Mid(LIC_RegStr, i, 1)
          If (c >= "A" And c <= "Z") Or (c >= "a" And c <= "z") Or (c >= "0" And c <= "9") Then ss &= c
        Next
        If ss Is Nothing OrElse ss.Length < 25 OrElse ss.Substring(4, 2) <> ss.Substring(18, 2) Then
          Randomize()
          m_CrackBlocker = True
        End If
      End If

      ' Closing the previous run here also writes its end line and closes its log file before
      ' Log_Open starts a new message table.
      If m_ImportRunning Then
        ImportClose()
      End If
      m_ImportRunning = False

      m_ErrorCount = 0
      m_ErrorCode = 0

      m_model = model
      Log_Message("reset") 'will reset the timer
      Log_Open(m_model.LogFile_exp) 'will create and initialize m_Messages 

      If m_model Is Nothing Then
        Log_Message("E199: no model defined")
        Return False
      End If

      If m_model.Input Is Nothing Then
        Log_Message("E199: no input defined")
        Return False
      End If

      If m_model.Input.Fields Is Nothing Then
        Log_Message("E199: no fields defined")
        Return False
      End If

      ' Besides the DLL lookup, FileFull later resolves relative source file names against this
      ' current directory.
      ChPath(FilePathOnly(m_model.ModelFile)) 'make sure we can find the DLLs

      'init field and variable objects for each record
      '===DataTable===========================================================================

      'convert all the input parameters from friendly (Windows) to unfriendly (Engine)
      For Each f_ In m_model.Input.Fields
        ' Delimiter and text qualifier are converted once here, so that imp_ConvDelim can use the
        ' i_ values for every row without converting again.
        f_.i_Delimiter = basTools.unfriendly_Delim(f_.m_Delimiter_FR)
        f_.i_DelimTextQual = basTools.unfriendly_Delim(f_.m_DelimTextQual_FR)
      Next

      ' Totals are reset only here; the per-file counters and file values are set again each time
      ' ImportFetchRow_NextFile opens a file.
      impvar_TotalRecordNo = 0
      impvar_TotalRecordID = 0
      impvar_RecordNo = 0
      impvar_RecordID = 0

      impvar_File = ""
      impvar_FileName = ""
      impvar_FilePath = ""
      impvar_FileDateTime = Nothing

      impvar_Line = 0

      For Each f_ In m_model.Input.Fields
        ' Fields that share a Name are linked to one data object, so only the first of them
        ' creates an entry.
        ImportInit_AddField(f_)
      Next

      'init the compiler - transfer script and ask the compiler to create a class and function database
      Dim compiler = New iwCompiler
      ' Numbering keeps generated names unique even when ScriptFieldName repeats: the second
      ' formula field named Price becomes "f2_Price".
      Dim FunctionCount As Integer = 0

      'init attributes and call variable handling in case we need to
      i_FormulaUsed = False

      'filter
      m_FilterUsed = False
      ' A non-empty filter alone is enough to run the compile block below.
      If Len(m_model.m_Where) > 0 Then
        i_FormulaUsed = True 'also set this if only a filter is defined
        m_FilterUsed = True
      End If

      For Each f_ In m_model.Input.Fields
        f_.i_FormulaUsed = False

        If Len(f_.m_Formula) > 0 Then
          ' A formula that starts with "/" and contains a second "/" is treated as a regular
          ' expression for RegexFromFormula below and is not compiled, e.g. "/(\d+)/"; any other
          ' formula text becomes a function.
          If Not (Left(f_.m_Formula, 1) = "/" And InStr(2, f_.m_Formula, "/") > 0) Then

            f_.i_FormulaUsed = True 'also set this if only filter is defined
            i_FormulaUsed = True

            FunctionCount += 1
            f_.i_FormulaFunctionName = "f" & FunctionCount & "_" & f_.ScriptFieldName

            ' Each formula becomes a parameterless function returning Object; the field is passed
            ' as the tag so that a compile error can be traced back to it.
            compiler.AddFunction("Public Function " & f_.i_FormulaFunctionName & "() as Object" & vbCrLf &
                                      "    Return " & f_.m_Formula & " '//Formula of Field " & f_.Name & " '" & f_.m_Formula & "'" & vbCrLf &
                                      "End Function" & vbCrLf, f_)
          End If
        End If
      Next

      If i_FormulaUsed Then 'we need to compile the functions
        If m_model.m_Where <> "" Then
          ' The filter is compiled under the fixed name "_f__Filter", which
          ' ImportFetchRow_Append_BASE calls, with the model as its tag.
          compiler.AddFunction("Public Function _f__Filter() as Boolean" & vbCrLf &
                                       "    Return " & m_model.m_Where & " '//Filter Expression '" & m_model.m_Where & "'" & vbCrLf &
                                       "End Function" & vbCrLf, m_model)
        End If
        ' On a failed compile, each function that reports an error has its source cleared and its
        ' field formula or the filter switched off, and the rest is compiled again; this repeats
        ' at most 10 times.
        Dim k As Integer = 0
        Do
          m_Compile_Instance = compiler.Compile(AllDataFields)
          k += 1
          If m_Compile_Instance Is Nothing Then
            For Each fid In compiler.m_funcsource
              If Not fid.errmsg Is Nothing Then
                fid.source = Nothing
                ' The tag tells a field formula apart from the filter, so the right flag is
                ' cleared and the matching warning is logged.
                If TypeOf fid.tag Is iwiBase_Field Then
                  CType(fid.tag, iwiBase_Field).i_FormulaUsed = False
                  Log_Message(g_Text("warnCompileFormula") & " " & fid.errmsg)
                ElseIf TypeOf fid.tag Is iwModel Then
                  m_FilterUsed = False
                  Log_Message(g_Text("warnCompileFilter") & " " & fid.errmsg)
                Else
                  Log_Message(g_Text("warnCompileFormula") & " " & fid.errmsg)
                End If
              End If
            Next
          End If
        Loop Until m_Compile_Instance IsNot Nothing Or k >= 10
        If m_Compile_Instance Is Nothing Then
          Log_Message(g_Text("warnCompilerInit"))
        End If

      End If

      ' RegexFromFormula is tried on every field's formula; a non-Nothing result marks the field,
      ' and the index it returns is kept in i_RegExpField for RegexSubstring. An exception only
      ' logs a warning for that field, and the loop goes on.
      i_RegexpUsed = False
      For Each f_ In m_model.Input.Fields
        Try
          Dim i_IndexField As Integer
          f_.i_RegExpUsed = False
          f_.i_RegExp = basTools.RegexFromFormula(f_.m_Formula, i_IndexField, True)
          If f_.i_RegExp IsNot Nothing Then
            i_RegexpUsed = True
            f_.i_RegExpUsed = True
            f_.i_RegExpField = i_IndexField
          End If
        Catch ex As Exception
          Log_Message(g_Text("warnRegex", f_.m_Formula, f_.Name) & " " & ex.Message)
        End Try
      Next

      'initialize the import file and prepare the data table
      '===Athentication and Initialize====================================================================

      m_ImportRunning = ImportInit_Local()
      ' The stopwatch starts once setup is done; ImportClose divides the record total by
      ' StopWatch_Stop to report records per second.
      StopWatch_Start()

    Catch ex As Exception
      ' m_ImportRunning is only set after ImportInit_Local returns, so an exception earlier in
      ' initialisation is only logged and the function returns False.
      If m_ImportRunning Then
        UnhandledException(2, ex)
      Else
        Log_Message(g_Text("errUnhandled") & " " & ex.ToString)
      End If
    End Try

    Return m_ImportRunning

  End Function
  ''' <summary>
  ''' The first field with a given Name creates the data object and later ones only link to it, e.g.
  ''' two input fields named "Date" write into one value, and the later conversion overwrites the
  ''' earlier. Both arrays grow by one slot per new name, and skipped fields go only into
  ''' AllDataFields.
  ''' </summary>
  Private Sub ImportInit_AddField(ByRef fld As iwiBase_Field)
    On Error Resume Next

    Dim oo As iwoBase_Field
    If AllDataFields IsNot Nothing Then
      For Each odf In AllDataFields
        If odf.Name = fld.Name Then fld.DataField = odf : Exit Sub 'already added, do not add again
      Next
    End If
    oo = New iwoBase_Field
    oo.Name = fld.Name
    oo.Skip = fld.m_Skip
    ' -1 marks the column as not yet assigned.
    oo.TblColumn = -1 'to be determined by dbcost engine
    oo.TblType = fld.TblType
    oo.UpdateKey = fld.m_UpdateKey
    oo.i_RepeatNoImport = fld.m_RepeatNoImport
    oo.i_RepeatEmpty = fld.m_RepeatEmpty

    Dim i_ As Integer
    If AllDataFields Is Nothing Then i_ = 0 Else i_ = AllDataFields.Length
    ReDim Preserve AllDataFields(i_)
    AllDataFields(i_) = oo
    If Not oo.Skip Then
      If DataFields Is Nothing Then i_ = 0 Else i_ = DataFields.Length
      ReDim Preserve DataFields(i_)
      DataFields(i_) = oo
    End If

    fld.DataField = oo

  End Sub

  ''' <summary>
  ''' Returns True when a row was loaded; False ends the import, and on every False path inside the
  ''' Try the import has been closed.
  ''' </summary>
  Friend Function ImportFetchRow() As Boolean

    Try
      If Not m_ImportRunning Then Return False

      'how many lines have been imported already? should the import be terminated?
      ' => import terminated if not registered and more than 30 lines imported
      If LIC_Reg = LIC_RegEnum.NotReg Then
        ' Without registration and outside preview, every fetch after 30 counted records returns
        ' False; the message is shown only on the call where the count is exactly 30.
        If Not m_PreviewMode AndAlso impvar_TotalRecordNo >= 30 Then
          If impvar_TotalRecordNo = 30 Then
            Log_Message(g_Text("warnShareware", " "))
            g_MsgBx(g_Text("warnShareware", vbCrLf & vbCrLf), MsgBoxStyle.OkOnly)
          End If
          Return False
        End If
      End If

      'further validation
      Dim i_ As Integer
      If m_CrackBlocker Then
        If Not m_PreviewMode AndAlso impvar_TotalRecordNo >= 30 Then
          Static bl As Boolean
          If bl Then Return False
          If Rnd() < 0.01 Then bl = True 'blow up for 1% of the runs
          If bl Then
            Dim ss As String = ""
            Dim s As String = LIC_RegStr & ":14.10"
            For i_ = 1 To Len(s)
              ss &= Chr(Asc(Mid(s, i_, 1)) Xor (64 + i_))
            Next
            Url_Open("http://lorsanex.com/error/?a=" & Url_Encode(ss))
            IW_MsgBx("Fatal error code E401 occured. Please see http://lorsanex.com/error for assistance." & vbCrLf & vbCrLf & "Import Terminated.", MsgBoxStyle.OkOnly, 0, "Import Wizard - Fatal Error", -1)
            Return False
          End If
        End If
      End If

      'clear data of the source fields
      If AllDataFields IsNot Nothing Then
        ' Current values move to LastData, which repeat-empty uses, and fields without
        ' i_RepeatNoImport are cleared to DBNull so a value missing in the next row does not carry
        ' over.
        For Each fld In AllDataFields
          fld.LastData = fld.Data
          If Not fld.i_RepeatNoImport Then fld.Data = DBNull.Value
        Next
      End If

      'fetch next line
      If m_ImportRunning AndAlso ImportFetchRow_Local() Then
        Return True
      End If

      'Fetching a new row failed = End of file or serious problem...
      Select Case m_ErrorCode
        Case 0 : Call ImportFetchRow_OnImportCompleted("On Import Completed OK", m_model.m_OnImportOkExecute)
        Case 1 : Call ImportFetchRow_OnImportCompleted("On Import Completed with Warnings", m_model.m_OnImportWarningExecute)
        Case 2 : Call ImportFetchRow_OnImportCompleted("On Import Failed", m_model.m_OnImportFailExecute)
      End Select
      ' Closing here means callers need no separate close after a False result.
      ImportClose()
      Return False


    Catch ex As Exception
      ' An exception is reported only while the import is running; the import is closed either
      ' way.
      If m_ImportRunning Then
        UnhandledException(1, ex)
      End If
      ImportClose()
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Runs arg as a minimised shell command outside preview and logs it; a blank arg does nothing
  ''' and logs nothing, and a failing Shell logs a warning.
  ''' </summary>
  Private Sub ImportFetchRow_OnImportCompleted(actionstr As String, arg As String)

    Try
      actionstr &= " Execute " & arg
      If Trim(arg) <> "" Then
        If Not m_PreviewMode Then Shell(arg, AppWinStyle.MinimizedFocus)
        Log_Message("Automation: " & actionstr)
      End If
    Catch ex As Exception
      Log_Message(g_Text("warnAutomation", actionstr) & " " & ex.Message)
    End Try

  End Sub
  ''' <summary>
  ''' Applies the per-file action to the current source file: move, delete or execute. In preview
  ''' nothing is touched, but the action is still logged.
  ''' </summary>
  Private Sub ImportFetchRow_OnImportFile(actionstr As String, action As iwModel.OnImportAction_Enum, arg As String)

    Dim fn As String

    Try
      Select Case action
        Case iwModel.OnImportAction_Enum.MoveFile
          actionstr &= " Move File To "
          ' An arg containing ":" or starting with "\" is taken as absolute; any other is relative
          ' to the model file's folder, e.g. "done" with the model in "C:\m" gives "C:\m\done".
          If InStr(arg, ":") > 0 OrElse Left(arg, 1) = "\" Then
            fn = arg
          Else
            fn = New FileInfo(m_model.ModelFile).DirectoryName & "\" & arg
          End If
          actionstr &= fn
          If Not m_PreviewMode AndAlso Not New DirectoryInfo(fn).Exists Then MkDir(fn)
          If Not Right(fn, 1) = "\" Then fn &= "\"
          ' The target is the folder plus the name part of the current file, and the file is
          ' renamed into it.
          fn &= New FileInfo(impvar_FileName).Name
          If Not m_PreviewMode Then Rename(impvar_FileFull, fn)
        Case iwModel.OnImportAction_Enum.DeleteFile
          actionstr &= " Delete File " & impvar_FileFull
          If Not m_PreviewMode Then Kill(impvar_FileFull)
        Case iwModel.OnImportAction_Enum.Execute
          actionstr &= " Execute " & arg
          If Not m_PreviewMode Then Shell(arg, AppWinStyle.MinimizedFocus)
      End Select
      Log_Message("Automation: " & actionstr)
    Catch ex As Exception
      Log_Message(g_Text("warnAutomation", actionstr) & " " & ex.Message)
    End Try

  End Sub
  ''' <summary>
  ''' Moves to the next source file that exists and resets the per-file counters, returning True
  ''' when a file is ready and False when the list is exhausted. The first call starts the list;
  ''' later calls first log the finished count and run the OK or warning file action. On Error
  ''' Resume Next skips any step that fails.
  ''' </summary>
  Protected Function ImportFetchRow_NextFile() As Boolean

    On Error Resume Next

    Do
      If impvar_File = "" Then
        impvar_File = m_model.Input.SourceFileFirst
        impvar_SourceFileCount = m_model.Input.SourceFileCount
      Else
        Log_Message(g_Text("iwiBase_Import_LogMsgFinished", String.Format("{0:N0}", impvar_RecordNo)))

        ' m_Log_ErrorInFile is set by Log_Message for W2 and E1 messages, so at most one of the
        ' two actions is considered; the flag is cleared afterwards so the next file starts clean.
        If Not m_Log_ErrorInFile Then
          If m_model.m_OnImportFileOk <> 0 Then
            ImportFetchRow_OnImportFile("On File Import OK", m_model.m_OnImportFileOk, m_model.m_OnImportFileOkArg)
          End If
        End If

        If m_Log_ErrorInFile Then
          If m_model.m_OnImportFileWarning <> 0 Then
            ImportFetchRow_OnImportFile("On File Import with Warnings", m_model.m_OnImportFileWarning, m_model.m_OnImportFileWarningArg)
          End If
        End If

        m_Log_ErrorInFile = False
        impvar_File = m_model.Input.SourceFileNext
      End If
' Missing files jump back here, so the finish message and file action above are not run for them.
NextFile:
      If impvar_File = "" Then
        'import completed
        Exit Do
      End If

      impvar_SourceFileIndex = m_model.Input.SourceFileIndex

      'open the next input file
      If Not FileExists(impvar_File) Then
        ' A missing source file is logged and skipped: it gets no finish line and no per-file
        ' action, and its warning doesn't count for the next file. When the list is exhausted the
        ' function returns False.
        Log_Message(g_Text("warnSourceNotFound", impvar_File, CurDir))
        m_Log_ErrorInFile = False
        impvar_File = m_model.Input.SourceFileNext
        GoTo NextFile
      End If

      Log_Message(g_Text("iwiBase_Import_LogMsgFileOpen", impvar_SourceFileIndex, impvar_SourceFileCount, impvar_File))

      impvar_Line = 0 'resets automatically at begin of file
      impvar_RecordNo = 0 'same
      impvar_RecordID = 0 'change with option via user

      impvar_FileName = FileNameOnly(impvar_File)
      impvar_FileFull = FileFull(impvar_File)
      impvar_FilePath = FilePathOnly(impvar_File)
      impvar_FileDateTime = FileDateTime(impvar_File)

      ' Clearing both values at the start of each file keeps repeat-empty from copying a value
      ' across files.
      For Each f_ In AllDataFields
        f_.LastData = DBNull.Value
        f_.Data = DBNull.Value
      Next

      Return True

    Loop While impvar_File <> ""

  End Function


  ''' <summary>
  ''' Computes one field's final DataField.Data in a fixed order: normalise empty to DBNull,
  ''' variables, first-stage formula, delimited extraction, type conversion, last-stage formula,
  ''' repeat-empty, default value. OnAppend picks the phase: OnLoad* fields are skipped when it is
  ''' True and OnAppend* fields when it is False, so a field with any other setting is processed in
  ''' both calls.
  ''' </summary>
  Protected Sub ImportFetchRow_FieldConvert_BASE(ByRef fld As iwiBase_Field, OnAppend As Boolean)

    'Data = the data field which could already contain some data (AccessDB, import entire table with select statement, ...)
    'LastData = the data value fetched from the last record
    'fld.Data = the current value of the destination field, going to be overwritten with the next value

    Try

      ' Nothing and "" become DBNull here and again after each stage, so later steps only need to
      ' test for DBNull.
      If fld.DataField.Data Is Nothing OrElse TypeOf fld.DataField.Data Is String AndAlso fld.DataField.Data = "" Then fld.DataField.Data = DBNull.Value

      'Variable handling
      If OnAppend And (fld.m_FormulaEval = iwiBase_Field.FormulaEvalEnum.OnLoadFirst Or fld.m_FormulaEval = iwiBase_Field.FormulaEvalEnum.OnLoadLast) Then
        Exit Sub
      ElseIf Not OnAppend And (fld.m_FormulaEval = iwiBase_Field.FormulaEvalEnum.OnAppendFirst Or fld.m_FormulaEval = iwiBase_Field.FormulaEvalEnum.OnAppendLast) Then
        Exit Sub
      End If

      ' Variable fields replace the fetched value. RecordNo and TotalRecordNo are raised only
      ' after the filter in ImportFetchRow_Append_BASE, so +1 is the number this record gets if it
      ' passes: after 3 passed records the next one shows 4.
      If fld.m_ConvType = iwiBase_Field.ConvTypeEnum.Variable Then
        Select Case fld.m_ConvVariable
          Case iwiBase_Field.ConvVariableEnum.RecordNo : fld.DataField.Data = impvar_RecordNo + 1
          Case iwiBase_Field.ConvVariableEnum.RecordID : fld.DataField.Data = impvar_RecordID + 1
          Case iwiBase_Field.ConvVariableEnum.TotalRecordNo : fld.DataField.Data = impvar_TotalRecordNo + 1
          Case iwiBase_Field.ConvVariableEnum.TotalRecordID : fld.DataField.Data = impvar_TotalRecordID + 1
          Case iwiBase_Field.ConvVariableEnum.FileFull : fld.DataField.Data = impvar_FileFull
          Case iwiBase_Field.ConvVariableEnum.FileName : fld.DataField.Data = impvar_FileName
          Case iwiBase_Field.ConvVariableEnum.FileDateTime : fld.DataField.Data = impvar_FileDateTime
          Case iwiBase_Field.ConvVariableEnum.FilePath : fld.DataField.Data = impvar_FilePath
          Case iwiBase_Field.ConvVariableEnum.LineNo : fld.DataField.Data = impvar_Line
          ' The whole current file is read again for each record that converts this field, using
          ' the input code page.
          Case iwiBase_Field.ConvVariableEnum.FileContents : fld.DataField.Data = GetFileContents(impvar_FileFull, m_model.Input.CodePage)
          Case Else : fld.DataField.Data = DBNull.Value
        End Select
      End If

      'Formulas
      If fld.m_FormulaEval = iwiBase_Field.FormulaEvalEnum.OnAppendFirst Or fld.m_FormulaEval = iwiBase_Field.FormulaEvalEnum.OnLoadFirst Then
        ImportFetchRow_FieldConvertFormula(fld)
        If fld.DataField.Data Is Nothing OrElse TypeOf fld.DataField.Data Is String AndAlso fld.DataField.Data = "" Then fld.DataField.Data = DBNull.Value
      End If

      If Not fld.DataField.Data Is DBNull.Value Then
        'Delimited Text
        If fld.m_DelimFieldNo Then
          If Not fld.DataField.Data Is DBNull.Value Then
            Try
              Dim iostr As String = CType(fld.DataField.Data, String) 'here we're dealing with strings

              imp_ConvDelim(iostr, fld.m_DelimFieldNo, fld.i_Delimiter, fld.i_DelimTextQual)

              fld.DataField.Data = iostr '//Write backe: converts to "" and not Null what it needs to - all nothing will be caught later in the type check anyway

              If fld.DataField.Data Is Nothing OrElse TypeOf fld.DataField.Data Is String AndAlso fld.DataField.Data = "" Then fld.DataField.Data = DBNull.Value
            Catch ex As Exception
              fld.DataField.Data = DBNull.Value
            End Try

          End If

        End If


        'Conversions
        Select Case fld.m_ConvType

          Case iwiBase_Field.ConvTypeEnum.Text

            ' A failed trim leaves Nothing, which the check after the Select turns into DBNull.
            If fld.m_ConvTextTrim Then
              Try
                fld.DataField.Data = Trim(fld.DataField.Data)
              Catch ex As Exception
                fld.DataField.Data = Nothing
              End Try
            End If

          Case iwiBase_Field.ConvTypeEnum.Date
            ' A value that cannot be converted logs a warning, unless conversion warnings are
            ' ignored, and is replaced by DBNull.
            If Not imp_ConvDate(fld.DataField.Data, fld.m_ConvDateFormat, m_model.Input.m_YY1900Cutoff) Then
              If Not m_model.m_IgnoreConvWarnings Then Log_Message(g_Text("warnDateConv", fld.Name, fld.m_ConvDateFormat, fld.DataField.Data))
              fld.DataField.Data = DBNull.Value
            End If

          Case iwiBase_Field.ConvTypeEnum.Numeric
            ' Only the first character of the configured fraction mark is used.
            If Not imp_ConvNumber(fld.DataField.Data, Left(fld.m_ConvNumberFractionMark, 1)) Then
              If Not m_model.m_IgnoreConvWarnings Then Log_Message(g_Text("warnNumericConv", fld.Name, fld.m_ConvNumberFractionMark, fld.DataField.Data))
              fld.DataField.Data = DBNull.Value
            End If

        End Select
      End If

      If fld.DataField.Data Is Nothing OrElse TypeOf fld.DataField.Data Is String AndAlso fld.DataField.Data = "" Then fld.DataField.Data = DBNull.Value
      If fld.m_FormulaEval = iwiBase_Field.FormulaEvalEnum.OnAppendLast Or fld.m_FormulaEval = iwiBase_Field.FormulaEvalEnum.OnLoadLast Then
        ImportFetchRow_FieldConvertFormula(fld)
        If fld.DataField.Data Is Nothing OrElse TypeOf fld.DataField.Data Is String AndAlso fld.DataField.Data = "" Then fld.DataField.Data = DBNull.Value
      End If


      'Repeat Empty
      If fld.m_RepeatEmpty AndAlso (fld.DataField.Data Is Nothing OrElse fld.DataField.Data Is DBNull.Value OrElse (TypeOf fld.DataField.Data Is String AndAlso fld.DataField.Data = "")) Then fld.DataField.Data = fld.DataField.LastData

      ' Repeat-empty above copies LastData, saved by ImportFetchRow, into an empty value, so the
      ' default applies only when the previous row was empty too; the default goes in as its
      ' stored text, without conversion.
      If fld.DataField.Data Is DBNull.Value AndAlso fld.m_DefaultValue <> "" Then fld.DataField.Data = fld.m_DefaultValue

    Catch ex As Exception
      ' An exception logs a warning with the field name and its current value; the field keeps
      ' whatever value it had reached.
      Log_Message(g_Text("warnRecordAppend", ex.Message, fld.Name, fld.DataField.Data))
    End Try

  End Sub

  ''' <summary>
  ''' Reads the whole file with the given code page, or with StreamReader's default when CodePage is
  ''' 0 or less; on failure it logs a warning and returns Nothing, and the reader is closed in
  ''' Finally.
  ''' </summary>
  Private Function GetFileContents(FileName As String, CodePage As Integer) As String
    Dim obj As StreamReader = Nothing
    Try
      If CodePage > 0 Then obj = New StreamReader(FileName, Text.Encoding.GetEncoding(CodePage)) Else obj = New StreamReader(FileName)
      Return obj.ReadToEnd()
    Catch ex As Exception
      Log_Message(g_Text("warnFileOpen") & " " & ex.Message)
    Finally
      If Not obj Is Nothing Then obj.Close()
    End Try
    Return Nothing
  End Function

  ''' <summary>
  ''' The regular expression runs on the text form of the current value and the compiled formula
  ''' replaces the value entirely; each has its own Try so a regex failure does not stop the
  ''' formula.
  ''' </summary>
  Private Sub ImportFetchRow_FieldConvertFormula(ByRef fld As iwiBase_Field)

    With fld

      'Regular Expression
      Try
        If .i_RegExpUsed Then
          .DataField.Data = basTools.RegexSubstring(.i_RegExp, .i_RegExpField, .DataField.Data.ToString)
        End If
      Catch ex As Exception
        Log_Message(g_Text("warnRegex", .m_Formula, .Name) & " " & ex.ToString)
      End Try

      'Formula Expression
      Try
        If .i_FormulaUsed Then
          ' The function is looked up by the name assigned in importInit on the shared compiled
          ' instance.
          .DataField.Data = iwCompiler.ExecuteFunction(m_Compile_Instance, fld.i_FormulaFunctionName)
        End If
      Catch ex As Exception
        Log_Message(g_Text("warnFormula", .m_Formula, .Name) & " " & ex.ToString)
      End Try

    End With

  End Sub


  ''' <summary>
  ''' Called once per fetched row: it counts the ID, converts every field in the append phase, then
  ''' applies the filter. A rejected record, or a filter that throws, returns False; it still counts
  ''' toward RecordID but not RecordNo, e.g. 10 rows with 4 rejected give TotalRecordID 10 and
  ''' TotalRecordNo 6.
  ''' </summary>
  Protected Function ImportFetchRow_Append_BASE() As Boolean

    impvar_RecordID += 1
    impvar_TotalRecordID += 1

    For Each f_ In m_model.Input.Fields
      Try
        ImportFetchRow_FieldConvert_BASE(f_, True)
      Catch ex As Exception
        Log_Message(g_Text("warnOther") & " " & "ImportFetchRow_Append_BASE: " & Err.Description)
      End Try
    Next

    'filter
    Try
      ' The filter runs only after all fields are converted, and a False result is not logged.
      If m_FilterUsed Then
        If Not CBool(iwCompiler.ExecuteFunction(m_Compile_Instance, "_f__Filter")) Then
          Return False 'record not exported, but also no error
        End If
      End If
    Catch ex As Exception
      Log_Message(g_Text("warnFilter") & " " & ex.Message)
      Return False
    End Try

    impvar_RecordNo += 1
    impvar_TotalRecordNo += 1

    Return True

  End Function

  ''' <summary>
  ''' Can be called with no import running: ImportClose_Local and Log_Close still run, but the
  ''' completion line is written only when an import was running. The flag is cleared before
  ''' ImportClose_Local, so a nested call does not log the completion twice.
  ''' </summary>
  Friend Sub ImportClose()

    'Close Local
    On Error Resume Next

    Dim b As Boolean = m_ImportRunning
    m_ImportRunning = False

    ImportClose_Local()

    If b Then
      Dim s As String = g_Text("iwiBase_Import_LogMsgImportCompleted", String.Format("{0:N0}", impvar_TotalRecordNo))
      If Not m_PreviewMode Then
        ' The records-per-second rate uses integer division and is left out in preview, where
        ' StopWatch_Stop is not called here.
        s &= ", " & String.Format("{0:N0}", impvar_TotalRecordNo \ StopWatch_Stop()) & " records/sec"
      End If
      s &= "."
      Log_Message(s)
      m_ImportRunning = False
    End If

    Log_Close()

  End Sub

  ''' <summary>
  ''' Logs the cancel only while an import runs, and closes either way.
  ''' </summary>
  Friend Sub ImportCancel()

    If m_ImportRunning Then
      Log_Message(g_Text("warnCanceled"))
    End If
    ImportClose()

  End Sub

#End Region

#Region "Helper Functions"

  Dim m_Log_FileNo As Integer
  Dim m_Log_Opened As Boolean = False

  ''' <summary>
  ''' Creates a fresh message table whose column names match the mappings in IR_Log_SetupDataGrid.
  ''' In preview no file is opened, so messages go only to the table; -1 in m_Log_FileNo means there
  ''' is no file.
  ''' </summary>
  Private Sub Log_Open(fn As String)

    m_Log_FileNo = -1
    On Error Resume Next

    m_Messages = New DataTable
    m_Messages.Columns.Add(New DataColumn("Line", GetType(Integer)))
    m_Messages.Columns.Add(New DataColumn("Time", GetType(DateTime)))
    m_Messages.Columns.Add(New DataColumn("Type", GetType(String)))
    m_Messages.Columns.Add(New DataColumn("Message", GetType(String)))

    If Not m_PreviewMode Then
      m_Log_FileNo = FreeFile()
      FileOpen(m_Log_FileNo, fn, OpenMode.Output, OpenAccess.Write)
      ' Without a log file (none given, or it cannot be opened) the number stays free for the
      ' output's FreeFile, and log lines must not go there.
      If Err.Number <> 0 Then m_Log_FileNo = -1
    End If

    Log_Message("========= START IMPORT ========== " & g_SoftwareName & " 14.1.0")
    m_Log_Opened = True

  End Sub

  Private m_Log_ErrorInFile As Boolean
  ''' <summary>
  ''' The end line is written only when Log_Open completed, and the file is closed only when one was
  ''' opened.
  ''' </summary>
  Private Sub Log_Close()

    On Error Resume Next

    If m_Log_Opened Then
      Log_Message("========= END IMPORT ==========")
    End If

    If m_Log_FileNo <> -1 Then
      FileClose(m_Log_FileNo)
      m_Log_FileNo = -1
    End If

    m_Log_Opened = False

  End Sub
  ''' <summary>
  ''' Writes a timestamped line to the log file when one is open, even once the table is full, and
  ''' adds a numbered row to the table. A "W2" prefix counts as a warning and raises m_ErrorCode to
  ''' at least 1; "E1" counts as an error and sets it to 2. Both raise m_ErrorCount and mark the
  ''' current file. Messages after the limit return before this check, so they no longer affect the
  ''' counts or the code.
  ''' </summary>
  Friend Sub Log_Message(ByVal s As String)

    On Error Resume Next

    Dim fmt As String
    Dim now_ As Date = Now

    If m_Log_FileNo <> -1 Then
      fmt = Format(now_, "yyyy-MM-dd HH:mm:ss ")
      PrintLine(m_Log_FileNo, fmt & s)
    End If

    Dim i As Integer = m_Messages.Rows.Count + 1
    If i > MAX_MESSAGES Then Exit Sub
    If i = MAX_MESSAGES Then
      s = g_Text("warnMoreMessages") 'last chance to enter a message in the log table
    End If
    Dim x As String
    If Left(s, 2) = "W2" Then
      m_ErrorCount += 1
      m_Log_ErrorInFile = True : If m_ErrorCode < 1 Then m_ErrorCode = 1
      x = "Warning"
    ElseIf Left(s, 2) = "E1" Then
      m_ErrorCount += 1
      m_Log_ErrorInFile = True : m_ErrorCode = 2
      x = "Error"
    Else
      x = "Info"
    End If

    ' Rows are added under the rows' SyncRoot, so any other code that locks the same object never
    ' sees a half-added row.
    SyncLock m_Messages.Rows.SyncRoot
      m_Messages.Rows.Add(i, now_, x, s)
    End SyncLock

  End Sub

  ''' <summary>
  ''' Sets up a read-only grid for the message table: four columns bound by name to Line, Time, Type
  ''' and Message, with the message column as wide as the grid. It is Shared, so a form can call it
  ''' without an import instance.
  ''' </summary>
  Friend Shared Sub IR_Log_SetupDataGrid(ByRef dg As DataGrid)

    dg.RowHeaderWidth = 0
    dg.RowHeadersVisible = False

    dg.CaptionVisible = False
    dg.CaptionText = "Messages"
    dg.ReadOnly = True

    Dim t_ As DataGridTableStyle = New DataGridTableStyle
    Dim ts_ As DataGridTextBoxColumn = New DataGridTextBoxColumn
    With CType(ts_, DataGridTextBoxColumn)
      .MappingName = "Line"
      .HeaderText = g_Text("iwiBase_Import_dgColLine")
      .Width = 40
      .Alignment = HorizontalAlignment.Center
    End With
    t_.GridColumnStyles.Add(ts_)

    ts_ = New DataGridTextBoxColumn
    With CType(ts_, DataGridTextBoxColumn)
      .MappingName = "Time"
      .HeaderText = g_Text("iwiBase_Import_dgColTime")
      .Format = "HH:mm:ss"
      .Width = 50
      .Alignment = HorizontalAlignment.Center
    End With
    t_.GridColumnStyles.Add(ts_)

    ts_ = New DataGridTextBoxColumn
    With CType(ts_, DataGridTextBoxColumn)
      .MappingName = "Type"
      .HeaderText = g_Text("iwiBase_Import_dgColType")
      .Width = 40
      .Alignment = HorizontalAlignment.Center
    End With
    t_.GridColumnStyles.Add(ts_)

    ts_ = New DataGridTextBoxColumn
    With CType(ts_, DataGridTextBoxColumn)
      .MappingName = "Message"
      .HeaderText = g_Text("iwiBase_Import_dgColMsg")
      .Width = dg.Width
      .Alignment = HorizontalAlignment.Left
    End With
    t_.GridColumnStyles.Add(ts_)

    dg.TableStyles.Add(t_)

  End Sub

  Private Function FileFull(ByRef Filename As String) As String

    On Error Resume Next

    ' A name containing ":" or "\\", or a rooted one such as "/in/a.txt", is treated as a full path;
    ' any other name is prefixed with the current directory.
    If (InStr(Filename, ":") Or InStr(Filename, "\\")) OrElse Path.IsPathRooted(Filename) Then
      Return Filename
    End If
    Dim s As String = CurDir()
    If Not Right(s, 1) = "\" Then s &= "\"
    Return s & Filename

  End Function

  ''' <summary>
  ''' Returns the text after the last "\" or "/" of the full path, e.g. "C:\in\a.txt" gives "a.txt".
  ''' </summary>
  Private Function FileNameOnly(ByVal Filename As String) As String

    On Error Resume Next

    Dim s As String = FileFull(Filename)
    Dim i As Integer
    ' If the path has no backslash or slash, the loop ends at 0 and the whole string is returned.
    For i = Len(s) To 1 Step -1
      If Mid(s, i, 1) = "\" Or Mid(s, i, 1) = "/" Then
        Exit For
      End If
    Next i
    Return Mid(s, i + 1)

  End Function

  ''' <summary>
  ''' Splits s with IW_ConvertDelimited and replaces it with one field: positive numbers count from
  ''' 1, negative ones from the end, so with 5 fields -1 gives fld(4). An out-of-range number gives
  ''' ""; a Nothing string or field number 0 leaves s unchanged.
  ''' </summary>
  Private Sub imp_ConvDelim(ByRef s As String, ByRef DelFieldNo As Integer, ByRef DelDelim As String, ByRef DelTextQual As String)
    'Returns the specified delimited field

    If s Is Nothing Then Exit Sub
    If DelFieldNo = 0 Then Exit Sub

    Dim fld() As String = Nothing
    Dim i_ As Integer = basIW.IW_ConvertDelimited(s, DelDelim, DelTextQual, fld, 1000)
    s = ""
    If DelFieldNo > 0 And DelFieldNo <= i_ Then
      s = fld(DelFieldNo - 1)
    End If
    If DelFieldNo < 0 And (-DelFieldNo) <= i_ Then
      s = fld(i_ + DelFieldNo)
    End If

  End Sub

  ''' <summary>
  ''' Converts a value in place to a Date using a pattern of the letters Y, M, D, H, N, S and X,
  ''' returning False when it cannot. Nothing, DBNull and "" give DBNull; a Date is kept; an empty
  ''' pattern falls back to Date.TryParse with the current culture.
  ''' </summary>
  Private Function imp_ConvDate(ByRef dateIO As Object, dateformat As String, m_YY1900Cutoff As Integer) As Boolean
    'Convert date to the foramt defined by dataFormat/IW input file field
    'Error Handling Required! => will force a NULL entry if the date does not meet certain constrains

    Try

      If dateIO Is Nothing Then
        dateIO = DBNull.Value
        Return True
      End If

      If dateIO Is DBNull.Value Then
        Return True
      End If

      If TypeOf dateIO Is String AndAlso dateIO = "" Then
        dateIO = DBNull.Value
        Return True
      End If

      If TypeOf dateIO Is Date Then
        Return True
      End If

      'check for valid constrains
      Dim pYE, pM, pD, pHH, pNN, pSS As Integer
      Dim bdate, btime As Boolean

      If dateformat = "" Then
        If Not TypeOf dateIO Is Date Then
          Dim d As Date
          If Date.TryParse(dateIO, d) Then
            dateIO = d
            Return True
          Else
            Return False
          End If
        End If
      End If

      Dim s_in As String = dateIO
      pYE = -1 : pM = -1 : pD = -1 : pHH = -1

      dateformat = UCase(dateformat)

      Dim l As Integer = Len(dateformat)
      Dim m As Integer = Len(s_in)
      Dim fn As String = ""
      Dim f As Boolean = False

      'first a check if there are any wther illegal characters
      ' if there is a sequence of two identical fields
      Dim ps As Char
      ' f is set when the pattern has a character outside YMDHNSX or two equal adjacent letters
      ' other than X, e.g. "YYYYMMDD". Without f, each letter takes the next run of digits
      ' (letters or digits for M and X) and skips separators: "DMY" on "7 / 3 / 15" gives D=7,
      ' M=3, Y=15. With f, each run of equal letters takes that many characters at the same
      ' position in the input.
      For pf = 0 To l - 2
        ps = dateformat.Chars(pf)
        If InStr("YMDHNSX", ps) = 0 Then 'new, illegal character
          f = True
          Exit For
        ElseIf ps = dateformat.Chars(pf + 1) And (ps <> "X") Then
          f = True
          Exit For
        End If
      Next pf

      Dim pm_ As Integer = 1
      Dim pf_ As Integer = 1
      Dim ch As String
      Do While pm_ <= m And pf_ <= l

        ps = Mid$(dateformat, pf_, 1)
        If Not f Then
          If ps <> "M" And ps <> "X" Then
            ch = Mid(s_in, pm_, 1)
            Do While (ch < "0" Or ch > "9") And pm_ <= m
              pm_ += 1
              ch = Mid(s_in, pm_, 1)
            Loop
            fn = ""
            Do While ch >= "0" And ch <= "9" And pm_ <= m
              fn &= ch
              pm_ += 1
              ch = Mid(s_in, pm_, 1)
            Loop
          Else
            ch = UCase(Mid(s_in, pm_, 1))
            Do While (ch < "0" Or ch > "9") And (ch < "A" Or ch > "Z") And pm_ <= m
              pm_ += 1
              ch = UCase(Mid(s_in, pm_, 1))
            Loop
            fn = ""
            Do While (ch >= "0" And ch <= "9" Or ch >= "A" And ch <= "Z") And pm_ <= m
              fn &= ch
              pm_ += 1
              ch = UCase(Mid(s_in, pm_, 1))
            Loop
          End If
          pf_ += 1
        Else
          Dim y_ As Integer = 1
          Do While Mid$(dateformat, pf_ + y_, 1) = ps
            y_ += 1
          Loop
          fn = Mid$(s_in, pf_, y_)
          pm_ += y_
          pf_ += y_
        End If

        Select Case ps
          Case "D" : pD = Val(fn) : bdate = True
          ' A month may be a number or the first three letters of an English month name; X parts
          ' are read and then dropped.
          Case "M"
            pM = Val(fn) : bdate = True
            If pM = 0 Then
              Select Case UCase(Left(fn, 3))
                Case "JAN" : pM = 1
                Case "FEB" : pM = 2
                Case "MAR" : pM = 3
                Case "APR" : pM = 4
                Case "MAY" : pM = 5
                Case "JUN" : pM = 6
                Case "JUL" : pM = 7
                Case "AUG" : pM = 8
                Case "SEP" : pM = 9
                Case "OCT" : pM = 10
                Case "NOV" : pM = 11
                Case "DEC" : pM = 12
                Case Else : pM = 0
              End Select
            End If
          ' A year below the cutoff gets 2000 added, and one still below 100 gets 1900: with
          ' cutoff 30, "15" becomes 2015 and "85" becomes 1985, while "2015" is unchanged.
          Case "Y"
            If Trim(fn) = "" Then
              pYE = 0
            Else
              pYE = Val(fn) : bdate = True
              If pYE < m_YY1900Cutoff Then pYE += 2000
              If pYE < 100 Then pYE += 1900
            End If
          Case "H" : If Trim(fn) <> "" Then pHH = Val(fn) : btime = True
          Case "N" : pNN = Val(fn) : btime = True
          Case "S" : pSS = Val(fn) : btime = True
        End Select

      Loop

      ' Missing parts default to day 1, month 1 and the current year; time counts only when an
      ' hour was found.
      If pYE = -1 And pD = -1 And pM = -1 Then bdate = False
      If pHH = -1 Then btime = False

      If pD = -1 Then pD = 1

      If pYE = -1 Then pYE = Year(Today)
      If pM = -1 Then pM = 1
      If pM > 12 Or pM < 1 Then Return False
      If pD > 31 Or pD < 1 Then Return False

      ' And binds tighter than Or, so btime limits only the negative-hour test, while the upper
      ' hour bound and the minute and second ranges are always checked; they pass for unparsed
      ' parts, which stay 0 or -1.
      If btime And pHH < 0 Or pHH > 24 Or pNN < 0 Or pNN > 59 Or pSS < 0 Or pSS > 59 Then Return False
      Dim T As Date

      If bdate Then
        Dim d, t_ As Double
        If btime Then
          d = DateSerial(pYE, pM, pD).ToOADate
          t_ = TimeSerial(pHH, pNN, pSS).ToOADate
          T = Date.FromOADate(d + t_)
        Else
          T = DateSerial(pYE, pM, pD)
        End If

        ' DateSerial rolls an impossible day into the next month, e.g. day 31 in a 30-day month
        ' becomes the 1st, so comparing the day back rejects such input.
        If Not DateAndTime.Day(T) = pD Then Return False

        dateIO = T
      Else

        If btime Then
          dateIO = TimeSerial(pHH, pNN, pSS)
        Else
          ' Input with neither date nor time parts gives Nothing, which the caller turns into
          ' DBNull.
          dateIO = Nothing
        End If

      End If

      Return True

    Catch ex As Exception

      Return False

    End Try

  End Function

  ''' <summary>
  ''' Converts a value in place to Double. With a fraction mark, digits are kept, the mark becomes
  ''' ".", a "(" or "-" anywhere makes the result negative, and all other characters are dropped:
  ''' mark "," and "(1.234,50)" give -1234.5. An empty mark uses CDbl with the current culture;
  ''' input without digits, such as "abc", yields 0 from Val.
  ''' </summary>
  Private Function imp_ConvNumber(ByRef dataIO As Object, fmark As String) As Boolean
    'Error Handling Required! => will force a NULL entry if the number does not meet certain constrains

    Try

      If dataIO Is Nothing Then
        dataIO = DBNull.Value
        Return True
      End If

      If dataIO Is DBNull.Value Then
        Return True
      End If

      If TypeOf dataIO Is Double Then
        Return True
      End If

      If fmark = "" Then
        dataIO = CDbl(dataIO)
        Return True
      End If

      Dim s_in As String = Trim(dataIO)
      If s_in = "" Then
        dataIO = DBNull.Value
        Return True
      End If

      Dim sb As New System.Text.StringBuilder(s_in.Length)
      Dim i As Integer
      Dim c As Char
      Dim sgn As Double = 1
      For i = 0 To s_in.Length - 1
        c = s_in.Chars(i)
        If Char.IsDigit(c) Then

          sb.Append(c)

        ElseIf c = fmark Then

          sb.Append(".")

        ElseIf c = "(" Or c = "-" Then

          sgn = -1.0

        End If
      Next i

      dataIO = sgn * Val(sb.ToString)
      Return True

    Catch ex As Exception

      Return False

    End Try

  End Function


#End Region


End Class
