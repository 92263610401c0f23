' Provides a SQL Server output target on top of iwoBaseDb. The public fields are serialized as XML
' elements and hold the connection settings. ConnectString turns those settings into a SqlClient
' connection string, which the NewConnection, NewDataAdapter and GetSqlArray members use.
' PropertyBag_Init builds the property-grid entries, and its GetValue/SetValue handlers read and
' write those same fields. The combo handlers fill their drop-downs on demand, either by querying
' the server live through GetSqlArray or by listing instances through GetServerNames. The
' connection string is built each time NewConnection or NewDataAdapter is called, so a setting
' changed earlier still takes effect.
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports Microsoft.Win32

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class iwoDbSql : Inherits iwoBaseDb

    <XmlElement("Server")> _
    Public m_Server As String = ""

    <XmlElement("TrustedConnection")> _
    Public m_TrustedConnection As Boolean = True

    <XmlElement("Username")> _
    Public m_Username As String = ""

    <XmlElement("Password")> _
    Public m_Password As String = ""

    <XmlElement("Database")> _
    Public m_Database As String = ""

    ''' <summary>
    ''' Only the tail of the connection string is stored here, although it is serialized as
    ''' "ConnectString". ConnectString appends it verbatim after the parts it builds itself.
    ''' </summary>
    <XmlElement("ConnectString")> _
    Public m_ConnectStringPost As String = ""

    ''' <summary>
    ''' Negative timeouts are clamped to 0 in both the getter and the setter, so a stored -5 is read
    ''' back as 0. SqlCommand treats 0 as no limit.
    ''' </summary>
    Private m_CommandTimeout As Integer = 30
    <XmlElement("CommandTimeout")> _
    Public Property CommandTimeout() As Integer
        Get
            If m_CommandTimeout < 0 Then m_CommandTimeout = 0
            Return m_CommandTimeout
        End Get
        Set(value As Integer)
            m_CommandTimeout = value
            If m_CommandTimeout < 0 Then m_CommandTimeout = 0
        End Set
    End Property

    Sub New()
        m_DbSqlPrefix = "["
        m_DbSqlPostfix = "]"
        m_DbParaSql = "@p"
        m_DbParaName = "@p"
    End Sub

    Friend Overrides Function StatName() As String
        Return "OS"
    End Function

    Public Overrides Function ToString() As String
        Return "SQL Server / MSDE Database"
    End Function

    ''' <summary>
    ''' GetServerNames(True) always returns at least one element, adding "" when no local instance
    ''' is found, so index 0 always exists.
    ''' </summary>
    Friend Overrides Sub SetDefaults(name As String)
        m_TableName = name
        m_ConnectStringPost = ""
        m_Server = GetServerNames(True)(0)
    End Sub

    Friend Overrides Function Capabilities() As iwoBase.CapabilitiesEnum
        Return iwoBase.CapabilitiesEnum.All
    End Function

    ''' <summary>
    ''' Any type not listed, including unknown ones, falls back to varchar(255).
    ''' </summary>
    Protected Overrides Function FieldDataType(fld As iwiBase_Field) As String
        Select Case fld.m_DataType
            Case "Memo"
                Return "text"
            Case "DateTime"
                Return "datetime"
            Case "Double"
                Return "float"
            Case "Long"
                Return "int"
            Case Else
                Return "varchar(255)"
        End Select
    End Function

    ''' <summary>
    ''' The sp_tables arguments are the table name, owner dbo, the database as a parameter and the
    ''' type filter, where the doubled quotes produce the literal "'TABLE'". ExecuteScalar returns
    ''' Nothing when no row matches, so any returned row means the table exists. The command runs on
    ''' m_con, which must already be open.
    ''' </summary>
    Protected Overrides Function TableExists() As Boolean
        Dim cmd As New SqlCommand("EXEC sp_tables " & DbQuote(m_TableName) & ", dbo, @db, ""'TABLE'""", m_con)
        cmd.Parameters.AddWithValue("@db", m_Database)
        TableExists = (cmd.ExecuteScalar IsNot Nothing)
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Example: Server "PC1\SQLEXPRESS", trusted connection and Database "Sales" give
    ''' "Server=PC1\SQLEXPRESS;Trusted_Connection=True;Database=Sales;" plus the extra text. skipdb
    ''' leaves out Database for server-level queries such as sp_databases.
    ''' </summary>
    Friend Overrides ReadOnly Property ConnectString(Optional skipdb As Boolean = False) As String
        Get
            Dim s As String = ""

            If m_Server <> "" Then s = s & "Server=" & m_Server & ";"
            If m_TrustedConnection Then s = s & "Trusted_Connection=True;"
            If m_Username <> "" Then s = s & "UID=" & m_Username & ";"
            If m_Password <> "" Then s = s & "Password=" & m_Password & ";"
            If Not skipdb And m_Database <> "" Then s = s & "Database=" & m_Database & ";"
            s = s & m_ConnectStringPost
            Return s
        End Get
    End Property

    ''' <summary>
    ''' Only the database name is checked here; an empty server is allowed and simply omits the
    ''' Server key.
    ''' </summary>
    Protected Overrides ReadOnly Property ConnectStringOK As Boolean
        Get
            If m_Database = "" Then m_import.Log_Message(g_Text("errDbConnect") & " Database Name not specified") : ConnectStringOK = False : Exit Property
            ConnectStringOK = True
        End Get
    End Property

    ''' <summary>
    ''' Unlike TableExists, this command applies the configured CommandTimeout.
    ''' </summary>
    Protected Overrides Function ExecuteNonQuery(sql As String) As Integer
        Dim cmd As New SqlCommand
        cmd.CommandTimeout = CommandTimeout
        cmd.Connection = m_con
        cmd.CommandText = sql
        ExecuteNonQuery = cmd.ExecuteNonQuery()
    End Function

    Protected Overrides Function NewConnection() As IDbConnection
        Return New SqlConnection(ConnectString())
    End Function

    ''' <summary>
    ''' Only the timeout is set here; the connection and text are assigned by the caller.
    ''' </summary>
    Protected Overrides Function NewCommand() As IDbCommand
        NewCommand = New SqlCommand()
        NewCommand.CommandTimeout = CommandTimeout
    End Function

    ''' <summary>
    ''' The adapter gets a connection string rather than m_con, so it manages a connection of its
    ''' own.
    ''' </summary>
    Protected Overrides Function NewDataAdapter(sql As String) As IDbDataAdapter
        Return New SqlDataAdapter(sql, ConnectString())
    End Function

    ''' <summary>
    ''' The "1. ", "2. " and "3. " prefixes keep the categories in order in the grid. The property
    ''' keys such as "Server" reappear as Case labels in PropertyBag_GetValue and
    ''' PropertyBag_SetValue, so renaming one side means renaming the other.
    ''' </summary>
    Friend Overrides Sub PropertyBag_Init()

        m_PropertyBag = New PropertyBag

        Dim GetHandler As New PropertySpecEventHandler(AddressOf PropertyBag_GetValue)
        Dim SetHandler As New PropertySpecEventHandler(AddressOf PropertyBag_SetValue)

        AddHandler m_PropertyBag.GetValue, GetHandler
        AddHandler m_PropertyBag.SetValue, SetHandler

        Dim ps As PropertySpec
        Dim pscat As String = "1. " & g_Text("propCat_Mandatory")

        ps = New PropertySpec("Server", "Server", GetType(String), pscat, _
            "Sql server. Default is Localhost (127.0.0.1).", "")
        m_PropertyBag.Properties.Add(ps.Combo_Setup(Nothing))
        ' The combo is set up empty, and this event refills it with server names each time the
        ' list is requested.
        AddHandler ps.Combo_GetValuesEvent, AddressOf PropGrid_EventHandlerGetServerNames

        ps = New PropertySpec("Database", "Database", GetType(String), pscat, _
            "Sql Database name to connect to.", "")
        m_PropertyBag.Properties.Add(ps.Combo_Setup(Nothing))
        AddHandler ps.Combo_GetValuesEvent, AddressOf PropGrid_EventHandlerGetDatabaseNames

        ps = New PropertySpec("TableName", g_Text("propTableName"), GetType(String), pscat, _
            "Output table name.", "")
        m_PropertyBag.Properties.Add(ps.Combo_Setup(Nothing))
        AddHandler ps.Combo_GetValuesEvent, AddressOf PropGrid_EventHandlerGetTableNames

        ' Shared base-class properties are added to the mandatory category between the table name
        ' and the server settings.
        PropertyBag_Init_BASE(pscat)

        pscat = "2. " & g_Text("propCat_Server")
        m_PropertyBag.Properties.Add(New PropertySpec("TrustedConnection", "Trusted Connection", GetType(Boolean), pscat, _
            "Sets the authentication method, True: use Windows Authentication, False: use SQL Server Authentication (enter Username and Password)", True))

        ps = New PropertySpec("Username", g_Text("propUsername"), GetType(String), pscat, _
            "Username for SQL Server Authentication, not used for Windows Authentication.", "")
        m_PropertyBag.Properties.Add(ps)

        ps = New PropertySpec("Password", g_Text("propPassword"), GetType(String), pscat, _
            "Password for SQL Server Authentication, not used for Windows Authentication.", "")
        m_PropertyBag.Properties.Add(ps)

        pscat = "3. " & g_Text("propCat_Optional")

        ps = New PropertySpec("ConnectString", g_Text("propConnectString"), GetType(String), pscat, _
            "Connect string properties in addition to the Server, Trusted Connection, Database, Username and Password properties can be specified here.", "")
        AddHandler ps.Editor_EditValueEvent, AddressOf PropertyBag_EventHandlerEditor
        m_PropertyBag.Properties.Add(ps.Editor_Setup)

        ps = New PropertySpec("PreImportSQL", g_Text("propPreImportSQL"), GetType(String), pscat, _
            g_Text("propPreImportSQLHelp"), "")
        AddHandler ps.Editor_EditValueEvent, AddressOf PropertyBag_EventHandlerEditor
        m_PropertyBag.Properties.Add(ps.Editor_Setup)

        ps = New PropertySpec("PostImportSQL", g_Text("propPostImportSQL"), GetType(String), pscat, _
            g_Text("propPostImportSQLHelp"), "")
        AddHandler ps.Editor_EditValueEvent, AddressOf PropertyBag_EventHandlerEditor
        m_PropertyBag.Properties.Add(ps.Editor_Setup)

        ps = New PropertySpec("CommandTimeout", "Command Timeout", GetType(Integer), pscat, _
            "The time in seconds to wait for the command to execute. The default is 30 seconds. A value of 0 indicates no limit, and should be avoided aa attempt to execute a command will wait indefinitely.", "")
        m_PropertyBag.Properties.Add(ps)
    End Sub

    Private Sub PropertyBag_EventHandlerEditor(ByVal ps As PropertySpec, ByRef value As Object)
        frmEdit.Dialog(ps.Name, value)
    End Sub

    ''' <summary>
    ''' The base handler runs first and returns True when it has already served a shared property. A
    ''' non-empty password is shown only as ten asterisks.
    ''' </summary>
    Private Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)

        If PropertyBag_GetValue_BASE(sender, e) Then Exit Sub

        Dim ret As Object = Nothing
        Select Case e.Property.Tag
            Case "Server" : ret = m_Server
            Case "TrustedConnection" : ret = m_TrustedConnection
            Case "Database" : ret = m_Database
            Case "TableName" : ret = m_TableName
            Case "Username" : ret = m_Username
            Case "Password" : If m_Password = "" Then ret = "" Else ret = "**********"
            Case "ConnectString" : ret = m_ConnectStringPost
            Case "PreImportSQL" : ret = m_PreImportSQL
            Case "PostImportSQL" : ret = m_PostImportSQL
            Case "CommandTimeout" : ret = CommandTimeout
        End Select
        e.Value = ret
    End Sub

    ''' <summary>
    ''' Values arrive as Object and are converted implicitly into the typed fields. CommandTimeout
    ''' goes through its property, so negative values are clamped.
    ''' </summary>
    Private Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        If PropertyBag_SetValue_BASE(sender, e) Then Exit Sub

        Dim val As Object = e.Value
        Select Case e.Property.Tag
            Case "Server" : m_Server = val
            Case "TrustedConnection" : m_TrustedConnection = val
            Case "Database" : m_Database = val
            Case "TableName" : m_TableName = val
            Case "Username" : m_Username = val
            Case "Password" : m_Password = val
            Case "ConnectString" : m_ConnectStringPost = val
            Case "PreImportSQL" : m_PreImportSQL = val
            Case "PostImportSQL" : m_PostImportSQL = val
            Case "CommandTimeout" : CommandTimeout = val
        End Select
    End Sub

    Friend Sub PropGrid_EventHandlerGetTableNames(ByVal ps As PropertySpec)
        Try
            ps.Combo_Setup(GetSqlArray("EXEC sp_tables NULL, dbo, @db, ""'TABLE'""", 2, False, m_Database))
        Catch ex As Exception
            ps.Combo_Setup(Nothing)
            g_MsgBx("Unable to connect to the database server: " & ex.Message, MsgBoxStyle.OkOnly)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Column 0 of the sp_databases result is DATABASE_NAME. skipdb True lets the list load even
    ''' while the Database setting is blank or wrong.
    ''' </summary>
    Friend Sub PropGrid_EventHandlerGetDatabaseNames(ByVal ps As PropertySpec)
        Try
            ps.Combo_Setup(GetSqlArray("EXEC sp_databases", 0, True))
        Catch ex As Exception
            ps.Combo_Setup(Nothing)
            g_MsgBx("Unable to connect to the database server: " & ex.Message, MsgBoxStyle.OkOnly)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Any error here leaves the combo as it was.
    ''' </summary>
    Friend Sub PropGrid_EventHandlerGetServerNames(ByVal ps As PropertySpec)
        On Error Resume Next
        ps.Combo_Setup(GetServerNames(False))
    End Sub

    ''' <summary>
    ''' Local instances come from the registry value InstalledInstances. The default instance
    ''' MSSQLSERVER maps to the bare machine name and named instances to MACHINE\NAME, so PC1 with
    ''' MSSQLSERVER and SQLEXPRESS yields "PC1" and "PC1\SQLEXPRESS". Registry errors are swallowed
    ''' and leave the list empty.
    ''' </summary>
    Private Function GetServerNames(localonly As Boolean) As String()
        Dim ret As New ArrayList
        Try
            Dim rKey As RegistryKey = _
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server")
            Dim instanceList As String() = CType(rKey.GetValue("InstalledInstances"), String())
            rKey.Close()

            If instanceList.Length > 0 Then
                For Each instance In instanceList
                    If instance = "MSSQLSERVER" Then
                        ret.Add(System.Environment.MachineName)
                    Else
                        ret.Add(System.Environment.MachineName & "\" & instance)
                    End If
                Next instance
            End If
        Catch ex As Exception
            'catch the exceptions
        End Try

        ' Network enumeration through SQLDMO is 1-based and skips "(local)"; a server found both
        ' locally and on the network can appear twice.
        If Not localonly Then
            Try
                Dim sqlList As New SQLDMO.Application
                Dim names = sqlList.ListAvailableSQLServers
                Dim i As Integer
                For i = 1 To names.Count
                    If names.Item(i) <> "(local)" Then ret.Add(names.Item(i))
                Next
            Catch ex As Exception
                'do nothing
            End Try
        End If

        ' The single "" keeps SetDefaults' index 0 valid and leaves the Server key out of the
        ' connection string.
        If localonly And ret.Count = 0 Then ret.Add("")

        Return CType(ret.ToArray(GetType(String)), String())
    End Function

    Private Function GetSqlArray(sql As String, colno As Integer, skipdb As Boolean, Optional db As String = Nothing) As String()
        Const timeout As String = "Connect Timeout=1;" 'Dont want to wait 90sec for a server to timeout

        Dim rdr As SqlDataReader = Nothing
        Dim cmd As SqlCommand
        Dim sqlcon As SqlConnection = Nothing
        Dim list As New ArrayList

        Try
            sqlcon = New SqlConnection(timeout & ConnectString(skipdb))
            sqlcon.Open()
            cmd = New SqlCommand(sql, sqlcon)
            If db IsNot Nothing Then cmd.Parameters.AddWithValue("@db", db)
            rdr = cmd.ExecuteReader
            While rdr.Read
                list.Add(rdr.GetString(colno))
            End While
        Catch ex As SqlException
            Throw ex
        Finally
            If rdr IsNot Nothing Then rdr.Close()
            If sqlcon IsNot Nothing Then sqlcon.Close()
        End Try
        Return CType(list.ToArray(GetType(String)), String())
    End Function

End Class
