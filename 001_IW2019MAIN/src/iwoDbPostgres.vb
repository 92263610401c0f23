' Acts as a PostgreSQL output target for the import framework, using the Npgsql driver. Its
' XML-serialized settings are assembled into a connection string, which feeds the connections,
' commands and data adapters it hands to the iwoBaseDb base class. It also maps field types to
' column types and checks for the output table in pg_tables. Settings are edited through a
' property bag whose get and set handlers route each tag to a field, and whose combo handlers fill
' drop-downs by querying the server's catalog.
Option Strict On
Option Explicit On

Imports System.Xml.Serialization
<System.Runtime.InteropServices.ComVisible(False)> Public Class iwoDbPostgres : Inherits IW2019MAIN.iwoBaseDb

    ''' <summary>
    ''' Each setting is stored under the given XML element name when the object is serialized, so
    ''' renaming a field does not change saved files.
    ''' </summary>
    <XmlElement("Database")> Public m_Database As String = ""
    <XmlElement("Server")> Public m_Server As String = ""
    <XmlElement("Port")> Public m_Port As String = ""
    <XmlElement("Username")> Public m_Username As String = ""
    <XmlElement("Password")> Public m_Password As String = ""
    ''' <summary>
    ''' Appended verbatim after the generated key=value pairs, so it should be a semicolon-separated
    ''' list of extra driver options.
    ''' </summary>
    <XmlElement("ConnectString")> Public m_ConnectStringPost As String = ""

    Public Sub New()
        m_DbSqlPrefix = """" : m_DbSqlPostfix = """" 'Postgres doesn't like [] for strange table names, change to "....".
        ' SQL placeholders use the ":name" style, the same form TableExists uses with
        ' ":tablename".
        m_DbParaSql = ":p" : m_DbParaName = "p"
    End Sub
    Friend Overrides Function StatName() As String
        Return "OP"
    End Function
    Public Overrides Function ToString() As String
        Return "Postgres Database"
    End Function
    Friend Overrides Sub SetDefaults(ByVal name As String)
        If name Is Nothing Then name = ""
        ' Lowercased because Postgres folds unquoted identifiers to lowercase, and TableExists
        ' compares this exact string with pg_tables.tablename.
        m_TableName = name.ToLower
        m_ConnectStringPost = ""
        ' Port is left empty, so ConnectString omits it and the driver uses its default port.
        m_Server = "127.0.0.1" : m_Username = "postgres"
    End Sub

    Friend Overrides Function Capabilities() As CapabilitiesEnum
        Return CapabilitiesEnum.All
    End Function

    Friend Overrides ReadOnly Property ConnectString(Optional ByVal skipdb As Boolean = False) As String
        Get
            Dim sConnect As String = ""
            If m_Server <> "" Then sConnect &= "server=" & m_Server & ";"
            If m_Port <> "" Then sConnect &= "port=" & m_Port & ";"
            If m_Username <> "" Then sConnect &= "user id=" & m_Username & ";"
            If m_Password <> "" Then sConnect &= "password=" & m_Password & ";"
            If Not skipdb And m_Database <> "" Then sConnect &= "database=" & m_Database & ";"
            sConnect &= m_ConnectStringPost
            Return sConnect
        End Get
    End Property

    Protected Overrides ReadOnly Property ConnectStringOK() As Boolean
        Get
            ' Only the database name is required, because SetDefaults already supplies a server
            ' and user. A missing name is logged, and the base class gets False.
            If m_Database = "" Then
                m_import.Log_Message(g_Text("errDbConnect") & " Database Name not specified")
                Return False
            End If
            Return True
        End Get
    End Property

    Friend Overrides Sub Dialog_ViewTable()
        Try
            ' The connection is not opened here; the ADO.NET Fill call opens a closed connection
            ' itself and closes it again afterwards.
            Dim oConn As New Npgsql.NpgsqlConnection(Me.ConnectString())
            Dim ds As New DataSet
            Dim da As New Npgsql.NpgsqlDataAdapter("SELECT * FROM " & DbQuote(m_TableName), oConn)
            da.Fill(ds, "TableDS")
            frmTableViewer.DialogViewDataSet(ds, m_TableName)
            oConn.Close()
        Catch ex As Exception
            g_MsgBx("View Table Failed: " & ex.Message, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Types not listed, including unknown ones, become VARCHAR(255).
    ''' </summary>
    Protected Overrides Function FieldDataType(ByVal fld As iwiBase_Field) As String
        ' Matching is case-sensitive, so "memo" or "Integer" falls through to VARCHAR(255).
        Select Case fld.m_DataType
            Case "Memo" : Return "TEXT"
            Case "DateTime" : Return "TIMESTAMP"
            Case "Double" : Return "FLOAT"
            Case "Long" : Return "INT"
        End Select
        Return "VARCHAR(255)"
    End Function

    Protected Overrides Function TableExists() As Boolean
        Dim res As Boolean
        ' Runs on the base class's m_con, which must already be open. Only tables in the public
        ' schema are found.
        Dim c As New Npgsql.NpgsqlCommand("SELECT * FROM pg_tables WHERE schemaname='public' AND tablename=:tablename", CType(m_con, Npgsql.NpgsqlConnection))
        c.Parameters.AddWithValue("tablename", m_TableName)
        ' ExecuteScalar returns Nothing when no row matches, so any returned value means the table
        ' exists.
        res = Not c.ExecuteScalar Is Nothing
        c.Dispose()
        Return res
    End Function

    Protected Overrides Function ExecuteNonQuery(ByVal sql As String) As Integer ' do not trap exceptions
        ' Returns the driver's affected-row count; errors reach the caller.
        Return New Npgsql.NpgsqlCommand(sql, CType(m_con, Npgsql.NpgsqlConnection)).ExecuteNonQuery()
    End Function

    Protected Overrides Function NewConnection() As System.Data.IDbConnection
        Return New Npgsql.NpgsqlConnection(Me.ConnectString())
    End Function

    Protected Overrides Function NewCommand() As System.Data.IDbCommand
        Return New Npgsql.NpgsqlCommand
    End Function
    Protected Overrides Function NewDataAdapter(ByVal sql As String) As System.Data.IDbDataAdapter
        ' The adapter gets its own connection that includes the database key, independent of
        ' m_con.
        Return New Npgsql.NpgsqlDataAdapter(sql, New Npgsql.NpgsqlConnection(Me.ConnectString()))
    End Function

    Friend Overrides Sub PropertyBag_Init()
        ' A new bag is built on every call, so handlers attach to the fresh instance and not to
        ' any earlier one.
        m_PropertyBag = New PropertyBag
        ' mandatory entries  
        AddHandler m_PropertyBag.GetValue, AddressOf PropertyBag_GetValue
        AddHandler m_PropertyBag.SetValue, AddressOf PropertyBag_SetValue
        Dim pDef As PropertySpec
        ' The numeric prefixes make the grid sort the categories as mandatory, server, then
        ' optional.
        Dim propCat As String = "1. " & g_Text("propCat_Mandatory")
        pDef = New PropertySpec("Database", "Database", GetType(System.String), propCat, "Postgres Database name to connect to.", "")
        m_PropertyBag.Properties.Add(pDef.Combo_Setup(Nothing))
        ' The database list is queried only when the drop-down asks for values, not when the bag
        ' is built.
        AddHandler pDef.Combo_GetValuesEvent, AddressOf PropGrid_EventHandlerGetDatabaseNames
        pDef = New PropertySpec("TableName", g_Text("propTableName"), GetType(System.String), propCat, "Output table name.", "")
        m_PropertyBag.Properties.Add(pDef.Combo_Setup(Nothing))
        AddHandler pDef.Combo_GetValuesEvent, AddressOf PropGrid_EventHandlerGetTableNames
        ' The base class adds its shared entries under the same mandatory category.
        PropertyBag_Init_BASE(propCat)

        propCat = "2. " & g_Text("propCat_Server")
        m_PropertyBag.Properties.Add(New PropertySpec("Server", "Server", GetType(System.String), propCat, "Postgres server.", "127.0.0.1"))
        ' An empty default keeps the port out of the connect string.
        m_PropertyBag.Properties.Add(New PropertySpec("Port", "Port", GetType(System.String), propCat, "Postgres server port. Default is 5432.", ""))
        pDef = New PropertySpec("Username", g_Text("propUsername"), GetType(System.String), propCat, "Postgres Server username.", "")
        m_PropertyBag.Properties.Add(pDef)
        pDef = New PropertySpec("Password", g_Text("propPassword"), GetType(System.String), propCat, "Postgres Server password.", "")
        m_PropertyBag.Properties.Add(pDef)

        propCat = "3. " & g_Text("propCat_Optional")
        pDef = New PropertySpec("ConnectString", g_Text("propConnectString"), GetType(System.String), propCat, "Connect string properties in addition to the Server, Port, Database, Username and Password properties can be specified here.", "")
        AddHandler pDef.Editor_EditValueEvent, AddressOf PropertyBag_EventHandlerEditor
        m_PropertyBag.Properties.Add(pDef.Editor_Setup())
        pDef = New PropertySpec("PreImportSQL", g_Text("propPreImportSQL"), GetType(System.String), propCat, g_Text("propPreImportSQLHelp"), "")
        AddHandler pDef.Editor_EditValueEvent, AddressOf PropertyBag_EventHandlerEditor
        m_PropertyBag.Properties.Add(pDef.Editor_Setup())
        pDef = New PropertySpec("PostImportSQL", g_Text("propPostImportSQL"), GetType(System.String), propCat, g_Text("propPostImportSQLHelp"), "")
        AddHandler pDef.Editor_EditValueEvent, AddressOf PropertyBag_EventHandlerEditor
        m_PropertyBag.Properties.Add(pDef.Editor_Setup())
    End Sub

    Private Sub PropertyBag_EventHandlerEditor(ByVal ps As PropertySpec, ByRef value As Object)
        Dim propName As String = ps.Name
        Dim propValue As String = CType(value, String)
        frmEdit.Dialog(propName, propValue)
        value = propValue ' even if user pressed cancel - ensure data unchanged 
    End Sub
    Private Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        ' The base handler deals with shared tags first and returns True when it has set the
        ' value.
        If PropertyBag_GetValue_BASE(sender, e) Then Return
        Dim val As Object = Nothing
        Select Case e.Property.Tag
            Case "Server" : val = m_Server
            Case "Port" : val = m_Port
            Case "Database" : val = m_Database
            Case "TableName" : val = m_TableName
            Case "Username" : val = m_Username
            ' The real password is never shown in the grid; a non-empty one always appears as ten
            ' asterisks.
            Case "Password" : If m_Password = "" Then val = "" Else val = "**********"
            Case "ConnectString" : val = m_ConnectStringPost
            Case "PreImportSQL" : val = m_PreImportSQL
            Case "PostImportSQL" : val = m_PostImportSQL
        End Select
        ' An unrecognised tag yields Nothing.
        e.Value = val
    End Sub
    Private Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        ' As in GetValue, tags handled by the base class stop here.
        If PropertyBag_SetValue_BASE(sender, e) Then Return
        Dim BagValue As Object = e.Value
        Select Case e.Property.Tag
            Case "Server" : m_Server = CType(BagValue, String)
            Case "Port" : m_Port = CType(BagValue, String)
            Case "Database" : m_Database = CType(BagValue, String)
            Case "TableName" : m_TableName = CType(BagValue, String)
            Case "Username" : m_Username = CType(BagValue, String)
            Case "Password" : m_Password = CType(BagValue, String)
            Case "ConnectString" : m_ConnectStringPost = CType(BagValue, String)
            Case "PreImportSQL" : m_PreImportSQL = CType(BagValue, String)
            Case "PostImportSQL" : m_PostImportSQL = CType(BagValue, String)
        End Select
    End Sub
    Friend Sub PropGrid_EventHandlerGetTableNames(ByVal ps As PropertySpec)
        Try
            ' Runs with the database key included, so it lists tables in the chosen database and
            ' needs one to be set.
            ps.Combo_Setup(GetSqlArray("SELECT tablename FROM pg_tables WHERE schemaname='public'", 0, False))
        Catch ex As Exception
            ' On failure the drop-down is reset to have no values, and the error is shown instead
            ' of thrown.
            ps.Combo_Setup(Nothing)
            MsgBox("Unable to connect to the database server: " & ex.Message, MsgBoxStyle.OkOnly, g_SoftwareName)
        End Try
    End Sub
    Friend Sub PropGrid_EventHandlerGetDatabaseNames(ByVal ps As PropertySpec)
        Try
            ' skipdb is True so databases can be listed before a valid database name is chosen.
            ps.Combo_Setup(GetSqlArray("SELECT datname FROM pg_database", 0, True))
        Catch ex As Exception
            ps.Combo_Setup(Nothing)
            MsgBox("Unable to connect to the database server: " & ex.Message, MsgBoxStyle.OkOnly, g_SoftwareName)
        End Try
    End Sub
    Private Function GetSqlArray(ByVal sql As String, ByVal colno As Integer, ByVal skipdb As Boolean) As String()
        Dim oCmd As Npgsql.NpgsqlCommand
        Dim oReader As Npgsql.NpgsqlDataReader = Nothing
        Dim mAL As New ArrayList
        ' A separate short-lived connection is used for each call and disposed in the Finally
        ' block, so m_con is never touched.
        Dim conn As New Npgsql.NpgsqlConnection(Me.ConnectString(skipdb))
        Try
            conn.Open()
            oCmd = New Npgsql.NpgsqlCommand(sql, conn)
            oReader = oCmd.ExecuteReader()
            Do While oReader.Read = True
                ' Reads the given column as text; a NULL or non-string value there raises an
                ' exception that goes to the combo handler.
                mAL.Add(oReader.GetString(colno))
            Loop
        Catch ex As Exception
            ' The exception is rethrown so the calling handler can reset the combo and show the
            ' message.
            Throw ex
        Finally
            If Not oReader Is Nothing Then oReader.Close()
            conn.Dispose()
        End Try
        ' The ArrayList is copied into a typed String array; no rows give a zero-length array, not
        ' Nothing.
        Return CType(mAL.ToArray(GetType(String)), String())
    End Function
End Class
