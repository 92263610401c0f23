' Writes imported records into a Microsoft Access table through DAO. It uses either a database
' file opened with its own DBEngine and workspace, or, when g_AddinAppAccess is set, the database
' current in the hosting Access instance. Calls are expected in this order: DatabaseOpen, then
' TableOpen, then RecordInsert or RecordUpdate for each record, then TableClose and DatabaseClose.
' The shared m_db and m_rs, and the update SQL pieces built in TableOpen, carry state between
' them. TableOpen may drop, create or empty the table, and for updates it pre-splits an UPDATE
' statement that RecordUpdate fills with literals from FormatExportField, while the remaining
' members feed a property grid and its table-name combo.
Option Compare Binary
Option Explicit On

Imports DAO = Microsoft.Office.Interop.Access.Dao
Imports Microsoft.VisualBasic.Compatibility

<System.Runtime.InteropServices.ComVisible(False)> _
Partial Friend Class iwoAccess2007
    Inherits iwoAccessBase

    ''' <summary>
    ''' Shadows hides any base member of the same name, so code in this class reads these values.
    ''' </summary>
    Private Shadows Const xStatName As String = "O7"
    ''' <summary>
    ''' SetDefaults appends this extension to build the database file name.
    ''' </summary>
    Private Shadows Const xExt As String = ".mdb"
    Private Shadows Const xName As String = "Access Database"
    Private Shadows Const xProvider As String = "Microsoft.ACE.OLEDB.12.0"
    ''' <summary>
    ''' Display names for the AccessVersion combo. After splitting on ";", each name pairs by
    ''' position with xVersions, so "Auto" maps to 0 and "Access 97 (v8 .mdb)" at index 5 maps to 8.
    ''' </summary>
    Private Shadows Const xVersionNames As String = "Auto;" & _
                                                    "Access 2007-2019 (v12-v16 .accdb);" & _
                                                    "Access 2003 (v11 .mdb);" & _
                                                    "Access XP (v10 .mdb);" & _
                                                    "Access 2000 (v9 .mdb);" & _
                                                    "Access 97 (v8 .mdb)"
    ''' <summary>
    ''' Version numbers matched by index to xVersionNames; both lists hold six entries and must stay
    ''' in step.
    ''' </summary>
    Private xVersions As Object = New Object() {0, 12, 11, 10, 9, 8}
    ''' <summary>
    ''' Logged when a new DBEngine reports no version, meaning the DAO engine could not be created.
    ''' </summary>
    Private Shadows Const xError As String = _
            "Access 2007 Database Engine is not installed, please download " & _
            "and install ""2007 Office System Driver: Data Connectivity " & _
            "Components"" from www.microsoft.com"
    ''' <summary>
    ''' File dialog filter for the DatabaseFile property; the .mdb entry comes first, so it is the
    ''' one selected initially.
    ''' </summary>
    Private Const xFilter As String = _
        "Access databases (*.mdb)|*.mdb|" & _
        "Access 2007 databases (*.accdb)|*.accdb|" & _
        "All Files (*.*)|*.*"

    ''' <summary>
    ''' Numeric values of the Access acTable object type and acSaveNo close option, passed to
    ''' DoCmd.Close in Dialog_ViewTable.
    ''' </summary>
    Private Const Access_AcObjectType_acTable As Integer = 0
    Private Const Access_AcCloseSave_acSaveNo As Integer = 2

    ''' <summary>
    ''' Engine and workspace are set only when a file is opened directly; in the add-in m_ws stays
    ''' Nothing and m_db is the host's current database.
    ''' </summary>
    Private m_dbengine As DAO.DBEngine
    Private m_ws As DAO.Workspace
    Private m_db As DAO.Database
    ''' <summary>
    ''' Set only after DatabaseOpen fully succeeds; DatabaseClose runs the post-import SQL only
    ''' while it is True.
    ''' </summary>
    Private m_db_opened As Boolean = False
    ''' <summary>
    ''' Dynaset over the target table, opened in TableOpen and used by RecordInsert to append rows.
    ''' </summary>
    Private m_rs As DAO.Recordset

    Private m_ActionUpdate As Boolean
    Private m_ActionInsert As Boolean

    ''' <summary>
    ''' Decides how FormatExportField writes a value as a SQL literal: Numeric unquoted, Date
    ''' between # signs, Text in single quotes.
    ''' </summary>
    Private Enum iwDataClassEnum
        Text = 1
        Numeric = 2
        [Date] = 3
    End Enum

    ''' <summary>
    ''' Update state, filled by TableOpen only when the update action is on. m_sqlUpdatePart holds
    ''' the fixed SQL placed before each value: first the SET parts in export-field order, then one
    ''' WHERE/AND part per key field, then an empty terminator.
    ''' </summary>
    Private m_NameEscapePre As String
    Private m_NameEscapePost As String
    Private m_sqlUpdatePartCount As Integer
    Private m_sqlUpdatePart() As String
    Private m_sqlUpdateFieldIdx() As Integer
    Private m_SqlDateFormat As String
    Private m_SqlTextEscape As String
    ''' <summary>
    ''' Literal class for each export field, derived from the recordset column's DAO type and
    ''' indexed like m_iwo.m_ExportFields.
    ''' </summary>
    Private m_ExportDataClass() As iwDataClassEnum

    ''' <summary>
    ''' Keeps the owning iwoAccess, whose fields hold every setting read and written here.
    ''' </summary>
    Friend Sub New(ByVal parent As iwoAccess)
        MyBase.New()
        m_iwo = parent
    End Sub

    Friend Overrides Function StatName() As String
        Return xStatName
    End Function

    ''' <summary>
    ''' An empty username falls back to "Admin", the default account of unsecured Jet/ACE databases.
    ''' </summary>
    Private ReadOnly Property Username() As String
        Get
            If m_iwo.m_Username = "" Then
                Return "Admin"
            Else
                Return m_iwo.m_Username
            End If
        End Get
    End Property

    ''' <summary>
    ''' The stored path is passed through IW_ExpandEnviron on every read, so the raw setting in
    ''' m_iwo stays unexpanded.
    ''' </summary>
    Private ReadOnly Property DatabaseFile() As String
        Get
            Return IW_ExpandEnviron(m_iwo.m_DatabaseFile)
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return xName
    End Function

    Friend Overrides Function Capabilities() As iwoBase.CapabilitiesEnum
        Return iwoBase.CapabilitiesEnum.All
    End Function

    ''' <summary>
    ''' Outside Access, the table is shown in a viewer over an ACE OLE DB connection to the file.
    ''' Inside Access, the table is closed without saving and reopened in the host so the datasheet
    ''' is opened anew. Any failure is only reported in a message box.
    ''' </summary>
    Friend Overrides Sub Dialog_ViewTable()
        Try
            If g_AddinAppAccess Is Nothing Then
                frmTableViewer.DialogOleDb( _
                        "Provider=Microsoft.ACE.OLEDB.12.0;" & _
                        "Data Source=" & DatabaseFile, _
                        m_iwo.m_TableName)
            Else
                g_AddinAppAccess.DoCmd.Close(Access_AcObjectType_acTable, _
                    m_iwo.m_TableName, Access_AcCloseSave_acSaveNo)
                g_AddinAppAccess.DoCmd.OpenTable(m_iwo.m_TableName)
            End If
        Catch exc As Exception
            MsgBox("View Table Failed: " & exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Names both table and file after the given name; for example, "Orders" gives table Orders in
    ''' Orders.mdb.
    ''' </summary>
    Friend Overrides Sub SetDefaults(ByVal name As String)
        m_iwo.m_TableName = name
        m_iwo.m_DatabaseFile = name & xExt
    End Sub

    ''' <summary>
    ''' Returns True only when a database is available. Pre-import SQL runs afterwards, and its
    ''' errors are logged by ExecuteSql without failing the open.
    ''' </summary>
    Friend Overrides Function DatabaseOpen() As Boolean
        ' Errors are not raised here; failure is detected through the result of
        ' DatabaseOpen_OpenAccessFile and the Nothing check on m_db.
        On Error Resume Next

        'Open in Access --------------------------------------------------------
        m_db_opened = False
        If g_AddinAppAccess Is Nothing Then
            If (Not DatabaseOpen_OpenAccessFile()) Then
                Return False
            End If
        Else
            ' The host owns the workspace, so none is kept; DatabaseClose's m_ws.Close then fails
            ' silently under its own Resume Next.
            m_ws = Nothing
            m_db = g_AddinAppAccess.CurrentDb()
            If (m_db Is Nothing) Then
                Return False
            End If
        End If

        'Execute preimport SQL statement
        If (m_iwo.m_PreImportSQL <> "") Then
            ExecuteSql(m_iwo.m_PreImportSQL)
        End If

        ' Set last, so a failed open never triggers post-import SQL in DatabaseClose.
        m_db_opened = True
        Return True
    End Function

    ''' <summary>
    ''' Creates a DAO engine and a Jet workspace with the configured credentials. It then opens the
    ''' file if it exists, or creates it in the format chosen by AccessVersion. Each failure is
    ''' logged with the errDbConnect text and returns False.
    ''' </summary>
    Private Function DatabaseOpen_OpenAccessFile() As Boolean
        If (Trim(DatabaseFile) = "") Then
            m_iwo.m_import.Log_Message( _
                g_Text("errDbConnect") & " Output database filename " & _
                "not specified.")
            Return False
        End If

        ' From here on, errors are checked through Err.Number instead of being raised.
        On Error Resume Next
        Dim AccessVersion As String = ""
        m_dbengine = New DAO.DBEngine
        ' If the engine could not be created, m_dbengine is Nothing and reading Version fails
        ' silently, leaving AccessVersion empty.
        AccessVersion = m_dbengine.Version
        If (AccessVersion = "") Then
            m_iwo.m_import.Log_Message( _
                g_Text("errDbConnect") & " " & xError)
            Return False
        End If

        m_ws = m_dbengine.CreateWorkspace("", _
            Username, m_iwo.m_Password, DAO.WorkspaceTypeEnum.dbUseJet)
        If (Err.Number <> 0) Then
            m_iwo.m_import.Log_Message( _
                g_Text("errDbConnect") & " " & Err.Description)
            Return False
        End If

        ' A missing file is created with the same fixed locale string in every case, and the
        ' AccessVersion setting picks the DAO format. 0 ("Auto") and any unlisted number fall to
        ' Case Else, where the format argument is passed as missing.
        If (Not FileExists(DatabaseFile)) Then
            Select Case m_iwo.m_AccessVersion
                ' Version 7 is not offered in the AccessVersion combo but is still mapped, to
                ' dbVersion20.
                Case 7
                    m_db = m_ws.CreateDatabase(DatabaseFile, _
                        ";LANGID=0x0409;CP=1252;COUNTRY=0", _
                        DAO.DatabaseTypeEnum.dbVersion20)
                Case 8 'Access 97
                    m_db = m_ws.CreateDatabase(DatabaseFile, _
                        ";LANGID=0x0409;CP=1252;COUNTRY=0", _
                        DAO.DatabaseTypeEnum.dbVersion30)
                Case 9, 10, 11  'Access 2000 XP 2003
                    m_db = m_ws.CreateDatabase(DatabaseFile, _
                        ";LANGID=0x0409;CP=1252;COUNTRY=0", _
                        DAO.DatabaseTypeEnum.dbVersion40)
                Case 12  'Access 2007
                    m_db = m_ws.CreateDatabase(DatabaseFile, _
                        ";LANGID=0x0409;CP=1252;COUNTRY=0", _
                        DAO.DatabaseTypeEnum.dbVersion120)
                Case Else
                    m_db = m_ws.CreateDatabase(DatabaseFile, _
                        ";LANGID=0x0409;CP=1252;COUNTRY=0", _
                        Reflection.Missing.Value)
            End Select
        Else
            ' Existing files are opened non-exclusive and writable, with the configured DAO
            ' connect string.
            m_db = m_ws.OpenDatabase(DatabaseFile, _
                False, False, m_iwo.m_ConnectStringDao)
        End If

        ' Catches any error left by CreateDatabase or OpenDatabase.
        If (Err.Number <> 0) Then
            m_iwo.m_import.Log_Message( _
                g_Text("errDbConnect") & " " & Err.Description)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Looks the table up by name. Only error 3265, DAO's item-not-found error, counts as missing,
    ''' so any other lookup error still reports the table as existing.
    ''' </summary>
    Friend Overrides Function TableExists() As Boolean
        On Error Resume Next
        Dim x As DAO.TableDef

        x = m_db.TableDefs(m_iwo.m_TableName)
        If (Err.Number = 3265) Then 'Table not found
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Deletion errors are ignored; the table is looked up again, and a warning is logged if it is
    ''' still there.
    ''' </summary>
    Friend Overrides Sub TableDrop()
        On Error Resume Next
        m_db.TableDefs.Delete(m_iwo.m_TableName)
        If (TableExists()) Then _
            m_iwo.m_import.Log_Message(g_Text("warnDropFailed"))
    End Sub

    ''' <summary>
    ''' Prepares the table for writing in steps: drop it after confirmation if asked, create it when
    ''' missing, and hand its column names to ExportFieldsInit. It then opens a dynaset for inserts,
    ''' empties the table if asked, and, when updating, builds the UPDATE pieces and value classes.
    ''' Returns False if the user declines the drop or a required step fails.
    ''' </summary>
    Friend Overrides Function TableOpen() As Boolean
        On Error Resume Next
        Dim x As DAO.TableDef
        Dim x1 As String()
        Dim i As Integer
        Dim fld As iwoBase_Field

        If (m_iwo.ActionDrop) Then
            If (TableExists()) Then
                If (Not m_iwo.ConfirmDrop()) Then
                    Return False
                End If
                TableDrop()
            End If
        End If

        ' Lookup under Resume Next; error 3265 means the table is absent, including right after a
        ' drop.
        x = m_db.TableDefs(m_iwo.m_TableName)
        If (Err.Number = 3265) Then 'Table does not exists
            x = Nothing
            If (Not TableCreate()) Then
                Return False
            End If
            ' Clears the earlier 3265 so the second lookup's outcome can be tested on its own.
            Err.Clear()
            x = m_db.TableDefs(m_iwo.m_TableName)
            If (x Is Nothing Or Err.Number = 3265) Then
                Return False
            End If
        End If

        ' Column names in table order go to ExportFieldsInit, which can refuse them and stop the
        ' open.
        ReDim x1(x.Fields.Count - 1)
        For i = 0 To x.Fields.Count - 1
            x1(i) = x.Fields(i).Name
        Next i
        If (Not m_iwo.ExportFieldsInit(x1)) Then Return False

        ' Clears errors left by earlier steps so the check below sees only OpenRecordset.
        Err.Clear()
        m_rs = m_db.OpenRecordset(m_iwo.m_TableName, DAO.RecordsetTypeEnum.dbOpenDynaset, _
            DAO.RecordsetOptionEnum.dbSeeChanges)
        If (Err.Number <> 0) Then
            m_iwo.m_import.Log_Message( _
                g_Text("errTableConnect") & " " & Err.Description)
            Return False
        End If

        ' Deletes every row with a SQL DELETE; a failure is only a warning, and the export
        ' continues.
        If (m_iwo.ActionEmpty) Then
            m_db.Execute("DELETE FROM [" & m_iwo.m_TableName & "]", _
                DAO.RecordsetOptionEnum.dbSeeChanges)
            If (Err.Number <> 0) Then
                m_iwo.m_import.Log_Message( _
                    g_Text("warnEmptyFailed", m_iwo.m_TableName) & _
                    " " & Err.Description)
            End If
        End If

        ' Builds the UPDATE statement in pieces once, so RecordUpdate only appends literals. For
        ' table T, export fields A, B, C and key field A, the pieces are "UPDATE [T] SET [A]=", ",
        ' [B]=", ", [C]=", " WHERE [A]" and "".
        If (m_iwo.ActionUpdate) Then

            'Initialize prepared SQL string
            m_SqlDateFormat = "\#mm\/dd\/yyyy hh\:nn\:ss\#"
            m_SqlTextEscape = "'"
            m_NameEscapePre = "["
            m_NameEscapePost = "]"
            m_sqlUpdatePartCount = 0
            ' Room for 2n+1 pieces, which holds n SET parts, the key parts and the terminator as
            ' long as there are no more key fields than export fields.
            ReDim m_sqlUpdatePart(2 * m_iwo.m_ExportFieldCount) 'This is more memory then required
            ReDim m_sqlUpdateFieldIdx(2 * m_iwo.m_ExportFieldCount) 'This is more memory then required

            i = 0
            ' The first SET part carries the UPDATE and SET keywords, so at least one export field
            ' is expected.
            m_sqlUpdatePart(i) = "UPDATE " & m_NameEscapePre & _
                    m_iwo.m_TableName & _
                    m_NameEscapePost & " SET " & m_NameEscapePre & _
                    m_iwo.m_ExportFields(i).Name & _
                    m_NameEscapePost & "="
            m_sqlUpdateFieldIdx(i) = i
            For i = 1 To m_iwo.m_ExportFieldCount - 1
                m_sqlUpdatePart(i) = ", " & m_NameEscapePre & _
                    m_iwo.m_ExportFields(i).Name & _
                    m_NameEscapePost & "="
                m_sqlUpdateFieldIdx(i) = i
            Next i
            ' Key parts start right after the SET parts, at index m_ExportFieldCount, which
            ' RecordUpdate relies on.
            m_sqlUpdatePartCount = m_iwo.m_ExportFieldCount
            Dim bFirstColumn As Boolean = True
            ' The first key field opens the WHERE clause and later ones are joined with AND. The
            ' comparison is left off because RecordUpdate picks "=value" or " IS NULL" per record.
            For Each fld In m_iwo.m_UpdFields
                If (bFirstColumn) Then
                    m_sqlUpdatePart(m_sqlUpdatePartCount) = _
                        " WHERE " & m_NameEscapePre & _
                        fld.Name & m_NameEscapePost
                    bFirstColumn = False
                Else
                    m_sqlUpdatePart(m_sqlUpdatePartCount) = _
                        " AND " & m_NameEscapePre & _
                        fld.Name & m_NameEscapePost
                End If
                m_sqlUpdateFieldIdx(m_sqlUpdatePartCount) = i
                m_sqlUpdatePartCount = m_sqlUpdatePartCount + 1
            Next
            ' Empty terminator that RecordUpdate appends after the last key part.
            m_sqlUpdatePart(m_sqlUpdatePartCount) = ""

            ' The class comes from the actual column type in the open recordset, not from the
            ' source data. For example, a dbCurrency column writes values unquoted, while a dbGUID
            ' column quotes them. Types not listed default to Text.
            ReDim m_ExportDataClass(m_iwo.m_ExportFieldCount - 1)
            For i = 0 To m_iwo.m_ExportFieldCount - 1
                With m_iwo.m_ExportFields(i)
                    Select Case m_rs.Fields(.TblColumn).Type
                        Case DAO.DataTypeEnum.dbBigInt                  '16 Eight-byte signed integer.
                            m_ExportDataClass(i) = iwDataClassEnum.Numeric
                        Case DAO.DataTypeEnum.dbBinary                  '9 {0/1}	binary (fixed length); applies to Microsoft Access table fields only, not to query parameters.
                            m_ExportDataClass(i) = iwDataClassEnum.Text
                        Case DAO.DataTypeEnum.dbBoolean                 '1	{Yes/No or 0/1} Yes/No. A field containing a Yes or a No value.
                            m_ExportDataClass(i) = iwDataClassEnum.Numeric
                        Case DAO.DataTypeEnum.dbByte                    '2	{0…255} One-byte integer.
                            m_ExportDataClass(i) = iwDataClassEnum.Numeric
                        Case DAO.DataTypeEnum.dbChar                    '18 Fixed-length character data.
                            m_ExportDataClass(i) = iwDataClassEnum.Text
                        Case DAO.DataTypeEnum.dbCurrency                '5	{-922337203685477.5808…922337203685477.5807} 8-byte signed integer scaled by 10000. Useful for currency values, for which accuracy is particularly important.
                            m_ExportDataClass(i) = iwDataClassEnum.Numeric
                        Case DAO.DataTypeEnum.dbDate                    '8	{Any valid date} An 8-byte floating-point number.
                            m_ExportDataClass(i) = iwDataClassEnum.[Date]
                        Case DAO.DataTypeEnum.dbDecimal                 '20 Exact decimal number.
                            m_ExportDataClass(i) = iwDataClassEnum.Numeric
                        Case DAO.DataTypeEnum.dbDouble                  '7	An 8-byte double-precision floating-point number.
                            m_ExportDataClass(i) = iwDataClassEnum.Numeric
                        Case DAO.DataTypeEnum.dbFloat                   '21 {-3.402823E+38…-1.401298E-45 for negative values; 1.401298E-45…3.402823E+38 for positive values} A 4-byte single-precision floating-point number.
                            m_ExportDataClass(i) = iwDataClassEnum.Numeric
                        Case DAO.DataTypeEnum.dbGUID                    '15 16-byte (128-bit) unique identifier (GUID)
                            m_ExportDataClass(i) = iwDataClassEnum.Text
                        Case DAO.DataTypeEnum.dbInteger                 '3	{-32,768 to 32,767} Signed two-byte integer (some documentation refers to this as a short integer).
                            m_ExportDataClass(i) = iwDataClassEnum.Numeric
                        Case DAO.DataTypeEnum.dbLong                    '4	{-2,147,483,648…2,147,483,647} Signed four-byte integer (some documentation refers to this as a long integer).
                            m_ExportDataClass(i) = iwDataClassEnum.Numeric
                        Case DAO.DataTypeEnum.dbLongBinary              '11 OLE Object Fields as a {0/1} Stream. When creating new fields, this sets the valid DAO size.
                            m_ExportDataClass(i) = iwDataClassEnum.Text
                        Case DAO.DataTypeEnum.dbMemo                    '12	{Text} Long string data.
                            m_ExportDataClass(i) = iwDataClassEnum.Text
                        Case DAO.DataTypeEnum.dbNumeric                 '19 Numeric field (created by using SQL SELECT…INTO and casting a field as Decimal, Float, Numeric, Single, or Double). Or creating new field of this type.
                            m_ExportDataClass(i) = iwDataClassEnum.Numeric
                        Case DAO.DataTypeEnum.dbSingle                  '6	{-3.402823E+38…-1.401298E-45 for negative values; 1.401298E-45…3.402823E+38 for positive values} A four-byte single-precision floating-point number.
                            m_ExportDataClass(i) = iwDataClassEnum.Numeric
                        Case DAO.DataTypeEnum.dbText                    '10	{Text} A string, in ANSI format.
                            m_ExportDataClass(i) = iwDataClassEnum.Text
                        Case DAO.DataTypeEnum.dbTime                    '22 A time value.
                            m_ExportDataClass(i) = iwDataClassEnum.[Date]
                        Case DAO.DataTypeEnum.dbTimeStamp               '23 An 8-byte date/time value used for replication.
                            m_ExportDataClass(i) = iwDataClassEnum.[Date]
                        Case DAO.DataTypeEnum.dbVarBinary               '17 {Variable binary data} Variable-length binary data.
                            m_ExportDataClass(i) = iwDataClassEnum.Text
                        Case Else
                            m_ExportDataClass(i) = iwDataClassEnum.Text
                    End Select
                End With
            Next i
        End If
        TableOpen = True
    End Function

    ''' <summary>
    ''' Builds a new TableDef with one DAO field per m_iwo.m_Fields entry, chosen from TblType.
    ''' "TL..." gives a memo, "N" a double, "D" a date, and other "T" or unknown codes text of 255.
    ''' A field that fails is logged and left out; a failure of the table itself is logged and
    ''' returns False.
    ''' </summary>
    Friend Overrides Function TableCreate() As Boolean
        Try
            Dim tbl As DAO.TableDef = m_db.CreateTableDef(m_iwo.m_TableName)

            ' A TableDef that cannot be updated cannot take fields, so creation stops here.
            If (Not tbl.Updatable) Then
                m_iwo.m_import.Log_Message( _
                    g_Text( _
                        "errTableNotUpdateable", _
                        m_iwo.m_TableName))
                Return False
            End If

            Dim fld As iwoBase_Field
            For Each fld In m_iwo.m_Fields
                Try
                    ' Type codes match case-insensitively; an empty TblType throws at index 0 and
                    ' is logged as a field warning.
                    Select Case UCase(fld.TblType(0))
                        Case "T"
                            If (UCase(Left(fld.TblType, 2)) = "TL") Then
                                'Text memo - long text (64 kb)
                                tbl.Fields.Append( _
                                    tbl.CreateField( _
                                        fld.Name, _
                                        DAO.DataTypeEnum.dbMemo))
                            Else
                                'Text 255
                                tbl.Fields.Append( _
                                    tbl.CreateField( _
                                        fld.Name, _
                                        DAO.DataTypeEnum.dbText, _
                                        255))
                            End If
                        Case "N"
                            tbl.Fields.Append( _
                                tbl.CreateField( _
                                    fld.Name, _
                                    DAO.DataTypeEnum.dbDouble))
                        Case "D"
                            tbl.Fields.Append( _
                                tbl.CreateField( _
                                    fld.Name, _
                                    DAO.DataTypeEnum.dbDate))
                        Case Else
                            tbl.Fields.Append( _
                                tbl.CreateField( _
                                    fld.Name, _
                                    DAO.DataTypeEnum.dbText, _
                                    255))
                    End Select
                Catch exc As Exception
                    m_iwo.m_import.Log_Message( _
                        g_Text( _
                            "warnFieldCreate", _
                            fld.Name) & _
                        " " & _
                        exc.Message)
                End Try
            Next

            ' Appending saves the table; Refresh updates the collection so TableOpen's following
            ' lookup finds it.
            m_db.TableDefs.Append(tbl)
            m_db.TableDefs.Refresh()
            tbl = Nothing
            tbl = m_db.TableDefs(m_iwo.m_TableName)
        Catch exc As Exception
            m_iwo.m_import.Log_Message( _
                g_Text( _
                    "errTableCreate", _
                    m_iwo.m_TableName) & _
                " " & exc.Message)
            Return False
        End Try

        ' Refreshing the host's navigation list is cosmetic, so its errors are swallowed.
        Try
            If Not g_AddinAppAccess Is Nothing Then _
                g_AddinAppAccess.RefreshDatabaseWindow()
        Catch
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Appends one row through the dynaset. Each export field with non-null data is written to its
    ''' mapped column; null fields are skipped, leaving the column's default. Update then saves the
    ''' row. Errors jump to Err_Trap, which logs the field name and value when x1 points at a field,
    ''' then resumes.
    ''' </summary>
    Friend Overrides Function RecordInsert() As Boolean
        On Error GoTo Err_Trap

        Dim x1 As Integer = -1
        m_rs.AddNew()
        For x1 = 0 To m_iwo.m_ExportFieldCount - 1
            With m_iwo.m_ExportFields(x1)
                If Not IsDBNull(.Data) Then
                    m_rs.Fields(.TblColumn).Value = .Data
                End If
            End With
        Next x1
        ' The assignment runs when reached, so an error trapped inside the loop is reset here;
        ' only an error from Update itself yields False.
        Dim Err_NoError As Boolean = False
        m_rs.Update()
        RecordInsert = Not Err_NoError

        Exit Function

Err_Trap:
        Err_NoError = True
        Dim ErrFieldName As String
        Dim ErrFieldValue As Object
        ' After the loop x1 equals m_ExportFieldCount, so an error from Update is logged with the
        ' general W006 message.
        If (x1 >= 0 And x1 < m_iwo.m_ExportFieldCount) Then
            If Len(m_iwo.m_ExportFields(x1).Name) > 0 Then
                ErrFieldName = m_iwo.m_ExportFields(x1).Name
                ErrFieldValue = m_iwo.m_ExportFields(x1).Data
            End If
            m_iwo.m_import.Log_Message( _
                g_Text( _
                    "warnRecordAppend", _
                    Err.Description, _
                    ErrFieldName, _
                    ErrFieldValue))
        Else
            m_iwo.m_import.Log_Message( _
                "W006: Error while adding record: " & Err.Description)
        End If
        ' Continues with the statement after the one that failed.
        Resume Next
    End Function

    ''' <summary>
    ''' Builds one UPDATE statement from the pieces prepared in TableOpen plus literals from
    ''' FormatExportField, and runs it. For example, values 1, x and DBNull with key A=1 give
    ''' "UPDATE [T] SET [A]=1, [B]='x', [C]=NULL WHERE [A]=1".
    ''' </summary>
    Friend Overrides Function RecordUpdate() As Boolean
        On Error GoTo Err_Trap
        Dim x1 As Integer = -1
        Dim i As Integer
        Dim x2, s As String
        Dim Err_NoError As Boolean

        s = ""
        For i = 0 To m_iwo.m_ExportFieldCount - 1
            s = s & m_sqlUpdatePart(i) & FormatExportField(i)
        Next
        For i = 0 To m_iwo.m_UpdFieldCount - 1
            ' Finds the key field's export index by reference, so each update field is expected to
            ' be one of the objects in m_ExportFields.
            x2 = FormatExportField(Array.IndexOf(m_iwo.m_ExportFields, m_iwo.m_UpdFields(i)))
            ' SQL needs IS NULL here because a comparison with NULL never matches a row.
            If (x2 = "NULL") Then
                s = s & m_sqlUpdatePart(m_iwo.m_ExportFieldCount + i) & " IS NULL"
            Else
                s = s & m_sqlUpdatePart(m_iwo.m_ExportFieldCount + i) & "=" & x2
            End If
        Next
        ' After the loop i equals m_UpdFieldCount, which selects the empty terminator.
        s = s & m_sqlUpdatePart(m_iwo.m_ExportFieldCount + i)
        ' A formatting error sets this flag through Err_Trap and resumes, so the statement is not
        ' run.
        If Err_NoError Then Return False
        m_db.Execute(s, Reflection.Missing.Value)
        ' Zero affected rows, for example when no row has the key values, gives False.
        If (m_db.RecordsAffected >= 1) Then
            Return True
        Else
            Return False
        End If

        Exit Function

Err_Trap:
        Err_NoError = True
        Dim ErrFieldName As String
        Dim ErrFieldValue As Object
        If (x1 >= 0 And x1 < m_iwo.m_ExportFieldCount) Then
            If Len(m_iwo.m_ExportFields(x1).Name) > 0 Then
                ErrFieldName = m_iwo.m_ExportFields(x1).Name
                ErrFieldValue = m_iwo.m_ExportFields(x1).Data
            End If
            m_iwo.m_import.Log_Message( _
                g_Text( _
                    "warnRecordAppend", _
                    Err.Description, _
                    ErrFieldName, _
                    ErrFieldValue))
        Else
            m_iwo.m_import.Log_Message( _
                "W006: Error while adding record: " & Err.Description)
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Closes the dynaset; errors, such as when TableOpen never opened it, are ignored.
    ''' </summary>
    Friend Overrides Sub TableClose()
        On Error Resume Next
        m_rs.Close()
        m_rs = Nothing
    End Sub

    ''' <summary>
    ''' Runs post-import SQL only after a successful open. It then closes database and workspace
    ''' under Resume Next, so a missing object does not stop the rest of the teardown.
    ''' </summary>
    Friend Overrides Sub DatabaseClose()
        On Error Resume Next
        If (m_db_opened) Then
            If (Not (m_iwo.m_PostImportSQL = "")) Then _
                ExecuteSql(m_iwo.m_PostImportSQL)
        End If
        m_db_opened = False
        m_db.Close()
        m_db = Nothing
        m_ws.Close()
        m_ws = Nothing
        m_dbengine = Nothing
        If (Not g_AddinAppAccess Is Nothing) Then _
            g_AddinAppAccess.RefreshDatabaseWindow()
    End Sub

    ''' <summary>
    ''' Empty SQL is skipped; a failing statement is logged with its text and does not stop the
    ''' import.
    ''' </summary>
    Private Sub ExecuteSql(ByVal sql As String)
        Try
            If (Not (sql = "")) Then
                m_db.Execute(sql, Reflection.Missing.Value)
            End If
        Catch exc As Exception
            m_iwo.m_import.Log_Message( _
                g_Text("warnExecuteSql", exc.Message, sql))
        End Try
    End Sub

    ''' <summary>
    ''' Turns export field i into an Access SQL literal by its class in m_ExportDataClass. Numbers
    ''' go through Str, which always uses a period, and are trimmed of the sign space (3.5 gives
    ''' "3.5"). Dates use m_SqlDateFormat, and text goes in single quotes with each quote doubled,
    ''' so it's becomes 'it''s'.
    ''' </summary>
    Private Function FormatExportField(ByVal i As Object) As String
        On Error GoTo Err_Trap

        With m_iwo.m_ExportFields(i)
            ' DBNull gives the literal NULL; a formatting error is passed on to the caller.
            If IsDBNull(.Data) Then
                FormatExportField = "NULL"
            Else
                Select Case m_ExportDataClass(i)
                    Case iwDataClassEnum.Numeric
                        FormatExportField = Trim(Str(.Data))
                    Case iwDataClassEnum.[Date]
                        FormatExportField = VB6.Format(.Data, m_SqlDateFormat)
                    Case Else
                        Dim StrValue As String = _
                            Replace(CStr(.Data), m_SqlTextEscape, _
                            m_SqlTextEscape & m_SqlTextEscape)
                        ' Applies only when the escape character is not a quote; with the "'" set
                        ' in TableOpen, this branch does not run.
                        If (m_SqlTextEscape <> "'") Then StrValue = _
                            Replace(StrValue, "'", m_SqlTextEscape & "'")
                        FormatExportField = "'" & StrValue & "'"
                End Select
            End If
        End With

        Exit Function

Err_Trap:
        ' Raises the error again to the caller's handler, so the assignment after it is not
        ' reached.
        Err.Raise(Err.Number, Err.Source, Err.Description)
        FormatExportField = "NULL"
    End Function

    ''' <summary>
    ''' True when Dir finds a match; Nothing, empty names and errors from Dir give False.
    ''' </summary>
    Private Function FileExists(ByRef Filename As String) As Boolean
        On Error GoTo Err_Trap
        If Filename Is Nothing Or Filename = "" Then
            Return False
        Else
            Return Dir(Filename) <> ""
        End If
        Exit Function

Err_Trap:
        Return False
    End Function

    ''' <summary>
    ''' Lists the user tables of the configured database for the TableName combo, skipping objects
    ''' flagged dbSystemObject. Errors are rethrown to the caller after the Finally block closes
    ''' what was opened.
    ''' </summary>
    Private Function GetTableNames() As String()
        Dim db As DAO.Database = Nothing
        Dim ws As DAO.Workspace = Nothing
        Dim x As Integer
        Dim tdf As DAO.TableDef
        Dim e As DAO.DBEngine
        Dim Result() As String

        Try
            ' Uses its own engine and a read-only open so the table list can be read without the
            ' import's connection. The add-in lists the database open in Access, which it writes to.
            If g_AddinAppAccess IsNot Nothing Then
                db = g_AddinAppAccess.CurrentDb()
            Else
            e = New DAO.DBEngine
            ws = e.CreateWorkspace("MainWS", _
                Username, m_iwo.m_Password, _
                DAO.WorkspaceTypeEnum.dbUseJet)
            db = ws.OpenDatabase(DatabaseFile, _
                False, True, m_iwo.m_ConnectStringDao)
            End If

            ' Sized for all tables, then shrunk to the number kept; with no user tables, ReDim
            ' Preserve to -1 leaves an empty array.
            ReDim Result(db.TableDefs.Count - 1)
            x = 0
            For Each tdf In db.TableDefs
                If (tdf.Attributes And DAO.TableDefAttributeEnum.dbSystemObject) = 0 Then
                    Result(x) = tdf.Name
                    x = x + 1
                End If
            Next
            ReDim Preserve Result(x - 1)

        Catch exc As Exception
            Throw exc
        Finally
            If (Not db Is Nothing) Then db.Close()
            If (Not ws Is Nothing) Then ws.Close()
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Builds the property grid entries and wires GetValue and SetValue to the handlers below.
    ''' Category names are prefixed "1.", "2.", "3." so they sort in that order, and the base class
    ''' adds its own entries under the mandatory category.
    ''' </summary>
    Friend Overrides Sub PropertyBag_Init()
        'Initializes the property bags used by the control
        m_iwo.m_PropertyBag = New PropertyBag()
        AddHandler m_iwo.m_PropertyBag.GetValue, AddressOf PropertyBag_GetValue
        AddHandler m_iwo.m_PropertyBag.SetValue, AddressOf PropertyBag_SetValue

        Dim ps As PropertySpec
        Dim pcat As String = "1. " & _
            g_Text("propCat_Mandatory")
        ' Inside Access the host's current database is used, so no file setting is offered.
        If (g_AddinAppAccess Is Nothing) Then
            ps = New PropertySpec( _
                "DatabaseFile", _
                g_Text("propDatabaseFile"), _
                GetType(System.String), _
                pcat, _
                "The Access database file.", _
                "")
            m_iwo.m_PropertyBag.Properties.Add(ps.FileOpenDialog_Setup( _
                "Select Access database", xFilter))
            ' Allows naming a file that does not exist yet, since DatabaseOpen_OpenAccessFile
            ' creates it.
            ps.m_FileDialog.CheckFileExists = False
        End If
        ps = New PropertySpec( _
            "TableName", _
            g_Text("propTableName"), _
            GetType(System.String), _
            pcat, _
            "Output table name.", _
            "")
        ' The combo starts empty; its values are loaded on demand through
        ' PropGrid_EventHandlerGetTableNames.
        m_iwo.m_PropertyBag.Properties.Add(ps.Combo_Setup(Nothing))
        AddHandler ps.Combo_GetValuesEvent, AddressOf Me.PropGrid_EventHandlerGetTableNames

        m_iwo.PropertyBag_Init_BASE(pcat)

        pcat = "2. " & _
            g_Text("propCat_Security")
        ps = New PropertySpec( _
            "Username", _
            g_Text("propUsername"), _
            GetType(System.String), _
            pcat, _
            "Workgroup username, leave empty for unsecured databases.", _
            "")
        m_iwo.m_PropertyBag.Properties.Add(ps)
        ps = New PropertySpec( _
            "Password", _
            g_Text("propPassword"), _
            GetType(System.String), _
            pcat, _
            "Workgroup password, leave empty for unsecured databases.", _
            "")
        m_iwo.m_PropertyBag.Properties.Add(ps)

        pcat = "3. " & _
            g_Text("propCat_Optional")
        ps = New PropertySpec( _
            "ConnectString", _
            g_Text("propConnectString"), _
            GetType(System.String), _
            pcat, _
            g_Text("propConnectStringHelp"), _
            "")
        m_iwo.m_PropertyBag.Properties.Add(ps.EditDialog_Setup())
        ps = New PropertySpec( _
            "AccessVersion", _
            "Access Version", _
            GetType(System.String), _
            pcat, _
            "If the database does not exist a new database with this Access version is created.", _
            "")
        ' Shows the names from xVersionNames and stores the matching numbers from xVersions.
        m_iwo.m_PropertyBag.Properties.Add(ps.ComboList_Setup( _
            Split(xVersionNames, ";"), _
            xVersions))
        ps = New PropertySpec( _
            "PreImportSQL", _
            g_Text("propPreImportSQL"), _
            GetType(System.String), _
            pcat, _
            g_Text("propPreImportSQLHelp"), _
            "")
        m_iwo.m_PropertyBag.Properties.Add(ps.EditDialog_Setup())
        ps = New PropertySpec( _
            "PostImportSQL", _
            g_Text("propPostImportSQL"), _
            GetType(System.String), _
            pcat, _
            g_Text("propPostImportSQLHelp"), _
            "")
        m_iwo.m_PropertyBag.Properties.Add(ps.EditDialog_Setup())
    End Sub

    ''' <summary>
    ''' The base class handles shared properties first and returns True when it did; remaining tags
    ''' map to m_iwo fields, and a set password is shown masked.
    ''' </summary>
    Private Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        If m_iwo.PropertyBag_GetValue_BASE(sender, e) Then Return

        Dim value As Object = Nothing
        Select Case e.Property.Tag
            Case "DatabaseFile"
                value = m_iwo.m_DatabaseFile
            Case "TableName"
                value = m_iwo.m_TableName
            Case "ConnectString"
                value = m_iwo.m_ConnectStringDao
            Case "AccessVersion"
                ' Converts the stored version number back to its display name.
                value = e.Property.Combo_Value(m_iwo.m_AccessVersion)
            Case "Username"
                value = m_iwo.m_Username
            Case "Password"
                If m_iwo.m_Password = "" Then
                    value = ""
                Else
                    value = "**********"
                End If
            Case "WorkspaceFile"
                value = m_iwo.m_WorkgroupFile
            Case "PreImportSQL"
                value = m_iwo.m_PreImportSQL
            Case "PostImportSQL"
                value = m_iwo.m_PostImportSQL
        End Select
        e.Value = value
    End Sub

    ''' <summary>
    ''' Mirror of PropertyBag_GetValue; incoming values arrive as objects and are converted with
    ''' CStr.
    ''' </summary>
    Private Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        If m_iwo.PropertyBag_SetValue_BASE(sender, e) Then Return

        Dim value As Object = e.Value
        Select Case e.Property.Tag
            Case "DatabaseFile"
                m_iwo.m_DatabaseFile = CStr(value)
            Case "TableName"
                m_iwo.m_TableName = CStr(value)
            Case "ConnectString"
                m_iwo.m_ConnectStringDao = CStr(value)
            Case "AccessVersion"
                ' Combo_Key turns the chosen display name into its number from xVersions.
                m_iwo.m_AccessVersion = CInt(e.Property.Combo_Key(value))
            Case "Username"
                m_iwo.m_Username = CStr(value)
            Case "Password"
                m_iwo.m_Password = CStr(value)
            Case "WorkspaceFile"
                m_iwo.m_WorkgroupFile = CStr(value)
            Case "PreImportSQL"
                m_iwo.m_PreImportSQL = CStr(value)
            Case "PostImportSQL"
                m_iwo.m_PostImportSQL = CStr(value)
        End Select
    End Sub

    ''' <summary>
    ''' Fills the TableName combo with the current table list; on failure the error is shown in a
    ''' message box and the list is left unchanged.
    ''' </summary>
    Friend Sub PropGrid_EventHandlerGetTableNames(ByVal ps As PropertySpec)
        Try
            ps.Combo_Setup(GetTableNames())
        Catch exc As Exception
            MsgBox(g_Text("frmMain_ErrDbOpen", "[" & exc.Source & "] " & exc.Message), _
                MsgBoxStyle.OkOnly, g_SoftwareName)
        End Try
    End Sub

End Class
