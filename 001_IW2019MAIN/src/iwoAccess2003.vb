' Writes imported rows into a table of an Access/Jet database through DAO, either in a file it
' opens or creates, or in the current database when running inside Access as an add-in. Calls run
' in order: DatabaseOpen (which runs any pre-import SQL), TableOpen (which may drop, create or
' empty the table), RecordInsert or RecordUpdate once per row, then TableClose and DatabaseClose
' (which runs any post-import SQL). TableOpen fills the state the row methods share: the dynaset
' recordset used for inserts, and the SQL fragments and per-column data classes used for updates.
' All settings live on the parent m_iwo and are edited through a property grid whose handlers map
' property tags to those fields.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

<System.Runtime.InteropServices.ComVisible(False)> Partial Friend Class iwoAccess2003
Inherits iwoAccessBase
    
    Private Const xStatName As String = "OA"
    Private Const xExt As String = ".mdb"
    Private Const xName As String = "Access Database"
    Private Const xProvider As String = "Microsoft.Jet.OLEDB.4.0"
    ''' <summary>
    ''' Display names for the AccessVersion combo, paired by position with xVersions; "Auto" maps to
    ''' 0.
    ''' </summary>
    Private Const xVersionNames As String = "Auto;Access 2003-2019 (version 11-16);Access XP (version 10);Access 2000 (version 9);Access 97 (version 8)"
    ''' <summary>
    ''' Version keys stored in m_iwo.m_AccessVersion; 0 falls to the Case Else in
    ''' DatabaseOpen_OpenAccessFile, which creates the file with the DAO default format.
    ''' </summary>
    Private xVersions As Object = New Object() {0, 11, 10, 9, 8}
    Private Const xError As String = "Microsoft Jet 4.0 is not installed, please download and install Jet 4.0 from www.microsoft.com"
    Private Const xFilter As String = "Access databases (*.mdb)|*.mdb|All Files (*.*)|*.*"
    Private Const Access_AcObjectType_acTable As Integer = 0
    Private Const Access_AcCloseSave_acSaveNo As Integer = 2
    Private m_dbengine As DAO.DBEngine
    Private m_ws As DAO.Workspace
    Private m_db As DAO.Database
    ''' <summary>
    ''' Set only after DatabaseOpen fully succeeds, and checked by DatabaseClose so post-import SQL
    ''' never runs against a database that failed to open.
    ''' </summary>
    Private m_db_opened As Boolean = False
    Private m_rs As DAO.Recordset
    Private m_ActionUpdate As Boolean
    Private m_ActionInsert As Boolean
    Private m_NameEscapePre As String
    Private m_NameEscapePost As String
    ''' <summary>
    ''' Number of filled entries in m_sqlUpdatePart: first one per export field (the SET list), then
    ''' one per key field (the WHERE list), followed by an empty terminator.
    ''' </summary>
    Private m_sqlUpdatePartCount As Integer
    Private m_sqlUpdatePart() As String
    Private m_sqlUpdateFieldIdx() As Integer
    Private m_SqlDateFormat As String
    Private m_SqlTextEscape As String
    ''' <summary>
    ''' Parallel to m_iwo.m_ExportFields and filled only when updating; FormatExportField reads it
    ''' to decide how each value is written into SQL.
    ''' </summary>
    Private m_ExportDataClass() As iwDataClassEnum
    Private Enum iwDataClassEnum
        Text = 1
        Numeric = 2
        [Date] = 3
    End Enum
    
    Friend Sub New(ByVal parent As iwoAccess)
        m_iwo = parent
    End Sub
    
    Friend Overrides Function StatName() As String
        Return xStatName
    End Function
    
    Private ReadOnly Property Username() As String
        Get
            ' An empty username falls back to "Admin", the default Jet account, so unsecured
            ' databases open without credentials.
            If m_iwo.m_Username = "" Then
                Username = "Admin"
            Else
                Username = m_iwo.m_Username
            End If
        End Get
    End Property
    
    Private ReadOnly Property DatabaseFile() As String
        Get
            ' The stored path is passed through IW_ExpandEnviron on every read, while the raw
            ' setting stays in m_iwo.m_DatabaseFile for the property grid.
            Return IW_ExpandEnviron(m_iwo.m_DatabaseFile)
        End Get
    End Property
    
    Public Overrides Function ToString() As String
        Return xName
    End Function
    
    Friend Overrides Function Capabilities() As iwoBase.CapabilitiesEnum
        Return iwoBase.CapabilitiesEnum.All
    End Function
    
    Friend Overrides Sub Dialog_ViewTable()
        Try
            ' Outside Access the table is shown in a grid read through the Jet OLE DB provider;
            ' inside Access it is shown in an Access table view.
            If (g_AddinAppAccess Is Nothing) Then
                Call frmTableViewer.DialogOleDb($"Provider=Microsoft.Jet.OLEDB.4.0;Data Source={DatabaseFile}", m_iwo.m_TableName)
            Else
                ' Closes any open view of the table without saving design changes, then opens it
                ' again so the view shows the current contents.
                g_AddinAppAccess.DoCmd.Close(Access_AcObjectType_acTable, m_iwo.m_TableName, Access_AcCloseSave_acSaveNo)
                g_AddinAppAccess.DoCmd.OpenTable(m_iwo.m_TableName)
            End If
        Catch ex As Exception
            MsgBox($"View Table Failed: {ex.Message}")
        End Try
    End Sub
    
    Friend Overrides Sub SetDefaults(ByVal name As String)
        m_iwo.m_TableName = name
        ' A name such as "Orders" gives table "Orders" and file "Orders.mdb".
        m_iwo.m_DatabaseFile = name & xExt
    End Sub
    
    Friend Overrides Function DatabaseOpen() As Boolean
        ' Errors are suppressed here; failure is reported only through the False return from the
        ' helper or a missing CurrentDb.
        On Error Resume Next
        
        m_db_opened = False
        
        If (g_AddinAppAccess Is Nothing) Then
            If Not DatabaseOpen_OpenAccessFile() Then
                Return False
            End If
        Else
            'Access Addin
            m_ws = Nothing
            m_db = g_AddinAppAccess.CurrentDb
            If (m_db Is Nothing) Then Return False
        End If
        
        ' Runs before m_db_opened is set, so pre-import SQL failures are logged by ExecuteSql but
        ' don't stop the open.
        If m_iwo.m_PreImportSQL <> "" Then ExecuteSql(m_iwo.m_PreImportSQL)
        
        m_db_opened = True
        Return True
    End Function
    
    Private Function DatabaseOpen_OpenAccessFile() As Boolean
        Dim Temp As String
        
        If Trim(DatabaseFile) = "" Then
            m_iwo.m_import.Log_Message(g_Text("errDbConnect") & " Output database filename not specified.")
            Return False
        End If
        
        ' From here on every DAO error is suppressed, so each step is followed by an explicit
        ' check of Err or of a result.
        On Error Resume Next
        
        Temp = ""
        m_dbengine = New DAO.DBEngine
        ' If the DAO engine can't be created, Temp stays empty under Resume Next, and that is
        ' taken as Jet not being installed.
        Temp = m_dbengine.Version
        If Temp = "" Then
            m_iwo.m_import.Log_Message(g_Text("errDbConnect") & " " & xError)
            Return False
        End If
        ' An unnamed Jet workspace is created with the configured credentials; a bad username or
        ' password shows up in Err here.
        m_ws = m_dbengine.CreateWorkspace("", Username, m_iwo.m_Password, DAO.WorkspaceTypeEnum.dbUseJet)
        If Err.Number Then
            m_iwo.m_import.Log_Message(g_Text("errDbConnect") & " " & Err.Description)
            Return False
        End If
        ' A missing file is created in the format picked by m_AccessVersion: 8 gives dbVersion30,
        ' 9 to 11 give dbVersion40, 7 gives dbVersion20, and 0 or any other value uses DAO's
        ' default format.
        If Not FileExists(DatabaseFile) Then
            Select Case m_iwo.m_AccessVersion
                Case 7
                    m_db = m_ws.CreateDatabase(DatabaseFile, ";LANGID=0x0409;CP=1252;COUNTRY=0", DAO.DatabaseTypeEnum.dbVersion20)
                Case 8
                    m_db = m_ws.CreateDatabase(DatabaseFile, ";LANGID=0x0409;CP=1252;COUNTRY=0", DAO.DatabaseTypeEnum.dbVersion30)
                Case 9, 10, 11
                    m_db = m_ws.CreateDatabase(DatabaseFile, ";LANGID=0x0409;CP=1252;COUNTRY=0", DAO.DatabaseTypeEnum.dbVersion40)
                Case else
                    m_db = m_ws.CreateDatabase(DatabaseFile, ";LANGID=0x0409;CP=1252;COUNTRY=0")
            End Select
        Else
            ' An existing file is opened shared and writable, with m_ConnectStringDao passed as
            ' the DAO connect string.
            m_db = m_ws.OpenDatabase(DatabaseFile, False, False, m_iwo.m_ConnectStringDao)
        End If
        If Err.Number <> 0 Then
            m_iwo.m_import.Log_Message(g_Text("errDbConnect") & " " & Err.Description)
            Return False
        End If
        Return True
    End Function
    
    Friend Overrides Function TableExists() As Boolean
        Dim Temp As DAO.TableDef
        
        On Error Resume Next
        
        ' Looking the table up by name raises 3265 when it's absent; any other error, or none, is
        ' treated as the table existing.
        Temp = m_db.TableDefs(m_iwo.m_TableName)
        If Err.Number = 3265 Then
            Return False 'table doesn't exist
        End If
        Return True 'Table exists
    End Function
    
    Friend Overrides Sub TableDrop()
        On Error Resume Next
        
        m_db.TableDefs.Delete(m_iwo.m_TableName)
        ' Delete errors are suppressed, so success is judged by checking again whether the table
        ' still exists.
        If TableExists() Then m_iwo.m_import.Log_Message(g_Text("warnDropFailed"))
    End Sub
    
    Friend Overrides Function TableOpen() As Boolean
        Dim Temp As DAO.TableDef
        Dim Fields() As String
        Dim i As Integer
        Dim fld As iwoBase_Field
        
        On Error Resume Next
        
        TableOpen = False
        ' With the drop action, an existing table is removed only after the user confirms;
        ' declining makes TableOpen return False.
        If m_iwo.ActionDrop Then
            If TableExists Then
                If Not m_iwo.ConfirmDrop Then Exit Function
                TableDrop()
            End If
        End If
        ' A 3265 here means the table is missing, so it is created from m_iwo.m_Fields and looked
        ' up again; a second failure ends TableOpen with False.
        Temp = m_db.TableDefs(m_iwo.m_TableName)
        If Err.Number = 3265 Then
            Temp = Nothing 'table doesn't exist
            'create the table
            If Not TableCreate() Then Exit Function
            Err.Clear()
            Temp = m_db.TableDefs(m_iwo.m_TableName)
            'see if the table exists now, If not exit with failure
            If Temp Is Nothing Or Err.Number = 3265 Then
                Exit Function
            End If
        End If
        ' Column names are collected in table order and passed to ExportFieldsInit, which links
        ' export fields to table columns; a False from it aborts the open.
        ReDim Fields(Temp.Fields.Count - 1)
        For i = 0 To Temp.Fields.Count - 1
            Fields(i) = Temp.Fields(i).Name
        Next
        If Not m_iwo.ExportFieldsInit(Fields) Then Exit Function
        Err.Clear()
        ' The dynaset recordset stays open until TableClose and is what RecordInsert adds rows to;
        ' dbSeeChanges is passed to the open and to the later DELETE.
        m_rs = m_db.OpenRecordset(m_iwo.m_TableName, DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbSeeChanges)
        If Err.Number Then
            m_iwo.m_import.Log_Message(g_Text("errTableConnect") & " " & Err.Description)
            Exit Function
        End If
        ' The table is emptied only after the recordset opens; a failed DELETE is logged as a
        ' warning and the import continues.
        If m_iwo.ActionEmpty Then
            'Empty
            m_db.Execute("DELETE FROM [" & m_iwo.m_TableName & "]", DAO.RecordsetOptionEnum.dbSeeChanges)
            If Err.Number Then
                m_iwo.m_import.Log_Message(g_Text("warnEmptyFailed", m_iwo.m_TableName) & " " & Err.Description)
            End If
        End If
        If m_iwo.ActionUpdate Then
            'Construct SQL for Updating records
            
            m_SqlDateFormat = "\#mm\/dd\/yyyy hh\:nn\:ss\#" 'Dates are in format #MM/DD/YYYY HH:nn:SS#
            m_SqlTextEscape = "'" 'Single Quotes are escaped using single quote
            m_NameEscapePre = "["
            m_NameEscapePost = "]"
            m_sqlUpdatePartCount = 0
            ' Each array holds 2 × ExportFieldCount + 1 entries, which fits the SET parts, the
            ' key-field parts and the empty terminator as long as there are no more key fields
            ' than export fields.
            ReDim m_sqlUpdatePart(2 * m_iwo.m_ExportFieldCount)
            ReDim m_sqlUpdateFieldIdx(2 * m_iwo.m_ExportFieldCount)
            
            i = 0
            ' For export fields a, b, c in table T, parts 0 to 2 become "UPDATE [T] SET [a]=", ",
            ' [b]=" and ", [c]=", and RecordUpdate appends each formatted value after its part.
            m_sqlUpdatePart(i) = "UPDATE " & m_NameEscapePre & m_iwo.m_TableName & m_NameEscapePost & " SET " & m_NameEscapePre & m_iwo.m_ExportFields(i).Name & m_NameEscapePost & "="
            m_sqlUpdateFieldIdx(i) = i
            For i = 1 To m_iwo.m_ExportFieldCount - 1
                m_sqlUpdatePart(i) = ", " & m_NameEscapePre & m_iwo.m_ExportFields(i).Name & m_NameEscapePost & "="
                m_sqlUpdateFieldIdx(i) = i
            Next
            m_sqlUpdatePartCount = m_iwo.m_ExportFieldCount
            Dim FirstCriteria As Boolean = True
            ' Key fields follow the SET parts: the first gets " WHERE [key]" and later ones " AND
            ' [key]", with the comparison added per row by RecordUpdate so NULL keys can use IS
            ' NULL.
            For Each fld In m_iwo.m_UpdFields
                If FirstCriteria Then
                    m_sqlUpdatePart(m_sqlUpdatePartCount) = " WHERE " & m_NameEscapePre & fld.Name & m_NameEscapePost
                    FirstCriteria = False
                Else
                    m_sqlUpdatePart(m_sqlUpdatePartCount) = " AND " & m_NameEscapePre & fld.Name & m_NameEscapePost
                End If
                m_sqlUpdateFieldIdx(m_sqlUpdatePartCount) = i
                m_sqlUpdatePartCount = m_sqlUpdatePartCount + 1
            Next
            ' Empty terminator; RecordUpdate appends it after the last key part.
            m_sqlUpdatePart(m_sqlUpdatePartCount) = ""

            ReDim m_ExportDataClass(m_iwo.m_ExportFieldCount - 1)
            For i = 0 To m_iwo.m_ExportFieldCount - 1
                With m_iwo.m_ExportFields(i)
                    ' Each export column's DAO type decides how its values are written into the
                    ' UPDATE text: Numeric unquoted, Date as a #...# literal, Text quoted and
                    ' escaped.
                    Select Case m_rs.Fields(.TblColumn).Type
                        Case DAO.DataTypeEnum.dbByte, DAO.DataTypeEnum.dbDecimal, DAO.DataTypeEnum.dbLong, DAO.DataTypeEnum.dbSingle, _
                             DAO.DataTypeEnum.dbDouble, DAO.DataTypeEnum.dbInteger, DAO.DataTypeEnum.dbBigInt
                            m_ExportDataClass(i) = iwDataClassEnum.Numeric
                        Case DAO.DataTypeEnum.dbText, DAO.DataTypeEnum.dbMemo
                            m_ExportDataClass(i) = iwDataClassEnum.Text
                        Case DAO.DataTypeEnum.dbBoolean
                            ' Booleans and currency are classed as numbers, so they are written
                            ' unquoted.
                            m_ExportDataClass(i) = iwDataClassEnum.Numeric
                        Case DAO.DataTypeEnum.dbCurrency
                            m_ExportDataClass(i) = iwDataClassEnum.Numeric
                        Case DAO.DataTypeEnum.dbDate
                            m_ExportDataClass(i) = iwDataClassEnum.Date
                        Case DAO.DataTypeEnum.dbFloat
                            m_ExportDataClass(i) = iwDataClassEnum.Numeric
                        Case DAO.DataTypeEnum.dbNumeric
                            m_ExportDataClass(i) = iwDataClassEnum.Numeric
                        ' GUID and binary columns are written as quoted text.
                        Case DAO.DataTypeEnum.dbGUID
                            m_ExportDataClass(i) = iwDataClassEnum.Text
                        Case DAO.DataTypeEnum.dbBinary, DAO.DataTypeEnum.dbVarBinary
                            m_ExportDataClass(i) = iwDataClassEnum.Text
                        Case DAO.DataTypeEnum.dbLongBinary
                            m_ExportDataClass(i) = iwDataClassEnum.Text
                        Case DAO.DataTypeEnum.dbChar
                            m_ExportDataClass(i) = iwDataClassEnum.Text
                        Case DAO.DataTypeEnum.dbTime
                            m_ExportDataClass(i) = iwDataClassEnum.Date
                        Case DAO.DataTypeEnum.dbTimeStamp
                            m_ExportDataClass(i) = iwDataClassEnum.Date
                        ' Any unlisted type is quoted as text.
                        Case Else
                            'Assume text
                            m_ExportDataClass(i) = iwDataClassEnum.Text
                    End Select
                End With
            Next
        End If
        Return True
    End Function
    
    Friend Overrides Function TableCreate() As Boolean
        Dim Temp As DAO.TableDef
        Dim fld As iwoBase_Field

        Try
            'Create table
            Temp = m_db.CreateTableDef(m_iwo.m_TableName)
            If Not Temp.Updatable Then
                m_iwo.m_import.Log_Message(g_Text("errTableNotUpdateable", m_iwo.m_TableName))
                Return False
            End If
            For Each fld In m_iwo.m_Fields
                Try
                    ' The first letter of TblType picks the column type: "TL" gives a memo, other
                    ' "T" types and any unknown letter give 255-character text, "N" a double and
                    ' "D" a date.
                    Select Case UCase(fld.TblType(0))
                        Case "T"
                            If UCase(Left(fld.TblType, 2)) = "TL" Then
                                Temp.Fields.Append(Temp.CreateField(fld.Name, DAO.DataTypeEnum.dbMemo))
                            Else
                                Temp.Fields.Append(Temp.CreateField(fld.Name, DAO.DataTypeEnum.dbText, 255))
                            End If
                        Case "N"
                            Temp.Fields.Append(Temp.CreateField(fld.Name, DAO.DataTypeEnum.dbDouble))
                        Case "D"
                            Temp.Fields.Append(Temp.CreateField(fld.Name, DAO.DataTypeEnum.dbDate))
                        Case Else
                            Temp.Fields.Append(Temp.CreateField(fld.Name, DAO.DataTypeEnum.dbText, 255))
                    End Select
                Catch ex As Exception
                    ' A field that can't be created, such as one with an empty TblType, is logged
                    ' and skipped, and the table is still built with the remaining fields.
                    m_iwo.m_import.Log_Message(g_Text("warnFieldCreate", fld.Name) & " " & ex.Message)
                End Try
            Next
            m_db.TableDefs.Append(Temp)
            'tables doesn't update properly unless this is done.
            m_db.TableDefs.Refresh()
            Temp = Nothing
            ' Looking the new table up again means a table that didn't register lands in the Catch
            ' and returns False.
            Temp = m_db.TableDefs(m_iwo.m_TableName)
        Catch ex As Exception
            m_iwo.m_import.Log_Message(g_Text("errTableCreate", m_iwo.m_TableName) & " " & ex.Message)
            Return False
        End Try

        Try
            ' Lets the Access navigation pane show the new table when running as an add-in.
            If Not (g_AddinAppAccess Is Nothing) Then g_AddinAppAccess.RefreshDatabaseWindow()
        Catch ex As Exception
            'not fatal, and more likely to be an error in access than in this code
        End Try

        Return True
    End Function
    
    Friend Overrides Function RecordInsert() As Boolean
        Dim i As Integer
        Dim DidError As Boolean
        Dim ErrField As String
        Dim ErrData As Object
        
        ' Any error jumps to L0, which logs it and resumes at the statement after the one that
        ' failed.
        On Error GoTo L0
        
        'Prepare for error handling
        'this will be changed to the failing field number if an error occurs
        i = -1
        m_rs.AddNew()
        
        For i = 0 To m_iwo.m_ExportFieldCount - 1
            With m_iwo.m_ExportFields(i)
                ' Null values are not assigned, so those columns keep whatever the new record
                ' holds by default.
                If Not (IsDBNull(.Data)) Then
                    m_rs.Fields(.TblColumn).Value = .Data
                End If
            End With
        Next i
        
        DidError = False
        ' If Update fails, L0 logs it and resumes at the Return, which then reports False.
        m_rs.Update()
        Return Not (DidError)

L0:
        DidError = True
        'Error Processing
        If i >= 0 And i < m_iwo.m_ExportFieldCount Then
            If Len(m_iwo.m_ExportFields(i).Name) > 0 Then
                ErrField = m_iwo.m_ExportFields(i).Name
                ErrData = m_iwo.m_ExportFields(i).Data
            End If
            m_iwo.m_import.Log_Message(g_Text("warnRecordAppend", Err.Description, ErrField, ErrData))
        Else
            m_iwo.m_import.Log_Message("W006: Error while adding record: " & Err.Description)
        End If

        ' Continues after the failing statement, so a bad field value doesn't stop the remaining
        ' fields from being set.
        Resume Next
    End Function
    
    Friend Overrides Function RecordUpdate() As Boolean
        Dim FieldIdx As Integer
        Dim DidError As Boolean
        Dim Temp As String = ""
        Dim TmpVal As String
        Dim i As Integer
        Dim ErrField As String
        Dim ErrData As Object

        On Error GoTo L0
        
        'Prepare for error handling
        'this will be changed to the failing field number if an error occurs
        FieldIdx = -1
        
        ' Builds the full statement row by row, e.g. parts plus values give "UPDATE [T] SET [a]=5,
        ' [b]='it''s' WHERE [id]=7".
        For i = 0 To m_iwo.m_ExportFieldCount - 1
            Temp = Temp & m_sqlUpdatePart(i) & FormatExportField(i)
        Next i
        For i = 0 To m_iwo.m_UpdFieldCount - 1
            ' Each key field is located in the export list so its value is formatted with that
            ' column's data class.
            TmpVal = FormatExportField(Array.IndexOf(m_iwo.m_ExportFields, m_iwo.m_UpdFields(i)))
            ' SQL "= NULL" never matches, so a null key value is compared with IS NULL instead.
            If TmpVal = "NULL" Then
                Temp = Temp & m_sqlUpdatePart(m_iwo.m_ExportFieldCount + i) & " IS NULL"
            Else
                Temp = Temp & m_sqlUpdatePart(m_iwo.m_ExportFieldCount + i) & "=" & TmpVal
            End If
        Next i
        ' After the loop i equals the key field count, so this appends the empty terminator that
        ' follows the key parts.
        Temp = Temp & m_sqlUpdatePart(m_iwo.m_ExportFieldCount + i)
        ' A formatting error raised by FormatExportField goes through L0, which sets DidError, so
        ' the statement isn't executed and False is returned.
        If DidError Then Return False
        m_db.Execute(Temp)
        ' Returns False when no row matched the key values, as well as on error.
        Return m_db.RecordsAffected >= 1
        
L0:
        DidError = True
        'Error Processing
        If FieldIdx >= 0 And FieldIdx < m_iwo.m_ExportFieldCount Then
            If Len(m_iwo.m_ExportFields(FieldIdx).Name) > 0 Then
                ErrField = m_iwo.m_ExportFields(FieldIdx).Name
                ErrData = m_iwo.m_ExportFields(FieldIdx).Data
            End If
            m_iwo.m_import.Log_Message(g_Text("warnRecordAppend", Err.Description, ErrField, ErrData))
        Else
            m_iwo.m_import.Log_Message("W006: Error while adding record: " & Err.Description)
        End If

        Resume Next
    End Function
    
    Friend Overrides Sub TableClose()
        ' Errors are ignored so closing is harmless when the recordset was never opened.
        On Error Resume Next
        
        m_rs.Close()
        m_rs = Nothing
    End Sub
    
    Friend Overrides Sub DatabaseClose()
        On Error Resume Next
        
        ' Post-import SQL runs before the database closes, and only when DatabaseOpen succeeded.
        If m_db_opened And m_iwo.m_PostImportSQL <> "" Then ExecuteSql(m_iwo.m_PostImportSQL)
        
        m_db_opened = False
        
        ' Each close is attempted in turn; under Resume Next a Nothing object or a failing close
        ' doesn't stop the rest of the cleanup.
        m_db.Close()
        m_db = Nothing
        
        m_ws.Close()
        m_ws = Nothing
        
        m_dbengine = Nothing
        If Not (g_AddinAppAccess Is Nothing) Then g_AddinAppAccess.RefreshDatabaseWindow()
    End Sub
    
    Private Sub ExecuteSql(ByVal sql As String)
        Try
            ' Failing SQL is logged as a warning with the statement text, and the error goes no
            ' further, so pre- and post-import SQL can't abort an import.
            If sql <> "" Then m_db.Execute(sql)
        Catch ex As Exception
            m_iwo.m_import.Log_Message(g_Text("warnExecuteSql", ex.Message, sql))
        End Try
    End Sub

    Private Function FormatExportField(ByVal i As Object) As String
        On Error GoTo L0
        
        Dim Temp As String
        Dim fld As iwoBase_Field
        
        fld = m_iwo.m_ExportFields(i)
        ' A DBNull value becomes the literal NULL, which RecordUpdate also checks for to switch
        ' key comparisons to IS NULL.
        If IsDBNull(fld.Data) Then
            Temp = "NULL"
        Else
            Select Case m_ExportDataClass(i)
            Case iwDataClassEnum.Numeric
                ' Str always uses a period as decimal separator and puts a leading space before
                ' positive numbers, which Trim removes: 3.5 gives " 3.5", then "3.5".
                Temp = Trim(Str(fld.Data))
            Case iwDataClassEnum.Date
                Temp = VB6.Format(fld.Data, m_SqlDateFormat)
            Case Else 'Text, memo and various string fields
                'Escape embedded quotes
                Temp = Replace(CStr(fld.Data), m_SqlTextEscape, m_SqlTextEscape & m_SqlTextEscape)
                ' Only used when a different escape character is configured; then plain single
                ' quotes are escaped with that character too.
                If m_SqlTextEscape <> "'" Then
                    'Escape embedded quotes
                    Temp = Replace(Temp, "'", m_SqlTextEscape & "'")
                End If
                'Escape in quotes
                Temp = "'" & Temp & "'"
            End Select
        End If
        fld = Nothing
        Return Temp
        
L0:
        ' Any formatting error is passed on to the caller instead of being written into the statement.
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Return "NULL"
    End Function
    
    Private Function FileExists(ByRef Filename As String) As Boolean
        On Error GoTo L0
        
        ' Nothing and empty names count as missing, and any error from Dir, such as a malformed
        ' path, also gives False.
        If Filename Is Nothing Or Filename = "" Then Return False
        
        Return Dir(Filename, vbNormal) <> ""
        
L0:
        Return False
    End Function
    
    Private Function GetTableNames() As String()
        Dim ws As DAO.Workspace = Nothing
        Dim db As DAO.Database = Nothing
        Dim tdef As DAO.TableDef
        Dim TableNames() As String
        Dim dbEngine As DAO.DBEngine
        Dim c As Integer
        
        Try
            'open the database
            dbEngine = New DAO.DBEngine
            ' Uses its own engine and workspace and opens the file read-only, so listing table
            ' names doesn't touch the connection used by the import.
            ws = dbEngine.CreateWorkspace("MainWS", Username, m_iwo.m_Password, DAO.WorkspaceTypeEnum.dbUseJet)
            db = ws.OpenDatabase(DatabaseFile, False, True, m_iwo.m_ConnectStringDao)
            
            ' Sized for every TableDef, then shrunk to the c non-system tables found; with none
            ' found the result is an empty array.
            ReDim TableNames(db.TableDefs.Count - 1)
            c = 0
            For Each tdef In db.TableDefs
                ' Tables with the dbSystemObject attribute are left out of the list.
                If (tdef.Attributes And DAO.TableDefAttributeEnum.dbSystemObject) = 0 Then
                    TableNames(c) = tdef.Name
                    c = c + 1
                End If
            Next
            ReDim Preserve TableNames(c - 1)
        Catch ex As Exception
            Throw ex
        Finally
            'close database here so it cannot error if closing after something else fails
            If Not db Is Nothing Then db.Close()
            If Not ws Is Nothing Then ws.Close()
        End Try

        Return TableNames
    End Function
    
    '------------- Property Grid functions ------------------------------------------------------------------------
    
    Friend Overrides Sub PropertyBag_Init()
        Dim p As PropertySpec
        Dim PropCategory As String
        
        m_iwo.m_PropertyBag = New PropertyBag
        AddHandler m_iwo.m_PropertyBag.GetValue, AddressOf Me.PropertyBag_GetValue
        AddHandler m_iwo.m_PropertyBag.SetValue, AddressOf Me.PropertyBag_SetValue
        
        ' The numeric prefixes make the category names sort in this order.
        PropCategory = "1. " & g_Text("propCat_Mandatory")
        ' The file setting is offered only outside Access, since the add-in always writes to the
        ' open database.
        If (g_AddinAppAccess Is Nothing) Then
            p = New PropertySpec("DatabaseFile", g_Text("propDatabaseFile"), GetType(String), PropCategory, "The Access database file.", "")
            m_iwo.m_PropertyBag.Properties.Add(p.FileOpenDialog_Setup("Select Access database", xFilter))
            ' Lets the user enter a file that doesn't exist yet; DatabaseOpen then creates it.
            p.m_FileDialog.CheckFileExists = False
        End If
        
        p = New PropertySpec("TableName", g_Text("propTableName"), GetType(String), PropCategory, "Output table name.", "")
        m_iwo.m_PropertyBag.Properties.Add(p.Combo_Setup(Nothing))
        ' The table-name combo gets its list through this handler, which reads the table names
        ' from the selected file.
        AddHandler p.Combo_GetValuesEvent, AddressOf PropGrid_EventHandlerGetTableNames
        
        ' Base properties shared by all outputs are added to the mandatory category.
        m_iwo.PropertyBag_Init_BASE(PropCategory)
        
        PropCategory = "2. " & g_Text("propCat_Security")
        
        p = New PropertySpec("Username", g_Text("propUsername"), GetType(String), PropCategory, "Workgroup username, leave empty for unsecured databases.", "")
        m_iwo.m_PropertyBag.Properties.Add(p)

        p = New PropertySpec("Password", g_Text("propPassword"), GetType(String), PropCategory, "Workgroup password, leave empty for unsecured databases.", "")
        m_iwo.m_PropertyBag.Properties.Add(p)

        
        PropCategory = "3. " & g_Text("propCat_Optional")
        
        p = New PropertySpec("ConnectString", g_Text("propConnectString"), GetType(String), PropCategory, g_Text("propConnectStringHelp"), "")
        m_iwo.m_PropertyBag.Properties.Add(p.EditDialog_Setup)

        p = New PropertySpec("AccessVersion", "Access Version", GetType(String), PropCategory, "If the database does not exist a new database with this Access version is created.", "")
        ' Shows the names from xVersionNames while storing the matching numbers from xVersions.
        m_iwo.m_PropertyBag.Properties.Add(p.ComboList_Setup(Split(xVersionNames, ";"), xVersions))

        p = New PropertySpec("PreImportSQL", g_Text("propPreImportSQL"), GetType(String), PropCategory, g_Text("propPreImportSQLHelp"), "")
        m_iwo.m_PropertyBag.Properties.Add(p.EditDialog_Setup)

        p = New PropertySpec("PostImportSQL", g_Text("propPostImportSQL"), GetType(String), PropCategory, g_Text("propPostImportSQLHelp"), "")
        m_iwo.m_PropertyBag.Properties.Add(p.EditDialog_Setup)
    End Sub
    
    Private Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        Dim v As Object = Nothing
        
        ' The base handler is asked first; only tags it doesn't handle are answered here.
        If m_iwo.PropertyBag_GetValue_BASE(sender, e) Then Exit Sub
        
        Select Case e.Property.Tag
            Case "DatabaseFile" : v = m_iwo.m_DatabaseFile
            Case "TableName" : v = m_iwo.m_TableName
            Case "ConnectString" : v = m_iwo.m_ConnectStringDao
            ' Converts the stored version number into the display name shown in the combo.
            Case "AccessVersion" : v = e.Property.Combo_Value(m_iwo.m_AccessVersion)
            Case "Username" : v = m_iwo.m_Username
            ' A set password is shown as a fixed mask, so its value and length never appear in the
            ' grid.
            Case "Password" : If m_iwo.m_Password = "" Then v = "" Else v = "**********"
            Case "WorkspaceFile" : v = m_iwo.m_WorkgroupFile
            Case "PreImportSQL" : v = m_iwo.m_PreImportSQL
            Case "PostImportSQL" : v = m_iwo.m_PostImportSQL
        End Select
        e.Value = v
    End Sub

    
    Private Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        Dim v As Object

        If m_iwo.PropertyBag_SetValue_BASE(sender, e) Then Exit Sub
        v = e.Value

        Select Case e.Property.Tag
            Case "DatabaseFile" : m_iwo.m_DatabaseFile = v
            Case "TableName" : m_iwo.m_TableName = v
            Case "ConnectString" : m_iwo.m_ConnectStringDao = v
            ' Converts the chosen display name back into its version number before storing it.
            Case "AccessVersion" : m_iwo.m_AccessVersion = e.Property.Combo_Key(v)
            Case "Username" : m_iwo.m_Username = v
            Case "Password" : m_iwo.m_Password = v
            Case "WorkspaceFile" : m_iwo.m_WorkgroupFile = v
            Case "PreImportSQL" : m_iwo.m_PreImportSQL = v
            Case "PostImportSQL" : m_iwo.m_PostImportSQL = v
        End Select
    End Sub

    Friend Sub PropGrid_EventHandlerGetTableNames(ByVal ps As PropertySpec)
        Try
            ' Any error opening the file or reading its tables is shown in a message box instead
            ' of reaching the property grid.
            ps.Combo_Setup(GetTableNames())
        Catch ex As Exception
            MsgBox(g_Text("frmMain_ErrDbOpen", "[" & ex.Source & "] " & ex.Message), , g_SoftwareName)
        End Try
    End Sub
    
End Class
