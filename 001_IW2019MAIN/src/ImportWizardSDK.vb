' Exposes the import engine as a COM class. Callers can create, open, edit and save an import
' model, set its properties, and run an import either in one call or row by row. The class holds
' one loaded model (m_model), a dirty flag that gates close and open prompts, and, while an import
' runs, the input reader (m_import) and the output writer (m_iwo). An import needs Import_Init
' first, then repeated Import_FetchRow, then Import_Close. The Field, Message and Progress
' accessors read the live state of m_import and m_iwo between those calls.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.IO

<ComClass(ImportWizardSDK.ClassId, ImportWizardSDK.InterfaceId, ImportWizardSDK.EventsId)> _
Public Class ImportWizardSDK
    Public Const ClassId As String = "0B43E7E4-86A4-4A2B-AC60-7B2D1F0B9C2A"
    Public Const InterfaceId As String = "07D3298A-69E7-48E7-B893-5772CC48973F"
    Public Const EventsId As String = "0AAAACC0-6ED8-4BB6-A8AC-1748212C7E9C"


    ''' <summary>
    ''' Working directory captured at construction; nothing in this class reads it back.
    ''' </summary>
    Private SavedCurrentPath As String
    Private DefaultModelPath As String
    Private InitDone As Boolean

    ''' <summary>
    ''' Initialises the language tables and engine before any model exists, starting from an empty
    ''' default model path. The save prompt is enabled only when SW_ClientType is set, so hosts
    ''' without a client type never see it.
    ''' </summary>
    Sub New() '
        On Error Resume Next
        SavedCurrentPath = CurDir()

        m_model = Nothing
        IW_Quiet = False

        DefaultModelPath = ""
        ChPath(DefaultModelPath)
        SW_LangLoad()
        SW_Init()

        m_IsDirtyCheckEnabled = (SW_ClientType <> Nothing)
        ' AddHandler will prevent garbage collection
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve
    End Sub

    ''' <summary>
    ''' Answers assembly lookups that ask for this assembly by its simple name. For a request named
    ''' "Foo, Version=..., Culture=neutral", splitting at the first comma gives "Foo". That is
    ''' compared with this assembly's name, and any other name returns Nothing so the normal lookup
    ''' continues.
    ''' </summary>
    Private Function CurrentDomain_AssemblyResolve(ByVal sender As Object, ByVal args As System.ResolveEventArgs) As System.Reflection.Assembly
        Dim words = Split(args.Name, ",", 2)

        If words(0) = Me.[GetType]().Assembly.GetName().Name Then
            Return Me.[GetType]().Assembly
        End If

        Return Nothing
    End Function

#Region "App Level"

    <DispId(1)> _
    Public Function App_Version() As String
        Return "14.1.0"
    End Function

    <DispId(2)> _
    Public Function App_Register(ByVal RegStr As String) As Boolean
        ' Returns whatever SW_InitSDK reports for the registration string; App_IsRegistered then
        ' reflects LIC_Reg.
        Return SW_InitSDK(RegStr)
    End Function

    <DispId(3)> _
    Public Function App_IsRegistered() As Boolean
        Return LIC_Reg <> Nothing
    End Function

    ''' <summary>
    ''' Only preference names already present in SW_Prefs can be read or written. An unknown name
    ''' reads as Nothing, a write to it is ignored, and any exception is swallowed.
    ''' </summary>
    Public Property App_Preference(ByVal Name As String) As String
        Get
            Try
                If SW_Prefs.Contains(Name) Then Return SW_Prefs(Name)
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
        Set(ByVal Value As String)
            Try
                If SW_Prefs.Contains(Name) Then SW_Prefs(Name) = Value
            Catch ex As Exception
            End Try
        End Set
    End Property


    <DispId(5)> _
    Public Property App_Quiet() As Boolean
        Get
            Return IW_Quiet
        End Get
        Set(ByVal Value As Boolean)
            IW_Quiet = Value
        End Set
    End Property

#End Region

#Region "Model"
    <DispId(257)> _
    Public Function Model_New() As Boolean
        On Error Resume Next

        ' Model_Close prompts to save when the model is dirty, and a Cancel there aborts creation
        ' with False.
        If Not Model_Close() Then Return Nothing
        Dim f As String
        f = Dialog_SourceFile("Select source file(s)")
        If f = "" Then Return Nothing
        Dim Input As iwiBase
        ' A fixed-width input is used only to find which of the selected files can be opened,
        ' because f may be a list or a mask rather than one path.
        Input = New iwiFixed

        '1.xx loop thrugh to find the first useable extention. if (module_Global.FileExists(Input.m_SourceFile) is not good enough
        Input.m_SourceFile = f ' used by frmFixedColumns.Init
        Dim SourceFileToCheck As String
        SourceFileToCheck = Input.SourceFileFirstCanOpen
        If SourceFileToCheck = "" Then
            IW_MsgBx("File could not be opened")
            Return Nothing
        End If

        Dim d As frmNew
        d = New frmNew

        Input = Nothing
        ' The import type chosen in frmNew replaces the probe object; if the user cancels, no
        ' model is created.
        Input = d.SelectImportType(SourceFileToCheck)
        If Input Is Nothing Then Return Nothing
        ' Save the new model
        m_model = New iwModel

        Dim dirName, baseName As String
        ' Names are derived from the first openable file, so C:\data\cust.txt gives the model file
        ' C:\data\cust.iwm and the log cust.log. The input keeps the full selection in f.
        dirName = IO.Path.GetDirectoryName(SourceFileToCheck) & IO.Path.DirectorySeparatorChar
        baseName = IO.Path.GetFileNameWithoutExtension(SourceFileToCheck)
        With m_model
            .Input = Input
            m_model.Input.m_SourceFile = f
            .ModelFile = dirName & baseName & ".iwm"
            .m_LogFile = baseName & ".log"
        End With
        ' A new model has never been saved, so it starts dirty and a later close will prompt.
        m_IsDirty = True

        SetPath()

        Input.ShowDesignDialog(Me)

        Return True
    End Function

    <DispId(258)> _
    Public Function Model_Open(ByVal fn As String) As Boolean
        ' IsDirtyCheck returns True when the user cancels or a save fails, and opening stops
        ' there.
        If IsDirtyCheck() Then Return False
        ' Ask for filename if not supplied
        If fn = "" Then
            Dim d As New OpenFileDialog
            With d
                .Title = g_Text("frmMain_SelectModelFile")
                .Filter = "Import Wizard Models (*.iwm)|*.iwm" & _
                          "|Text Files (*.txt)|*.txt" & _
                          "|All Files (*.*)|*.*"
                .ShowDialog()
                fn = .FileName
            End With
            d.Dispose()
            ' An empty name means the dialog was cancelled, so the method returns False.
            If Len(fn) = 0 Then Return Nothing
        End If

        Dim errstr As String
        errstr = Model_Open_errstr(fn)
        If errstr IsNot Nothing Then
            IW_MsgBx(errstr)
            Return Nothing
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns Nothing on success and a message on failure, so callers can show or log the text
    ''' themselves.
    ''' </summary>
    Public Function Model_Open_errstr(ByVal fn As String) As String
        On Error Resume Next

        If Not FileExists(fn) Then Return g_Text("CmdLineErrModelNotFound", fn)

        Dim iwm As iwModel
        Err.Clear()
        iwm = iwModel.ModelOpen(fn)
        ' Err is cleared just before the load, so any error number here belongs to ModelOpen
        ' alone.
        If Err.Number Then Return ("Error opening file: " & Err.Description)
        If iwm Is Nothing Then Return ("Error opening file")

        Me.m_model = iwm
        ' The new model becomes current before its file name, MRU entry and working directory are
        ' set.
        Prop_ModelFileName() = fn

        MRUFileAdd(fn)
        SetPath()
        ' The dirty flag is cleared last because setting Prop_ModelFileName above can mark the
        ' model dirty.
        m_IsDirty = Nothing
        Return Nothing
    End Function

    <DispId(259)> _
    Public Function Model_Modify() As Boolean
        '1.27 moved from here
        m_model.Input.ShowDesignDialog(Me)
        GC.Collect()
    End Function

    <DispId(260)> _
    Public Function Model_Save(ByVal fn As String) As Boolean
        On Error Resume Next
        ' Under Resume Next a call that throws in the If would run the success branch, so the
        ' result is taken first; without a model it stays False.
        Dim saved As Boolean = m_model.ModelSave(fn)
        If saved Then
            ' The new name, MRU entry and working directory follow a successful save. The dirty
            ' flag is cleared last because the name setter may have set it.
            Prop_ModelFileName = fn
            MRUFileAdd(fn)
            SetPath()
            m_IsDirty = Nothing
            Return True

        Else
            ' Err.Description carries the error raised inside ModelSave, if any, into the message.
            IW_MsgBx(g_Text("frmMain_ErrSavingFile", fn, Err.Description))
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns False when the dialog is cancelled; otherwise it returns the Boolean result of
    ''' Model_Save.
    ''' </summary>
    <DispId(261)> _
    Public Function Model_SaveDialog(ByVal fn As String) As Object ' If the user cancels, it returns false, else a string is returned
        On Error Resume Next

        Dim d As New SaveFileDialog
        With d
            .FileName = fn
            .Title = "Save Model"
            .Filter = "Import Wizard Models (*.iwm)|*.iwm" & _
                  "|Text Files (*.txt)|*.txt" & _
                  "|All Files (*.*)|*.*"
            If .ShowDialog() <> DialogResult.OK Then .FileName = ""
            fn = .FileName
        End With
        d.Dispose()
        ' ".iwm" is added only when the name contains no dot anywhere. "report" becomes
        ' "report.iwm", but "C:\my.dir\report" stays unchanged.
        If Len(fn) > 0 And InStr(fn, ".") = 0 Then fn = fn & ".iwm"
        If fn = "" Then Return False
        Return Me.Model_Save(fn)
    End Function

    <DispId(262)> _
    Public Function Model_Close() As Boolean
        On Error Resume Next
        ' A True from IsDirtyCheck means cancel, so the model stays loaded and the method returns
        ' False.
        If IsDirtyCheck() Then Return Nothing
        m_model = Nothing
        Return True
    End Function

    <DispId(263)> _
    Public Property Model_IsDirty() As Boolean
        Get
            ' With no model loaded the flag reads False, whatever m_IsDirty holds.
            If IsNothing(m_model) Then Return Nothing
            Return m_IsDirty
        End Get
        Set(ByVal Value As Boolean)
            m_IsDirty = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True when the caller should abort, and False when it may go on. The prompt appears
    ''' only when checking is enabled, a model is loaded and it has unsaved changes.
    ''' </summary>
    Public Function IsDirtyCheck() As Boolean ' Ask Cancel/Yes/No
        On Error Resume Next ' To handle MSG window being closed
        If m_IsDirtyCheckEnabled AndAlso _
            Not IsNothing(m_model) AndAlso m_IsDirty Then
            Dim msg As Object
            ' The default button is No, so a default answer discards the changes.
            msg = IW_MsgBx(g_Text("frmMain_SaveChanges", vbCrLf & vbCrLf), MsgBoxStyle.YesNoCancel, , , MsgBoxResult.No)
            Select Case msg
                Case MsgBoxResult.Yes
                    ' An existing model file is overwritten in place; a failed save returns True,
                    ' so the caller aborts.
                    If FileExists(Prop_ModelFileName) Then Return Not Model_Save(Prop_ModelFileName)
                    ' When there is no file yet, a save dialog is shown. A cancelled dialog
                    ' returns False, which Not turns into True, so the caller aborts.
                    Return CBool(Not Model_SaveDialog(Prop_ModelFileName))
                Case MsgBoxResult.No ' Discard changes
                    Return Nothing
                Case MsgBoxResult.Cancel
                    Return True
            End Select
        Else
            Return Nothing
        End If
    End Function

    '1.xx
    <DispId(264)> _
    Public Property Model_IsDirtyCheckEnabled() As Boolean
        Get
            Return Me.m_IsDirtyCheckEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_IsDirtyCheckEnabled = Value
        End Set
    End Property

    <DispId(265)> _
    Public Function Model_IsLoaded() As Boolean
        Model_IsLoaded = Not IsNothing(m_model)
    End Function


    ''' <summary>
    ''' Alias for m_model used in the With blocks of the property setters. When no model is loaded,
    ''' those setters fail on member access and jump to Done without changing anything.
    ''' </summary>
    Private ReadOnly Property iwm() As iwModel
        Get
            On Error Resume Next
            Return m_model
        End Get
    End Property

    ''' <summary>
    ''' Set by Model_New and by property setters when a value actually changes; cleared after a
    ''' successful open or save.
    ''' </summary>
    Private m_IsDirty As Boolean = False
    Private m_IsDirtyCheckEnabled As Boolean = True
#End Region

#Region "Model Properties"
    <DispId(513)> _
    Public Property Prop_PasswordOpen() As String
        Get
            On Error Resume Next
            If m_model Is Nothing Then Return ""
            ' A password that was never set reads as an empty string rather than Nothing.
            If m_model.m_PasswordOpen Is Nothing Then Return ""
            Return m_model.m_PasswordOpen
        End Get
        Set(ByVal Value As String)
            On Error GoTo Done
            With iwm
                ' The model is marked dirty only when the value differs, so writing the same value
                ' back leaves the flag alone.
                If Value <> .m_PasswordOpen Then
                    .m_PasswordOpen = Value
                    m_IsDirty = True
                End If
            End With
Done:
        End Set
    End Property

    <DispId(514)> _
    Public Property Prop_PasswordModify() As String
        Get
            On Error Resume Next
            If m_model Is Nothing Then Return ""
            If m_model.m_PasswordModify Is Nothing Then Return ""
            Return m_model.m_PasswordModify
        End Get
        Set(ByVal Value As String)
            On Error GoTo Done
            With iwm
                If Value <> .m_PasswordModify Then
                    .m_PasswordModify = Value
                    m_IsDirty = True
                End If
            End With
Done:
        End Set
    End Property
    ''' <summary>
    ''' With no model loaded, the getter's error is skipped and the property yields its default
    ''' value.
    ''' </summary>
    <DispId(515)> _
    Public Property Prop_LogFileName() As String
        Get
            On Error Resume Next
            Return m_model.m_LogFile
        End Get
        Set(ByVal Value As String)
            On Error GoTo Done
            With iwm
                If Value <> .m_LogFile Then
                    .m_LogFile = Value
                    m_IsDirty = True
                End If
            End With
Done:
        End Set
    End Property
    <DispId(516)> _
    Public Property Prop_ModelFileName() As String
        Get
            On Error Resume Next
            If m_model Is Nothing Then Return Nothing
            Return m_model.ModelFile
        End Get
        Set(ByVal Value As String)
            On Error GoTo Done
            ' With no model loaded, the access throws and the setter ends at Done without a
            ' change.
            If Value <> m_model.ModelFile Then
                m_model.ModelFile = Value
                m_IsDirty = True
            End If

Done:
        End Set
    End Property

    <DispId(517)> _
    Public Property Prop_ModelDescription() As String
        Get
            On Error Resume Next
            Return m_model.ModelDescription
        End Get
        Set(ByVal Value As String)
            On Error GoTo Done
            If Value <> m_model.ModelDescription Then
                m_model.ModelDescription = Value
                m_IsDirty = True
            End If
Done:
        End Set
    End Property

    <DispId(518)> _
    Public Property Prop_SourceFileName() As String
        Get
            On Error Resume Next
            Return m_model.Input.m_SourceFile
        End Get
        Set(ByVal Value As String)
            On Error GoTo Done
            ' Changes the source file of the model's input object. Running imports are not
            ' affected until Import_Init builds a new reader.
            With iwm.Input
                If Value <> .m_SourceFile Then
                    .m_SourceFile = Value
                    m_IsDirty = True
                End If
            End With
Done:
        End Set
    End Property


    <DispId(519)> _
    Public Property Prop_Filter() As String
        Get
            On Error Resume Next
            Return m_model.m_Where
        End Get
        Set(ByVal Value As String)
            On Error GoTo Done
            With iwm
                If Value <> .m_Where Then
                    .m_Where = Value
                    m_IsDirty = True
                End If
            End With
Done:
        End Set
    End Property

    <DispId(520)> _
    Public Property Prop_IgnoreConvWarnings() As Boolean
        Get
            On Error Resume Next
            Return m_model.m_IgnoreConvWarnings
        End Get
        Set(ByVal Value As Boolean)
            Try
                If Value <> m_model.m_IgnoreConvWarnings Then
                    m_model.m_IgnoreConvWarnings = Value
                    m_IsDirty = True
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Works on the output object late-bound, so any output type that has m_TableName works here.
    ''' On any failure, including no model, the getter returns the exception text rather than
    ''' Nothing.
    ''' </summary>
    <DispId(521)> _
    Public Property Prop_OutputTableName() As String
        Get
            Try
                Return CObj(m_model.Output).m_TableName
            Catch ex As Exception
                Return ex.ToString
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                CObj(m_model.Output).m_TableName = Value
            Catch ex As Exception
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Output kinds are checked in a fixed order, and the first one present supplies the value.
    ''' File outputs give their output or database file, and server outputs give their database
    ''' name.
    ''' </summary>
    <DispId(522)> _
    Public Property Prop_OutputDatabase() As String
        Get
            Try
                If m_model IsNot Nothing Then
                    If m_model.OutputAccess IsNot Nothing Then Return m_model.OutputAccess.m_DatabaseFile
                    If m_model.OutputExcel IsNot Nothing Then Return m_model.OutputExcel.m_OutputFile
                    If m_model.OutputFileDelim IsNot Nothing Then Return m_model.OutputFileDelim.m_OutputFile
                    If m_model.OutputFileHtml IsNot Nothing Then Return m_model.OutputFileHtml.m_OutputFile
                    If m_model.OutputFileSql IsNot Nothing Then Return m_model.OutputFileSql.m_OutputFile
                    If m_model.OutputFileXml IsNot Nothing Then Return m_model.OutputFileXml.m_OutputFile
                    If m_model.OutputMysql IsNot Nothing Then Return m_model.OutputMysql.m_Database
                    If m_model.OutputOracle IsNot Nothing Then Return m_model.OutputOracle.m_Database
                    If m_model.OutputSql IsNot Nothing Then Return m_model.OutputSql.m_Database
                End If
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
        Set(ByVal Value As String)
            Try
                If m_model IsNot Nothing Then
                    ' The setter uses the same order as the getter with ElseIf, so at most one
                    ' output object is updated.
                    If m_model.OutputAccess IsNot Nothing Then
                        m_model.OutputAccess.m_DatabaseFile = Value
                    ElseIf m_model.OutputExcel IsNot Nothing Then
                        m_model.OutputExcel.m_OutputFile = Value
                    ElseIf m_model.OutputFileDelim IsNot Nothing Then
                        m_model.OutputFileDelim.m_OutputFile = Value
                    ElseIf m_model.OutputFileHtml IsNot Nothing Then
                        m_model.OutputFileHtml.m_OutputFile = Value
                    ElseIf m_model.OutputFileSql IsNot Nothing Then
                        m_model.OutputFileSql.m_OutputFile = Value
                    ElseIf m_model.OutputFileXml IsNot Nothing Then
                        m_model.OutputFileXml.m_OutputFile = Value
                    ElseIf m_model.OutputMysql IsNot Nothing Then
                        m_model.OutputMysql.m_Database = Value
                    ElseIf m_model.OutputOracle IsNot Nothing Then
                        m_model.OutputOracle.m_Database = Value
                    ElseIf m_model.OutputSql IsNot Nothing Then
                        m_model.OutputSql.m_Database = Value
                    Else
                    End If
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property

    <DispId(523)> _
    Public Property Prop_OutputTableAction() As String
        Get
            Try
                If m_model IsNot Nothing Then
                    ' Values outside the four listed actions, and the no-model case, return
                    ' Nothing.
                    Select Case m_model.Output.TableAction
                        Case iwoBase.iwTableActionEnum.Append : Return "Append"
                        Case iwoBase.iwTableActionEnum.ConfirmDrop : Return "ConfirmDrop"
                        Case iwoBase.iwTableActionEnum.Drop : Return "Drop"
                        Case iwoBase.iwTableActionEnum.Empty : Return "Empty"
                    End Select
                End If
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
        Set(ByVal Value As String)
            Try
                If m_model IsNot Nothing Then
                    ' Only the first letter of the trimmed, upper-cased text counts. " drop" gives
                    ' "D" and maps to Drop, "confirm" maps to ConfirmDrop, and an unmatched letter
                    ' is ignored.
                    Select Case Left(Trim(UCase(Value)), 1)
                        Case "C" : m_model.Output.TableAction = iwoBase.iwTableActionEnum.ConfirmDrop
                        Case "D" : m_model.Output.TableAction = iwoBase.iwTableActionEnum.Drop
                        Case "E" : m_model.Output.TableAction = iwoBase.iwTableActionEnum.Empty
                        Case "A" : m_model.Output.TableAction = iwoBase.iwTableActionEnum.Append
                    End Select
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property

    <DispId(524)> _
    Public Property Prop_OutputRecordAction() As String
        Get
            Try
                If m_model IsNot Nothing Then
                    Select Case m_model.Output.RecordAction
                        Case iwoBase.iwRecordActionEnum.FirstUpdateThenInsert : Return "FirstUpdateThenInsert"
                        Case iwoBase.iwRecordActionEnum.Insert : Return "Insert"
                        Case iwoBase.iwRecordActionEnum.Update : Return "Update"
                    End Select
                End If
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
        Set(ByVal Value As String)
            Try
                If m_model IsNot Nothing Then
                    ' Matched by first letter as for table actions: "update" gives "U" and maps to
                    ' Update, and an unmatched letter leaves the action unchanged.
                    Select Case Left(Trim(UCase(Value)), 1)
                        Case "F" : m_model.Output.RecordAction = iwoBase.iwRecordActionEnum.FirstUpdateThenInsert
                        Case "I" : m_model.Output.RecordAction = iwoBase.iwRecordActionEnum.Insert
                        Case "U" : m_model.Output.RecordAction = iwoBase.iwRecordActionEnum.Update
                    End Select
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property

    Public Property Prop_Year1900Cutoff() As Integer
        Get
            On Error Resume Next
            Return m_model.Input.m_YY1900Cutoff
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo Done
            With iwm
                If Value <> .Input.m_YY1900Cutoff Then
                    ' Only a two-digit cutoff between 0 and 99 is stored; anything else is ignored
                    ' without an error.
                    If Value >= 0 And Value <= 99 Then
                        .Input.m_YY1900Cutoff = Value
                        m_IsDirty = True
                    End If
                End If
            End With
Done:
        End Set
    End Property

#End Region

#Region "Import"
    <DispId(769)> _
    Public Function Import_Run() As Integer
        On Error Resume Next
        ' A code of 2 means initialisation failed; otherwise the result is the error code reported
        ' by Import_Close.
        If Not Import_Init(True) Then Return 2
        Do While Import_FetchRow()
            ' Messages are processed between rows so the host UI stays responsive during a long
            ' import.
            Application.DoEvents()
        Loop
        Return Import_Close()
    End Function

    ''' <summary>
    ''' Prepares reading only: rows are fetched, but nothing is written, and callers read values
    ''' through the Field accessors.
    ''' </summary>
    <DispId(770)> _
    Public Function Import_Init() As Boolean
        Return Import_Init(False)
    End Function
    <DispId(771)> _
    Public Function Import_InitOutput() As Boolean
        Return Import_Init(True)
    End Function
    ''' <summary>
    ''' Any earlier run is closed first. The reader is then built from the model input, and when
    ''' UseOutput is set the output is initialised, its database opened and its table opened, in
    ''' that order. Any failing step closes the import and returns False. The running flag is set
    ''' only after every step has succeeded.
    ''' </summary>
    Public Function Import_Init(ByVal UseOutput As Boolean) As Boolean

        On Error Resume Next

        Import_Close()
        m_import = Nothing

        m_import = m_model.Input.CreateImportClass
        If Not m_import.importInit(m_model, False) Then
            Import_Close()
            Return False
        End If

        If UseOutput Then
            m_iwo = m_model.Output

            If m_iwo Is Nothing Then
                m_import.Log_Message("E0XX: Output not specified")
                ' This path returns without Import_Close; the reader initialised above stays open
                ' until the next Init or Close.
                Return False
            End If

            If Not m_iwo.Init(m_import) Then
                Import_Close()
                Return False
            End If

            If Not m_iwo.DatabaseOpen Then
                Import_Close()
                Return False
            End If

            If Not m_iwo.TableOpen() Then
                Import_Close()
                Return False
            End If

            Dim f As iwoBase_Field
            ' Fields marked Skip, or with no table column (TblColumn below 0), get a warning but
            ' do not stop the import.
            For Each f In m_import.DataFields
                If (f.Skip = True) Or (f.TblColumn < 0) Then
                    m_import.Log_Message(g_Text("warnFieldNotFound", f.Name))
                End If
            Next
        Else
            m_iwo = Nothing
        End If

        ' Usage counters are kept only when a client type is set, usage checks are not inhibited,
        ' and the AutoUsage preference is on.
        If SW_ClientType Then
            If g_InhibitVercheckAndUsage = False Then
                If SW_PrefBool("AutoUsage") Then
                    Dim x As String
                    x = "SOFTWARE\vendor.example\Import Wizard 2019\Stat"
                    Dim k As RegistryKey
                    k = Registry.CurrentUser.OpenSubKey(x, True)
                    If (k Is Nothing) Then k = Registry.CurrentUser.CreateSubKey(x)

                    Dim d As String
                    d = k.GetValue("D")
                    ' The first-use date is written once; later runs find "D" already set.
                    If d = "" Then k.SetValue("D", Format(Now, "yyyy-MM-dd"))

                    Dim i As Integer
                    ' A missing counter reads as Nothing, which CInt turns into 0, so the first
                    ' run stores 1. Input and output each have a counter named by their StatName.
                    i = CInt(k.GetValue(m_model.Input.StatName))
                    k.SetValue(m_model.Input.StatName, i + 1)

                    i = CInt(k.GetValue(m_model.Output.StatName))
                    k.SetValue(m_model.Output.StatName, i + 1)

                    'Meters
                    If (g_AddinAppAccess IsNot Nothing) Then
                        i = CInt(k.GetValue("PA"))
                        k.SetValue("PA", i + 1)
                    ElseIf (g_AddinAppExcel IsNot Nothing) Then
                        i = CInt(k.GetValue("PX"))
                        k.SetValue("PX", i + 1)
                    Else
                        i = CInt(k.GetValue("PE"))
                        k.SetValue("PE", i + 1)
                    End If

                End If
            End If
        End If

        m_ImportRunning = True
        Return True
    End Function

    <DispId(772)> _
    Public Function Import_FetchRow() As Boolean
        On Error Resume Next
        ' Returns False once the import has been closed or never started, so a fetch loop ends
        ' cleanly.
        If Not m_ImportRunning Then Return Nothing
        If m_import Is Nothing Then Return Nothing
        If m_import.ImportFetchRow Then
            ' Each fetched row goes to the output writer only when the import was initialised with
            ' output.
            If m_iwo IsNot Nothing Then m_iwo.RecordProcess()
            Return True
        Else
            ' At the end of the data the import closes itself, so callers of the loop need not
            ' call Import_Close for cleanup.
            Import_Close()
            Return Nothing
        End If
    End Function

    <DispId(773)> _
    Public Function Import_Close() As Integer
        ' cleanup anyway
        On Error Resume Next
        ' The running flag is cleared first so that any further Import_FetchRow returns False.
        ' Resume Next lets every close step run even when the reader or writer is Nothing.
        m_ImportRunning = Nothing
        m_import.ImportClose()
        m_iwo.TableClose()
        m_iwo.DatabaseClose()
        Return m_import.m_ErrorCode
    End Function

    <DispId(774)> _
    Public Function Import_DialogCancel() As Boolean
        On Error Resume Next
        ' The stopwatch is paused while the user decides, so the time spent on the prompt is not
        ' counted in the import time.
        StopWatch_Stop()
        Dim yn As Boolean
        yn = IW_MsgBx(g_Text("frmMain_CancelImport"), MsgBoxStyle.YesNo) = MsgBoxResult.Yes
        StopWatch_Start()
        If yn Then
            Import_Close()
            ' The cancel warning is logged after closing, so it is in the message table that
            ' remains readable afterwards.
            m_import.Log_Message(g_Text("warnCanceled"))
        End If
        Return yn
    End Function

    <DispId(776)> _
    Public Function Import_RunDialog() As Integer
        ' Runs the import dialog with no owner form and outside command-line mode.
        Import_RunDialog = Import_ShowDialog(Nothing, False)
    End Function

    Public Function Import_ShowDialog(ByVal OwnerForm As System.Windows.Forms.Form, ByVal CommandLineMode As Boolean) As Integer
        Return frmImport.Dialog(Me, OwnerForm, CommandLineMode)
    End Function

#Region "Messaging"

    Public Function Import_Messages() As DataTable
        If m_import Is Nothing Then Return Nothing
        Return m_import.m_Messages
    End Function

    <DispId(777)> _
    Public Function Import_MessageCount() As Integer
        Try
            ' With no reader or message table, the count is 0.
            If (m_import Is Nothing) OrElse (m_import.m_Messages Is Nothing) OrElse (m_import.m_Messages.Rows Is Nothing) Then
                Return Nothing
            End If
            Return m_import.m_Messages.Rows.Count
        Catch ex As Exception
        End Try
    End Function

    <DispId(778)> _
    Public Function Import_MessageText(ByVal Index As Integer) As String
        Try
            If (m_import Is Nothing) OrElse (m_import.m_Messages Is Nothing) OrElse (m_import.m_Messages.Rows Is Nothing) Then
                Return Nothing
            End If
            ' Index is a zero-based row of the message table, read from its "Message" column; an
            ' index out of range returns Nothing.
            Return m_import.m_Messages.Rows.Item(Index)("Message")
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
#End Region

#Region "DataBuffer"

    <DispId(779)> _
    Public Function Import_FieldCount() As Integer
        Try
            If m_import Is Nothing Then Return Nothing
            ' DataFields is a zero-based array, so valid indexes run from 0 to this count minus 1.
            Return m_import.DataFields.Length
        Catch ex As Exception
        End Try
    End Function

    <DispId(780)> _
    Public Function Import_FieldName(ByVal Index As Integer) As String
        Try
            Return m_import.DataFields(Index).Name
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    <DispId(781)> _
    Public Function Import_FieldData(ByVal Index As Integer) As Object
        Try
            ' Holds the value for the row most recently fetched by Import_FetchRow; a bad index or
            ' no reader returns Nothing.
            Return m_import.DataFields(Index).Data
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    <DispId(782)> _
    Public Function Import_FieldType(ByVal Index As Integer) As String
        Try
            Return m_import.DataFields(Index).TblType
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
#End Region

#Region "Progress"
    Public Function Import_Progress() As Object
        On Error Resume Next
        ' Callers read the result by position: total record ID, file percent, file full, source
        ' file index, source file count, stopwatch lap, then the insert, update and drop counts
        ' from the writer.
        Return New Object() _
            {m_import.impvar_TotalRecordID _
            , m_import.ImportProgress_FilePercent _
            , m_import.impvar_FileFull _
            , m_import.impvar_SourceFileIndex _
            , m_import.impvar_SourceFileCount _
            , StopWatch_Lap _
            , m_iwo.m_ImportInsertCount _
            , m_iwo.m_ImportUpdateCount _
            , m_iwo.m_ImportDropCount _
            }
    End Function
#End Region

#Region "Working Objects"
    ''' <summary>
    ''' Friend so that the forms of the assembly share the same loaded model.
    ''' </summary>
    Friend m_model As iwModel
    ''' <summary>
    ''' Exist only between Import_Init and Import_Close; a new Init replaces both.
    ''' </summary>
    Private m_import As iwiBase_Import
    Private m_iwo As iwoBase
    Private m_ImportRunning As Boolean = False
#End Region

#End Region

#Region "Dialogs"
    <DispId(1025)> _
    Public Sub Dialog_Main()
        Try
            ' Shown modally and disposed once it closes; an exception is reported as text instead
            ' of reaching the COM caller.
            Dim d As New frmMain
            d.Init(Me)
            d.ShowDialog()
            d.Dispose()
        Catch ex As Exception
            g_MsgBx(ex.ToString)
        End Try
    End Sub

    <DispId(1026)> _
    Public Sub Dialog_ViewTable()
        Try
            ' Does nothing when no model or no output is defined.
            If m_model Is Nothing Then Exit Sub
            If m_model.Output Is Nothing Then Exit Sub
            m_model.Output.Dialog_ViewTable()
        Catch ex As Exception
        End Try
    End Sub

    <DispId(1027)> _
    Public Sub Dialog_PasswordChange()
        Try
            frmPasswordChange.Dialog(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Single modeless main form kept between calls for add-in hosts.
    ''' </summary>
    Private aa As frmMain 'Addin

    Public Function Dialog_MainAddIn() As Integer
        Try
            ' A visible form is restored if minimised and brought to the front. A hidden one is
            ' disposed and rebuilt, so at most one instance exists. Returns 0 on success and 2 on
            ' error.
            If aa IsNot Nothing Then
                If aa.Visible Then
                    If (aa.WindowState = FormWindowState.Minimized) Then aa.WindowState = FormWindowState.Normal
                    aa.Activate()
                Else
                    aa.Dispose()
                    aa = New frmMain
                    aa.Init(Me)
                End If
            Else
                aa = New frmMain
                aa.Init(Me)
            End If

            aa.ShowStart()
            Return 0
        Catch ex As Exception
            IW_MsgBx(ex.ToString)
            Return 2
        End Try
    End Function

    <DispId(1028)> _
    Public Sub Dialog_Preferences()
        frmPreferences.Dialog()
    End Sub

    <DispId(1029)> _
    Public Sub Dialog_PreviewImport()
        Dialog_PreviewImport(Nothing)
    End Sub
    Public Sub Dialog_PreviewImport(ByVal OwnerForm As System.Windows.Forms.Form)
        frmImportPreview.Dialog(m_model, OwnerForm)
    End Sub

    Public Shared Sub Dialog_FileEditor(ByVal filename As String)
        On Error Resume Next
        ' The Editor preference is a command line in which %1 is replaced by the expanded file
        ' name. myedit "%1" with file x gives myedit "x". If Shell fails, the full command is
        ' shown to the user.
        Dim s As String = Replace(SW_Prefs("Editor"), "%1", IW_ExpandEnviron(filename))
        Shell(s, AppWinStyle.NormalFocus)
        If Err.Number Then IW_MsgBx(g_Text("frmMain_ErrTextEditor") & vbCrLf & vbCrLf & s)
    End Sub

    ''' <summary>
    ''' A single selection returns that path. For several files, the files in the folder of the
    ''' first selection are listed with Dir.
    ''' </summary>
    Public Function Dialog_SourceFile(Optional ByRef title As String = "") As String
        On Error Resume Next
        Dim fds() As String

        Dim d As New OpenFileDialog
        With d
            If title = "" Then
                .Title = g_Text("frmMain_SelectSourceFile")
            Else
                .Title = title
            End If
            .Filter = "All Files (*.*)|*.*" & _
                      "|Text Files (*.txt)|*.txt"
            .FileName = ""
            .Multiselect = True
            .ShowDialog()
            fds = .FileNames
        End With
        d.Dispose()

        If fds Is Nothing Then Return Nothing
        If fds.Length = 1 Then Return fds(0)

        ' Multiselect
        Dim mypath As String
        mypath = New FileInfo(fds(0)).DirectoryName
        If Right(mypath, 1) <> "\" Then mypath = mypath & "\"
        Dim mask As String
        mask = mypath & "*.*"
        Dim fn As String
        fn = Dir(mask, vbNormal)

        Dim OnePath As Boolean
        OnePath = True

        ' As soon as a file in the folder is found that was not selected, the selected paths are
        ' returned joined by CRLF. With a.txt and b.txt chosen from a folder that also holds
        ' c.txt, the result is the two full paths on separate lines.
        Do While Len(fn) > 0
            Dim s As String
            For Each s In fds
                If s = (mypath & fn) Then
                    GoTo Found
                End If
            Next
            Return Join(fds, vbCrLf)
Found:
            fn = Dir()
        Loop

        ' If all files are in the same directory...
        Return mask

    End Function

#End Region

#Region "MRU"

    Public ReadOnly Property MRUFile(ByVal idx As Integer) As String
        Get
            Return MRU_GetFile(idx)
        End Get
    End Property

    Public ReadOnly Property MRUFileCount() As Integer
        Get
            Return MRU_GetFileCount()
        End Get
    End Property

    ''' <summary>
    ''' Called after each successful open or save, so the list follows the files actually used.
    ''' </summary>
    Public Sub MRUFileAdd(ByRef fn As String)
        MRU_SetFile(fn)
    End Sub

#End Region

#Region "Misc"
    ''' <summary>
    ''' Makes the model's folder the working directory, so relative paths in the model resolve
    ''' against it.
    ''' </summary>
    Private Sub SetPath()
        If m_model IsNot Nothing Then ChPath(FilePathOnly(m_model.ModelFile))
    End Sub
#End Region

End Class
