' Writes imported records into a database table through ADO.NET interfaces, while concrete
' subclasses supply the connection, commands, adapter, SQL execution and column types.
' DatabaseOpen must run first to open the shared connection m_con. TableOpen then runs the
' pre-import SQL, optionally drops, creates and empties the table, reads the real column names,
' and builds parameterised INSERT and UPDATE commands bound to m_con. RecordInsert and
' RecordUpdate copy current field values into those parameters for each record. TableClose
' disposes the commands, and DatabaseClose runs the post-import SQL (only after a successful
' TableOpen) and closes the connection.
Imports System.Xml.Serialization

<System.Runtime.InteropServices.ComVisibleAttribute(False)> _
Public MustInherit Class iwoBaseDb : Inherits iwoBase

  ''' <summary>
  ''' Opening and closing identifier quote characters used by DbQuote; both are empty by default, so
  ''' names go into SQL unquoted.
  ''' </summary>
  Protected m_DbSqlPrefix As String = ""
  Protected m_DbSqlPostfix As String = ""
  ''' <summary>
  ''' Placeholder text written into SQL; if it is longer than one character it gets a 1-based index
  ''' appended (":p" becomes ":p1"), otherwise it is used as is for every value (for example "?").
  ''' </summary>
  Protected m_DbParaSql As String = ""
  ''' <summary>
  ''' Prefix for parameter object names, always followed by a 1-based index.
  ''' </summary>
  Protected m_DbParaName As String = ""
  <XmlElement("TableName")> Public m_TableName As String = ""

  Protected m_con As IDbConnection

  Protected MustOverride Function ExecuteNonQuery(ByVal sql As String) As Integer
  Protected MustOverride Function NewConnection() As IDbConnection
  Protected MustOverride Function NewCommand() As IDbCommand
  Protected MustOverride Function NewDataAdapter(ByVal sql As String) As IDbDataAdapter
  Friend MustOverride ReadOnly Property ConnectString(Optional ByVal skipdb As Boolean = False) As String
  Protected MustOverride ReadOnly Property ConnectStringOK() As Boolean
  ''' <summary>
  ''' The column type for a new table, from the input field's data type.
  ''' </summary>
  Protected MustOverride Function FieldDataType(ByVal fld As iwiBase_Field) As String

  ''' <summary>
  ''' The getter joins both quote characters. The setter takes the first character as opener and the
  ''' second as closer: "[]" gives "[" and "]", a single "`" is used on both sides, and any
  ''' characters after the second are ignored.
  ''' </summary>
  Friend Property DbSqlPrefixPostfix() As String
    Get
      DbSqlPrefixPostfix = m_DbSqlPrefix & m_DbSqlPostfix
    End Get
    Set(ByVal value As String)
      If value = "" Then
        m_DbSqlPrefix = ""
        m_DbSqlPostfix = ""
      ElseIf Len(value) = 1 Then
        m_DbSqlPrefix = value.Chars(0)
        m_DbSqlPostfix = value.Chars(0)
      Else
        m_DbSqlPrefix = value.Chars(0)
        m_DbSqlPostfix = value.Chars(1)
      End If
    End Set
  End Property

  Protected Function DbQuote(ByVal name As String) As String
    DbQuote = m_DbSqlPrefix & name & m_DbSqlPostfix
  End Function

  ''' <summary>
  ''' Loads the whole table into a DataSet for the viewer; any failure is only shown in a message
  ''' box.
  ''' </summary>
  Friend Overrides Sub Dialog_ViewTable()

    Try
      Dim dset As New DataSet
      Dim da As IDbDataAdapter
      da = NewDataAdapter("SELECT * FROM " & DbQuote(m_TableName))
      da.Fill(dset)
      frmTableViewer.DialogViewDataSet(dset, m_TableName)
    Catch ex As Exception
      g_MsgBx("View Table Failed: " & ex.Message, MsgBoxStyle.OkOnly)
    End Try

  End Sub

  <XmlElement("PreImportSQL")> Public m_PreImportSQL As String = ""
  <XmlElement("PostImportSQL")> Public m_PostImportSQL As String = ""

  'database methods

  'open db using DB-specific connection string
  Friend Overrides Function DatabaseOpen() As Boolean

    Try
      ' Without a usable connection string no connection is attempted and m_con keeps its previous
      ' value.
      If Not ConnectStringOK Then Return False
      m_con = NewConnection()
      m_con.Open()
      Return True
    Catch ex As System.Exception 'could be various exceptions
      m_import.Log_Message(g_Text("errDbConnect") & " " & ex.Message)
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Set only when TableOpen completes; DatabaseClose uses it so post-import SQL never runs after a
  ''' failed or skipped table open.
  ''' </summary>
  Private m_DbTableHasBeenOpened As Boolean = False

  Protected Overrides Sub TableDrop()
    TableDrop(m_TableName)
  End Sub

  ''' <summary>
  ''' Steps run in a fixed order because each depends on the one before: the table must exist before
  ''' it is emptied, its columns must be read before export fields are matched, and the commands can
  ''' only be built from those matched fields.
  ''' </summary>
  Friend Overrides Function TableOpen() As Boolean

    Dim fieldlist() As String

    Try

      'execute pre-import SQL
      If m_PreImportSQL <> "" Then
        Try
          ' A failing pre-import statement is logged as a warning and the import continues.
          ExecuteNonQuery(m_PreImportSQL)
        Catch ex As System.Exception
          m_import.Log_Message(g_Text("warnExecuteSql", ex.Message, m_PreImportSQL))
        End Try
      End If

      'drop table (if requested)
      If ActionDrop Then
        Try
          If TableExists() Then
            ' Declining the drop stops the import before anything is changed.
            If Not ConfirmDrop() Then
              Return False
            End If
            TableDrop(m_TableName)
            ' A table that still exists after the drop is only warned about; it is then reused
            ' rather than recreated.
            If TableExists() Then m_import.Log_Message(g_Text("warnDropFailed"))
          End If
        Catch ex As System.Exception
          m_import.Log_Message(g_Text("warnDropFailed") & " " & ex.Message)
        End Try
      End If

      'create table if it does not exist
      If Not TableExists() Then
        If Not TableCreate() Then
          ' A create failure closes the connection here, because the caller receives False and the
          ' import cannot go on.
          DatabaseClose()
          Return False
        End If
      End If

      'empty table (if requested)
      If ActionEmpty Then
        Try
          TableEmpty(m_TableName)
        Catch ex As System.Exception
          m_import.Log_Message(g_Text("warnEmptyFailed") & " " & ex.Message)
        End Try
      End If

      'initialise data export fields
      fieldlist = ListFieldNames(m_TableName)
      If Not ExportFieldsInit(fieldlist) Then
        Return False
      End If

      'build insert command
      If ActionInsert Then
        Try
          DbBuildInsertCommand()
        Catch ex As System.Exception
          m_import.Log_Message(g_Text("errSqlBuild") & " 'SQL INSERT' " & ex.ToString)
          Return False
        End Try
      End If
      If ActionUpdate Then
        Try
          DbBuildUpdateCommand()
        Catch ex As System.Exception
          m_import.Log_Message(g_Text("errSqlBuild") & " 'SQL UPDATE' " & ex.ToString)
          Return False
        End Try
      End If


    Catch ex As System.Exception
      m_import.Log_Message(g_Text("errTableConnect") & " " & ex.ToString)
      Return False
    End Try

    m_DbTableHasBeenOpened = True
    Return True

  End Function

  'database table insert command
  Private m_cmdins As IDbCommand

  ''' <summary>
  ''' Parameters were added in export-field order by DbBuildInsertCommand, so index fldndx pairs
  ''' each field with its parameter. A value that cannot be assigned is logged and replaced with
  ''' DBNull, so the row is still inserted. Returns True only when the database reports at least one
  ''' affected row.
  ''' </summary>
  Friend Overrides Function RecordInsert() As Boolean

    Dim fldndx As Integer
    'insert fields into parameters before executing command
    For fldndx = 0 To m_ExportFieldCount - 1
      Try
        m_cmdins.Parameters.Item(fldndx).Value = m_ExportFields(fldndx).Data
      Catch ex As Exception
        Dim fldName As String = ""
        Dim fldData As String = ""
        Try
          fldName = m_ExportFields(fldndx).Name
          fldData = m_ExportFields(fldndx).Data.ToString
        Catch ex2 As Exception
        End Try
        Try
          m_import.Log_Message(g_Text("warnRecordAppend", ex.Message, fldName, fldData))
        Catch ex2 As Exception
        End Try
        Try
          m_cmdins.Parameters.Item(fldndx).Value = DBNull.Value
        Catch ex2 As Exception
        End Try
      End Try
    Next fldndx

    Try
      RecordInsert = (m_cmdins.ExecuteNonQuery > 0)
    Catch ex As Exception
      m_import.Log_Message(g_Text("warnRecordInsert") & " " & ex.Message)
      Return False
    End Try

  End Function

  'database table update
  Private m_cmdupd As IDbCommand
  ''' <summary>
  ''' Parallel to the parameters of m_cmdupd: non-key fields come first, then each key field appears
  ''' twice.
  ''' </summary>
  Private m_UpdateFields() As iwoBase_Field
  Private m_UpdateFieldCount As Integer

  'update single record
  Friend Overrides Function RecordUpdate() As Boolean

    Dim fldndx As Integer

    'insert fields into parameters before executing command
    For fldndx = 0 To m_UpdateFieldCount - 1
      Try
        m_cmdupd.Parameters.Item(fldndx).Value = m_UpdateFields(fldndx).Data
      Catch ex As Exception
        Dim fldName As String = ""
        Dim fldData As String = ""
        Try
          fldName = m_UpdateFields(fldndx).Name
          fldData = m_UpdateFields(fldndx).Data.ToString
        Catch ex2 As Exception
        End Try
        Try
          m_import.Log_Message(g_Text("warnRecordAppend", ex.Message, fldName, fldData))
        Catch ex2 As Exception
        End Try
        Try
          m_cmdupd.Parameters.Item(fldndx).Value = DBNull.Value
        Catch ex2 As Exception
        End Try
      End Try
    Next fldndx

    Try
      RecordUpdate = (m_cmdupd.ExecuteNonQuery > 0)
    Catch ex As Exception
      m_import.Log_Message(g_Text("warnRecordUpdate") & " " & ex.Message)
      Return False
    End Try

  End Function

  'close the table commands
  Friend Overrides Sub TableClose()
    ' Either command is Nothing when its action was not requested; the resulting error is skipped
    ' so the other command is still disposed.
    On Error Resume Next
    m_cmdins.Dispose()
    m_cmdupd.Dispose()
  End Sub

  'close the file (connection, transaction, database...)
  Friend Overrides Sub DatabaseClose()

    If m_PostImportSQL <> "" And m_DbTableHasBeenOpened And Not (m_import Is Nothing) Then
      ' Post-import SQL is skipped when the import failed during initialisation.
      If m_import.m_ErrorCode <> lanwrt.xfErrors.xfErrInitialise Then
        Try
          ExecuteNonQuery(m_PostImportSQL)
        Catch ex As System.Exception
          m_import.Log_Message(g_Text("warnExecuteSql", ex.Message, m_PostImportSQL))
        End Try
      End If
    End If
    ' Cleared before closing so a later close without a new TableOpen does not rerun the
    ' post-import SQL.
    m_DbTableHasBeenOpened = False
    Try
      If Not m_con Is Nothing Then
        m_con.Close()
        m_con.Dispose()
      End If
    Catch ex As Exception
    End Try

  End Sub

  'create db table insert command
  Private Sub DbBuildInsertCommand()

    m_cmdins = NewCommand()
    m_cmdins.CommandType = CommandType.Text
    m_cmdins.Connection = m_con

    Dim sqlfields As String = "INSERT INTO " & DbQuote(m_TableName) & " ("
    Dim sqlvalues As String = ") VALUES ("
    Dim dbpara As IDataParameter

    Dim ndx As Integer
    For ndx = 0 To m_ExportFieldCount - 1

      If ndx > 0 Then sqlfields = sqlfields & ", "
      sqlfields = sqlfields & DbQuote(m_ExportFields(ndx).Name)
      If ndx > 0 Then sqlvalues = sqlvalues & ","
      ' Same numbering rule as dbParaSql: only multi-character placeholders get an index.
      sqlvalues = sqlvalues & " " & m_DbParaSql & IIf(Len(m_DbParaSql) > 1, ndx + 1, "") & " "

      dbpara = m_cmdins.CreateParameter
      dbpara.ParameterName = m_DbParaName & (ndx + 1)
      dbpara.Value = DBNull.Value
      m_cmdins.Parameters.Add(dbpara)

    Next ndx

    m_cmdins.CommandText = sqlfields & sqlvalues & ")"

  End Sub

  'create db table update command
  Private Sub DbBuildUpdateCommand()

    Dim sqlstring As String
    Dim ndx, fldCount As Integer
    Dim dbpara As IDataParameter = Nothing

    m_cmdupd = NewCommand()
    m_cmdupd.CommandType = CommandType.Text
    m_cmdupd.Connection = m_con

    'field set (data fields without keys)
    sqlstring = "UPDATE " & DbQuote(m_TableName) & " SET "
    ' Sized generously: at most two entries per export field are needed, and the array is trimmed
    ' to the used count after both loops.
    ReDim m_UpdateFields(m_ExportFieldCount * 3)
    m_UpdateFieldCount = 0
    For ndx = 0 To m_ExportFieldCount - 1
      If Not m_ExportFields(ndx).UpdateKey Then
        If m_UpdateFieldCount > 0 Then sqlstring = sqlstring & ", "
        sqlstring = sqlstring & DbQuote(m_ExportFields(ndx).Name) & " = " & dbParaSql(m_UpdateFieldCount)
        dbpara = m_cmdupd.CreateParameter
        dbpara.ParameterName = dbParaName(m_UpdateFieldCount)
        dbpara.Value = DBNull.Value
        m_cmdupd.Parameters.Add(dbpara)
        m_UpdateFields(m_UpdateFieldCount) = m_ExportFields(ndx)
        m_UpdateFieldCount += 1
      End If
    Next ndx

    'field condition (key fields)
    sqlstring = sqlstring & " WHERE "
    ' fldCount marks where key parameters begin, so " AND " is written only between key
    ' conditions.
    fldCount = m_UpdateFieldCount
    For ndx = 0 To m_ExportFieldCount - 1
      If m_ExportFields(ndx).UpdateKey Then
        If m_UpdateFieldCount > fldCount Then sqlstring = sqlstring & " AND "
        sqlstring = sqlstring & "( " & DbQuote(m_ExportFields(ndx).Name) & " = "
        sqlstring = sqlstring & dbParaSql(m_UpdateFieldCount) & " OR ("
        sqlstring = sqlstring & dbParaSql(m_UpdateFieldCount + 1) & " IS NULL AND "
        sqlstring = sqlstring & DbQuote(m_ExportFields(ndx).Name) & " IS NULL))"
        dbpara = m_cmdupd.CreateParameter
        dbpara.ParameterName = dbParaName(m_UpdateFieldCount)
        dbpara.Value = DBNull.Value
        m_cmdupd.Parameters.Add(dbpara)
        dbpara = m_cmdupd.CreateParameter
        dbpara.ParameterName = dbParaName(m_UpdateFieldCount + 1)
        dbpara.Value = DBNull.Value
        m_cmdupd.Parameters.Add(dbpara)
        m_UpdateFields(m_UpdateFieldCount) = m_ExportFields(ndx)
        m_UpdateFieldCount += 1
        m_UpdateFields(m_UpdateFieldCount) = m_ExportFields(ndx)
        m_UpdateFieldCount += 1
      End If
    Next ndx

    ' Trims the array to the used entries so its length equals the number of command parameters.
    ReDim Preserve m_UpdateFields(m_UpdateFieldCount - 1)
    m_cmdupd.CommandText = sqlstring

  End Sub

  Private Function dbParaSql(ByVal i As Integer) As String
    If Len(m_DbParaSql) > 1 Then
      dbParaSql = m_DbParaSql & (i + 1)
    Else
      dbParaSql = m_DbParaSql
    End If
  End Function

  Private Function dbParaName(ByVal i As Integer) As String
    dbParaName = m_DbParaName & (i + 1)
  End Function

  Private Overloads Sub TableDrop(ByVal tablename As String)
    ExecuteNonQuery("DROP TABLE " & DbQuote(tablename))
  End Sub

  Private Overloads Sub TableEmpty(ByVal tablename As String)
    ExecuteNonQuery("DELETE FROM " & DbQuote(tablename))
  End Sub

  ''' <summary>
  ''' Columns come from the input model's fields rather than the export fields, each typed by the
  ''' subclass through FieldDataType. Any failure is logged and reported as False.
  ''' </summary>
  Friend Overrides Function TableCreate() As Boolean

    Try
      Dim sql As String = ""
      Dim createpara As String
      Dim ifld As iwiBase_Field
      For Each ifld In m_import.m_model.Input.Fields
        createpara = DbQuote(ifld.Name) & " " & FieldDataType(ifld)
        If sql = "" Then
          sql = "CREATE TABLE " & DbQuote(m_TableName) & " (" & createpara
        Else
          sql = sql & ", " & createpara
        End If
      Next
      sql = sql & ")"
      ExecuteNonQuery(sql)
      Return True
    Catch ex As System.Exception
      m_import.Log_Message(g_Text("errTableCreate", m_TableName) & " " & ex.Message)
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Reads the table's columns through the result schema of a SELECT, so the names and their order
  ''' are the database's own. Errors are passed on to TableOpen, but the reader, and with it its own
  ''' connection, is always closed.
  ''' </summary>
  Private Function ListFieldNames(ByVal tablename As String) As String()

    Dim dbr As IDataReader = Nothing
    Dim dt As DataTable
    Dim dr As DataRow
    Dim fields As New ArrayList

    Try

      dbr = ExecuteDataReader("SELECT * FROM " & DbQuote(tablename))
      dt = dbr.GetSchemaTable

      For Each dr In dt.Rows
        fields.Add(dr("ColumnName"))
      Next

    Catch ex As Exception
      Throw (ex)
    Finally
      If Not dbr Is Nothing Then dbr.Close()
    End Try

    Return fields.ToArray(GetType(String))

  End Function

  ''' <summary>
  ''' Uses a new connection separate from m_con; CloseConnection makes closing the returned reader
  ''' also close that connection. If opening or executing fails, the connection is disposed here
  ''' before the error is raised again.
  ''' </summary>
  Private Function ExecuteDataReader(ByVal sql As String) As IDataReader

    Dim cmd As IDbCommand = NewCommand()
    cmd.Connection = NewConnection()
    Try
      cmd.Connection.Open()
      cmd.CommandText = sql
      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    Catch
      cmd.Connection.Dispose()
      Throw
    End Try

  End Function

End Class

''' <summary>
''' Carries one output column: Data is the value bound to command parameters for the current record,
''' and UpdateKey puts the field in the UPDATE's WHERE condition instead of its SET list.
''' </summary>
<System.Runtime.InteropServices.ComVisibleAttribute(False)> _
Public Class iwoBase_Field
  <System.Runtime.InteropServices.DispId(0)> Public Data As Object
  Public LastData As Object
  Friend TblType As String
  Friend TblColumn As Integer
  Friend Name As String
  Friend UpdateKey As Boolean
  Friend Skip As Boolean
  Friend i_RepeatNoImport As Boolean
  Friend i_RepeatEmpty As Boolean
  ''' <summary>
  ''' Derived from Name through iwiBase_Field.GetScriptFieldName each time it is read.
  ''' </summary>
  Friend ReadOnly Property ScriptFieldName() As String
    Get
      ScriptFieldName = iwiBase_Field.GetScriptFieldName(Name)
    End Get
  End Property

End Class
