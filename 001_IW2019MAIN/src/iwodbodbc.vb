' Configures an ODBC data source for the shared database base class: it holds the connect string
' and the SQL column type names, and maps field types to those names when tables are created. The
' base class drives the work through the overridden factory and query members: NewConnection,
' NewCommand and NewDataAdapter create ODBC objects from the connect string, while TableExists and
' ExecuteNonQuery use the shared open connection m_con. Settings are shown and edited in a
' property grid built by PropertyBag_Init. That grid reads and writes these fields through the
' GetValue and SetValue handlers, which defer to the base class first.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Web

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class iwoDbOdbc
   Inherits iwoBaseDb

   ' ========== ODBC ============
   <System.Xml.Serialization.XmlElement("ConnectString")> Public m_ConnectString As String = ""

   ''' <summary>
   ''' Column type names used by FieldDataType when the table is created; each default matches the
   ''' default given to its property in PropertyBag_Init.
   ''' </summary>
   <System.Xml.Serialization.XmlElement("DoubleDataType")> Public m_DoubleDataType As String = "FLOAT"
   <System.Xml.Serialization.XmlElement("LongDataType")> Public m_LongDataType As String = "INT"
   <System.Xml.Serialization.XmlElement("DateDataType")> Public m_DateDataType As String = "DATE"
   <System.Xml.Serialization.XmlElement("TextDataType")> Public m_TextDataType As String = "VARCHAR(255)"
   <System.Xml.Serialization.XmlElement("MemoDataType")> Public m_MemoDataType As String = "LONG"

   Public Sub New()
      m_DbSqlPrefix = ""
      m_DbSqlPostfix = "" 'NOTE: for MSAACCESS you could use []
      ' ODBC marks parameters by position with "?", so the placeholder carries no name;
      ' m_DbParaName gives the prefix used for the parameter objects' names.
      m_DbParaSql = "?"
      m_DbParaName = "@p"
   End Sub

   ''' <summary>
   ''' Gives DbSqlPrefixPostfix a public, XML-serialized name so the escape characters are saved and
   ''' restored with the other settings.
   ''' </summary>
   <System.Xml.Serialization.XmlElement("SqlNameEscape")> Public Property SqlNameEscape() As String
      Get
         Return (DbSqlPrefixPostfix)
      End Get
      Set(ByVal Value As String)
         DbSqlPrefixPostfix = Value
      End Set
   End Property

   Friend Overrides Function StatName() As String
      Return ("OO")
   End Function

   Public Overrides Function ToString() As String
      Return ("ODBC Database")
   End Function

   Friend Overrides Sub SetDefaults(ByVal name As String)
      m_TableName = name
      m_ConnectString = ""
   End Sub

   Friend Overrides Function Capabilities() As CapabilitiesEnum
      Return (CType(31, CapabilitiesEnum))
   End Function

   ''' <summary>
   ''' The skipdb argument is ignored; the stored string is returned unchanged.
   ''' </summary>
   Friend Overrides ReadOnly Property ConnectString(Optional ByVal skipdb As Boolean = False) As String
      Get
         Return (m_ConnectString)
      End Get
   End Property

   Protected Overrides ReadOnly Property ConnectStringOK() As Boolean
      Get
         ' Always True, so the string is reported as usable without being inspected; errors only
         ' show up when a connection opens.
         Return (True)
      End Get
   End Property

   ''' <summary>
   ''' Maps the field's type name to the configured SQL type. Any name not listed falls to the text
   ''' type, so with the defaults "Double" gives "FLOAT" and an unknown name gives "VARCHAR(255)".
   ''' </summary>
   Protected Overrides Function FieldDataType(ByVal fld As iwiBase_Field) As String
      Select Case fld.m_DataType
         Case "Memo"
            Return (m_MemoDataType)
         Case "DateTime"
            Return (m_DateDataType)
         Case "Double"
            Return (m_DoubleDataType)
         Case "Long"
            Return (m_LongDataType)
         Case Else
            Return (m_TextDataType)
      End Select
   End Function

   Protected Overrides Function TableExists() As Boolean
      ' The cast is inside the Try, so any failure counts as a missing table, whether the table is
      ' absent, m_con is not open or m_con is not an ODBC connection.
      Try
         Dim com As New OdbcCommand("SELECT * FROM " & DbQuote(m_TableName), CType(m_con, OdbcConnection))
         Dim obj As Object = com.ExecuteScalar()
      Catch ex As Exception
         Return (False)
      End Try
      Return (True)
   End Function

   Protected Overrides Function ExecuteNonQuery(ByVal sql As String) As Integer
      ' Runs on the shared connection m_con, which the caller must already have opened; returns
      ' the count of affected rows.
      Dim com As New OdbcCommand(sql, CType(m_con, OdbcConnection))
      Return (com.ExecuteNonQuery())
   End Function

   Protected Overrides Function NewConnection() As IDbConnection
      Return (New OdbcConnection(ConnectString))
   End Function

   Protected Overrides Function NewCommand() As IDbCommand
      Return (New OdbcCommand)
   End Function

   Protected Overrides Function NewDataAdapter(ByVal sql As String) As IDbDataAdapter
      ' The adapter gets its own new connection rather than m_con; a data adapter opens and closes
      ' a closed connection itself during Fill.
      Return (New OdbcDataAdapter(sql, New OdbcConnection(ConnectString)))
   End Function


   Friend Overrides Sub PropertyBag_Init()

      ' create property bag with all properties of interest
      m_PropertyBag = New PropertyBag()
      AddHandler m_PropertyBag.GetValue, AddressOf PropertyBag_GetValue
      AddHandler m_PropertyBag.SetValue, AddressOf PropertyBag_SetValue

      Dim cat1 As String = "1. " & g_Text("propCat_Mandatory")
      Dim item As PropertySpec = New PropertySpec("TableName", g_Text("propTableName"), GetType(String), cat1, "Output table name.")
      ' Opening the table name drop-down raises Combo_GetValuesEvent, which fills the list from
      ' the live database through PropGrid_EventHandlerGetTableNames.
      m_PropertyBag.Properties.Add(item.Combo_Setup(Nothing))
      AddHandler item.Combo_GetValuesEvent, AddressOf PropGrid_EventHandlerGetTableNames

      ' Adds the base class's shared properties in between, so they appear after the table name
      ' and before the connect string in the mandatory category.
      PropertyBag_Init_BASE(cat1)

      item = New PropertySpec("ConnectString", g_Text("propConnectString"), GetType(String), cat1, g_Text("propConnectStringHelp"))
      AddHandler item.Editor_EditValueEvent, AddressOf PropertyBag_EventHandlerConnectString
      m_PropertyBag.Properties.Add(item.Editor_Setup)

      ' category 2 stuff
      Dim cat2 As String = "2. " & g_Text("propCat_SqlSetup")
      ' The number before each category name sets the order in which the grid groups the
      ' categories; the last argument of each of these specs is its default value.
      m_PropertyBag.Properties.Add(New PropertySpec("DbSqlPrefixPostfix", "SQL Name Escape", GetType(String), cat2, "Names in sql statements are enclosed with these characters to allow for names with embedded spaces. For example """" for ANSI-SQL or [] for SQL-Server.", ""))
      m_PropertyBag.Properties.Add(New PropertySpec("DoubleDataType", "Double Data Type", GetType(String), cat2, "The database data type for creating a Double column.", "FLOAT"))
      m_PropertyBag.Properties.Add(New PropertySpec("LongDataType", "Long Data Type", GetType(String), cat2, "The database data type for creating a Long Integer column.", "INT"))
      m_PropertyBag.Properties.Add(New PropertySpec("DateDataType", "Date Data Type", GetType(String), cat2, "The database data type for creating a Date/Time column.", "DATE"))
      m_PropertyBag.Properties.Add(New PropertySpec("TextDataType", "Text Data Type", GetType(String), cat2, "The database data type for creating a Text column.", "VARCHAR(255)"))
      m_PropertyBag.Properties.Add(New PropertySpec("MemoDataType", "Memo Data Type", GetType(String), cat2, "The database data type for creating a Memo column.", "LONG"))

      ' category 3 stuff
      Dim cat3 As String = "3. " & g_Text("propCat_Optional")
      item = New PropertySpec("PreImportSQL", g_Text("propPreImportSQL"), GetType(String), cat3, g_Text("propPreImportSQLHelp"))
      AddHandler item.Editor_EditValueEvent, AddressOf PropertyBag_EventHandlerEditor
      m_PropertyBag.Properties.Add(item.Editor_Setup)

      item = New PropertySpec("PostImportSQL", g_Text("propPostImportSQL"), GetType(String), cat3, g_Text("propPostImportSQLHelp"))
      AddHandler item.Editor_EditValueEvent, AddressOf PropertyBag_EventHandlerEditor
      m_PropertyBag.Properties.Add(item.Editor_Setup)
   End Sub

   Private Sub PropertyBag_EventHandlerEditor(ByVal ps As PropertySpec, ByRef value As Object)
      Dim t As String = ps.Name
      Dim v As String = CStr(value)
      ' The property name is the dialog title, and the edited text returns through the ByRef
      ' value.
      frmEdit.Dialog(t, v)
      value = v
   End Sub

   Private Sub PropertyBag_EventHandlerConnectString(ByVal ps As PropertySpec, ByRef value As Object)
      ' The dialog receives this object. The value is read back from m_ConnectString afterwards,
      ' so the grid shows whatever the dialog left there.
      frmOdbcConnectString.Dialog(Me)
      value = m_ConnectString
   End Sub

   Private Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
      ' Properties the base class recognises are handled there; only the tags below are answered
      ' here, and an unknown tag yields Nothing.
      If PropertyBag_GetValue_BASE(sender, e) = True Then Exit Sub

      ' set the value from this object to the PropertySpecEventArgs parameter
      Dim t As Object = Nothing

      Select Case e.Property.Tag
         Case "TableName" : t = m_TableName
         Case "ConnectString" : t = m_ConnectString
         Case "DbSqlPrefixPostfix" : t = DbSqlPrefixPostfix
         Case "DoubleDataType" : t = m_DoubleDataType
         Case "LongDataType" : t = m_LongDataType
         Case "DateDataType" : t = m_DateDataType
         Case "TextDataType" : t = m_TextDataType
         Case "MemoDataType" : t = m_MemoDataType
         Case "PreImportSQL" : t = m_PreImportSQL
         Case "PostImportSQL" : t = m_PostImportSQL
      End Select
      e.Value = t
   End Sub

   Private Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
      If PropertyBag_SetValue_BASE(sender, e) = True Then Exit Sub

      ' CStr turns Nothing into an empty string; a tag that is not listed is ignored.
      Dim t As Object = e.Value
      Select Case e.Property.Tag
         Case "TableName" : m_TableName = CStr(t)
         Case "ConnectString" : m_ConnectString = CStr(t)
         Case "DbSqlPrefixPostfix" : DbSqlPrefixPostfix = CStr(t)
         Case "DoubleDataType" : m_DoubleDataType = CStr(t)
         Case "LongDataType" : m_LongDataType = CStr(t)
         Case "DateDataType" : m_DateDataType = CStr(t)
         Case "TextDataType" : m_TextDataType = CStr(t)
         Case "MemoDataType" : m_MemoDataType = CStr(t)
         Case "PreImportSQL" : m_PreImportSQL = CStr(t)
         Case "PostImportSQL" : m_PostImportSQL = CStr(t)
      End Select
   End Sub

   Friend Sub PropGrid_EventHandlerGetTableNames(ByVal ps As PropertySpec)
      Try
         ' Replaces the combo's value list with the current table names. If the connection or
         ' query fails, the error is shown and the list stays as it was.
         ps.Combo_Setup(GetTableNames)
      Catch ex As Exception
         g_MsgBx(g_Text("frmMain_ErrDbOpen", "[" & ex.Source & "] " & ex.Message))
      End Try
   End Sub

   ''' <summary>
   ''' The tables of the database the connect string opens (its schema in MySQL/MariaDB, its
   ''' catalog in PostgreSQL, system schemas left out), from the SQL standard's INFORMATION_SCHEMA.
   ''' Errors reach the caller.
   ''' </summary>
   Private Function GetTableNames() As String()
      Dim list As New ArrayList
      ' Uses a private connection, not m_con; Using closes it even when the query throws.
      Using con As OdbcConnection = CType(NewConnection(), OdbcConnection)
         con.Open()
         Dim com As New OdbcCommand("SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE (TABLE_SCHEMA = ? OR TABLE_CATALOG = ?) AND TABLE_SCHEMA NOT IN ('information_schema', 'pg_catalog') ORDER BY TABLE_NAME", con)
         ' ODBC binds parameters by position, so these names are not used; the database name fills
         ' both markers, letting it match either the schema or the catalog.
         com.Parameters.AddWithValue("@p1", con.Database)
         com.Parameters.AddWithValue("@p2", con.Database)
         Using rd As OdbcDataReader = com.ExecuteReader()
            Do While rd.Read
               list.Add(rd.GetString(0))
            Loop
         End Using
      End Using
      ' Converts to a typed String array; when no table is found, the result is an empty array.
      Return CType(list.ToArray(GetType(String)), String())
   End Function

End Class
