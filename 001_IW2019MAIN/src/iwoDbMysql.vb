' Provides a MySQL output target for the import base class. It builds connection strings from
' separately stored server, port, user, password and database settings, maps field types to MySQL
' column types, and supplies the MySqlConnector connections, commands and adapters that the base
' class uses. A property grid edits these settings through get/set handlers that read and write
' the same fields the connection string is built from, so a change takes effect on the next
' connection. The database and table drop-downs query the server live; the database list is
' fetched without naming a database.
Imports MySqlConnector

<System.Runtime.InteropServices.ComVisible(False)> Public Class iwoDbMysql
  Inherits iwoBaseDb
  ''' <summary>
  ''' Each setting is serialized as an XML element under the name in its attribute;
  ''' m_ConnectStringPost is stored as "ConnectString" and holds extra key=value pairs appended
  ''' after the built ones.
  ''' </summary>
  <System.Xml.Serialization.XmlElement("Database")> Public m_Database As String = ""
  <System.Xml.Serialization.XmlElement("Server")> Public m_Server As String = ""
  <System.Xml.Serialization.XmlElement("Port")> Public m_Port As String = ""
  <System.Xml.Serialization.XmlElement("Username")> Public m_Username As String = ""
  <System.Xml.Serialization.XmlElement("Password")> Public m_Password As String = ""
  <System.Xml.Serialization.XmlElement("ConnectString")> Public m_ConnectStringPost As String = ""

  Sub New()
    ' Identifiers are wrapped in MySQL backticks, and "?p" serves both as the parameter marker in
    ' SQL text and as the parameter name.
    m_DbSqlPrefix = "`"
    m_DbSqlPostfix = "`"
    m_DbParaSql = "?p"
    m_DbParaName = "?p"
  End Sub
  Friend Overrides Function StatName() As String
    Return "OM" ' MySql
  End Function
  Overrides Function ToString() As String
    Return "MySQL Database"
  End Function
  Friend Overrides Sub SetDefaults(ByVal name As String)
    ' A Nothing name becomes empty so ToLower cannot fail; server, port, user and password are
    ' left as they were.
    If name Is Nothing Then name = ""
    m_TableName = name.ToLower
    m_ConnectStringPost = ""
  End Sub
  Friend Overrides Function Capabilities() As CapabilitiesEnum
    Return CapabilitiesEnum.All
  End Function

  Friend Overrides ReadOnly Property ConnectString(Optional ByVal skipdb As Boolean = False) As String
    Get
      ' Only non-empty settings are emitted, each ending in ";". For example, server "db1", empty
      ' port, user "u" and database "sales" give "server=db1;user id=u;database=sales;", followed
      ' verbatim by any extra text.
      Dim cs As String = ""
      If m_Server <> "" Then cs &= "server=" & m_Server & ";"
      If m_Port <> "" Then cs &= "port=" & m_Port & ";"
      If m_Username <> "" Then cs &= "user id=" & m_Username & ";"
      If m_Password <> "" Then cs &= "password=" & m_Password & ";"
      ' skipdb leaves the database out, so the server can be queried before a valid database name
      ' exists.
      If Not skipdb And m_Database <> "" Then cs &= "database=" & m_Database & ";"
      cs &= m_ConnectStringPost
      ConnectString = cs
    End Get
  End Property
  Protected Overrides ReadOnly Property ConnectStringOK() As Boolean
    Get
      ' Only the database name is checked here; an empty one is logged and blocks the connection.
      If m_Database = "" Then
        m_import.Log_Message(g_Text("errDbConnect") & " Database Name not specified")
        Return False
      End If
      Return True
    End Get
  End Property
  Friend Overrides Sub Dialog_ViewTable()
    Try
      Dim con As New MySqlConnection(ConnectString)
      Dim ds As New DataSet
      ' Fill opens the closed connection itself and closes it again afterwards; any failure,
      ' including a bad table name, is shown in a message box.
      Dim da As New MySqlDataAdapter("SELECT * FROM " & DbQuote(m_TableName), con)
      da.Fill(ds, "TableDS")
      frmTableViewer.DialogViewDataSet(ds, m_TableName)
      con.Close()
    Catch ex As Exception
      g_MsgBx("View Table Failed: " & ex.Message, MsgBoxStyle.OkOnly)
    End Try
  End Sub
  Protected Overrides Function FieldDataType(ByVal fld As iwiBase_Field) As String
    ' Unrecognised type names, including empty ones, fall through to VARCHAR(255); for example
    ' "Long" gives INT and "Memo" gives TEXT.
    Select Case fld.m_DataType
      Case "Memo" : Return "TEXT"
      Case "DateTime" : Return "DATETIME"
      Case "Double" : Return "DOUBLE"
      Case "Long" : Return "INT"
    End Select
    Return "VARCHAR(255)"
  End Function
  Protected Overrides Function TableExists() As Boolean
    ' Runs on the shared m_con, which must already be open. ExecuteScalar returns Nothing when
    ' SHOW TABLES yields no row, which is read as the table not existing.
    Dim cmd As New MySqlCommand("SHOW TABLES LIKE ?p", m_con)
    cmd.Parameters.AddWithValue("?p", m_TableName)
    TableExists = (cmd.ExecuteScalar IsNot Nothing)
    cmd.Dispose()
  End Function
  Protected Overrides Function ExecuteNonQuery(ByVal sql As String) As Integer
    Dim c As New MySqlCommand(sql, m_con)
    ' Returns the affected-row count reported by the server.
    Return c.ExecuteNonQuery()
  End Function
  Protected Overrides Function NewConnection() As IDbConnection
    Return New MySqlConnection(ConnectString)
  End Function
  Protected Overrides Function NewCommand() As IDbCommand
    Return New MySqlCommand
  End Function
  Protected Overrides Function NewDataAdapter(ByVal sql As String) As IDbDataAdapter
    ' Each adapter gets its own new connection built from the current settings instead of using
    ' m_con.
    Return New MySqlDataAdapter(sql, New MySqlConnection(ConnectString))
  End Function


#Region "PropertyBag - Properties"
  ''' <summary>
  ''' The numbered category prefixes make the grid sort the groups in this order. Each spec's first
  ''' argument is the tag that the GetValue and SetValue handlers switch on.
  ''' </summary>
  Friend Overrides Sub PropertyBag_Init()
    m_PropertyBag = New PropertyBag
    AddHandler m_PropertyBag.GetValue, AddressOf PropertyBag_GetValue
    AddHandler m_PropertyBag.SetValue, AddressOf PropertyBag_SetValue
    Dim ps As PropertySpec
    ' 1. Mandatory
    Dim cat As String = "1. " & g_Text("propCat_Mandatory")
    ps = New PropertySpec("Database", "Database", GetType(System.String), cat, "MySQL Database name to connect to.", "")
    ' The combo starts with no values; its list is filled on demand by the handler attached next.
    m_PropertyBag.Properties.Add(ps.Combo_Setup(Nothing))
    AddHandler ps.Combo_GetValuesEvent, AddressOf PropGrid_EventHandlerGetDatabaseNames
    ps = New PropertySpec("TableName", g_Text("propTableName"), GetType(System.String), cat, "Output table name.", "")
    m_PropertyBag.Properties.Add(ps.Combo_Setup(Nothing))
    AddHandler ps.Combo_GetValuesEvent, AddressOf PropGrid_EventHandlerGetTableNames
    PropertyBag_Init_BASE(cat)
    ' 2. Server
    cat = "2. " & g_Text("propCat_Server")
    m_PropertyBag.Properties.Add(New PropertySpec("Server", "Server", GetType(System.String), cat, "MySQL server. Default is Localhost (127.0.0.1).", ""))
    m_PropertyBag.Properties.Add(New PropertySpec("Port", "Port", GetType(System.String), cat, "MySQL server port. Default is 3306.", ""))
    ps = New PropertySpec("Username", g_Text("propUsername"), GetType(System.String), cat, "MySQL Server username.", "")
    m_PropertyBag.Properties.Add(ps)
    ps = New PropertySpec("Password", g_Text("propPassword"), GetType(System.String), cat, "MySQL Server password.", "")
    m_PropertyBag.Properties.Add(ps)
    ' 3. Optional
    cat = "3. " & g_Text("propCat_Optional")
    ps = New PropertySpec("ConnectString", g_Text("propConnectString"), GetType(System.String), cat, "Connect string properties in addition to the Server, Port, Database, Username and Password properties can be specified here.", "")
    AddHandler ps.Editor_EditValueEvent, AddressOf PropertyBag_EventHandlerEditor
    m_PropertyBag.Properties.Add(ps.Editor_Setup())
    ps = New PropertySpec("PreImportSQL", g_Text("propPreImportSQL"), GetType(System.String), cat, g_Text("propPreImportSQLHelp"), "")
    AddHandler ps.Editor_EditValueEvent, AddressOf PropertyBag_EventHandlerEditor
    m_PropertyBag.Properties.Add(ps.Editor_Setup())
    ps = New PropertySpec("PostImportSQL", g_Text("propPostImportSQL"), GetType(System.String), cat, g_Text("propPostImportSQLHelp"), "")
    AddHandler ps.Editor_EditValueEvent, AddressOf PropertyBag_EventHandlerEditor
    m_PropertyBag.Properties.Add(ps.Editor_Setup())
  End Sub
  Private Sub PropertyBag_EventHandlerEditor(ByVal ps As PropertySpec, ByRef value As Object)
    ' The value is passed ByRef, so whatever the edit dialog leaves in it becomes the new property
    ' value.
    frmEdit.Dialog(ps.Name, value)
  End Sub
  Private Sub PropertyBag_GetValue(sender As Object, e As PropertySpecEventArgs)
    ' The base class handles its shared properties first and returns True when it did; an unknown
    ' tag yields Nothing.
    If PropertyBag_GetValue_BASE(sender, e) Then Exit Sub
    Dim o As Object = Nothing
    Select Case e.Property.Tag
      Case "Server" : o = m_Server
      Case "Port" : o = m_Port
      Case "Database" : o = m_Database
      Case "TableName" : o = m_TableName
      Case "Username" : o = m_Username
      ' The grid shows only whether a password is set, never its text.
      Case "Password" : If m_Password = "" Then o = "" Else o = "**********" ' don't display the actual password
      Case "ConnectString" : o = m_ConnectStringPost
      Case "PreImportSQL" : o = m_PreImportSQL
      Case "PostImportSQL" : o = m_PostImportSQL
    End Select
    e.Value = o
  End Sub
  Private Sub PropertyBag_SetValue(sender As Object, e As PropertySpecEventArgs)
    ' Values are stored into String fields by implicit conversion; shared properties are again
    ' left to the base class.
    If PropertyBag_SetValue_BASE(sender, e) Then Exit Sub
    Dim v As Object = e.Value
    Select Case e.Property.Tag
      Case "Server" : m_Server = v
      Case "Port" : m_Port = v
      Case "Database" : m_Database = v
      Case "TableName" : m_TableName = v
      Case "Username" : m_Username = v
      Case "Password" : m_Password = v
      Case "ConnectString" : m_ConnectStringPost = v
      Case "PreImportSQL" : m_PreImportSQL = v
      Case "PostImportSQL" : m_PostImportSQL = v
    End Select
  End Sub

  ' PropertyGrid INLINE ComboBox EditBox Values VALUES Event Handlers
  Friend Sub PropGrid_EventHandlerGetTableNames(ByVal ps As PropertySpec)
    Try
      ' Lists the tables of the configured database from column 0; on any failure the combo is
      ' emptied and the error is shown.
      ps.Combo_Setup(GetSqlArray("SHOW TABLES", 0, False))
    Catch ex As Exception
      ps.Combo_Setup(Nothing)
      MsgBox("Unable to connect to the database server: " & ex.Message, MsgBoxStyle.OkOnly, g_SoftwareName)
    End Try
  End Sub
  Friend Sub PropGrid_EventHandlerGetDatabaseNames(ByVal ps As PropertySpec)
    Try
      ' skipdb is True so the database list can be fetched while the Database setting is empty or
      ' wrong.
      ps.Combo_Setup(GetSqlArray("SHOW DATABASES", 0, True))
    Catch ex As Exception
      ps.Combo_Setup(Nothing)
      MsgBox("Unable to connect to the database server: " & ex.Message, MsgBoxStyle.OkOnly, g_SoftwareName)
    End Try
  End Sub

  ''' <summary>
  ''' Reads column colno of every row as a string. A server with no rows gives an empty array, and
  ''' exceptions propagate to the caller.
  ''' </summary>
  Private Function GetSqlArray(ByVal sql As String, ByVal colno As Integer, ByVal skipdb As Boolean) As String()
    Dim connection As MySqlConnection = Nothing
    Dim command As MySqlCommand
    Dim myReader As MySqlDataReader = Nothing
    Dim list As New ArrayList
    Try
      connection = New MySqlConnection(ConnectString(skipdb))
      connection.Open()
      command = New MySqlCommand(sql, connection)
      myReader = command.ExecuteReader()
      Do While myReader.Read
        list.Add(myReader.GetString(colno))
      Loop
    Catch myError As MySqlException
      Throw myError
    Finally
      ' The reader is closed before the connection is disposed, which also runs when the query
      ' throws.
      If myReader IsNot Nothing Then
        myReader.Close()
      End If
      If connection IsNot Nothing Then
        connection.Dispose()
      End If
    End Try
    ' Converts the untyped list into a String array for Combo_Setup.
    Return DirectCast(list.ToArray(GetType(String)), String())
  End Function
#End Region

End Class
