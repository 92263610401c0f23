' Adapts the shared database-output base class to Oracle. It supplies the identifier quotes and
' ':p' parameter prefix used when SQL is built, maps field types to Oracle column types, and
' creates Oracle connections, commands and adapters from a connection string built out of the
' serialized settings. The property grid reads and writes those same settings through the GetValue
' and SetValue handlers, which first let the base class handle each property. The table-name
' drop-down is filled by querying all_tables over a fresh connection that is opened and disposed
' on each call.
Imports IW2019MAIN.iwoBase.CapabilitiesEnum

<System.Runtime.InteropServices.ComVisible(False)>
Public Class iwoDbOracle : Inherits iwoBaseDb
#Region "Properties"
	''' <summary>
	''' Settings serialized to XML under the element names shown; ConnectString rebuilds the
	''' connection string from them each time it is read.
	''' </summary>
	<System.Xml.Serialization.XmlElement("IntegratedSecurity")> Public m_IntegratedSecurity As Boolean = False
	<System.Xml.Serialization.XmlElement("Username")> Public m_Username As String = ""
	<System.Xml.Serialization.XmlElement("Password")> Public m_Password As String = ""
	<System.Xml.Serialization.XmlElement("Database")> Public m_Database As String = ""
	<System.Xml.Serialization.XmlElement("ConnectString")> Public m_ConnectString As String = ""
#End Region

	''' <summary>
	''' Sets the quoting and parameter-prefix values the base class uses when it builds SQL; Oracle
	''' quotes identifiers with double quotes, so quoted names keep their case.
	''' </summary>
	Sub New()
		m_DbSqlPrefix = """"
		m_DbSqlPostfix = """"
		m_DbParaSql = ":p"
		m_DbParaName = ":p"
	End Sub

	Friend Overrides Function StatName() As String
		Return "OR" ' Oracle
	End Function
	Public Overrides Function ToString() As String
		Return "Oracle Database"
	End Function
	''' <summary>
	''' Resets only the free-form connect string; the credentials and database name keep their
	''' current values.
	''' </summary>
	Friend Overrides Sub SetDefaults(ByVal name As String)
		m_TableName = name
		m_ConnectString = ""
	End Sub
	Friend Overrides Function Capabilities() As iwoBase.CapabilitiesEnum
		Return CapabilitiesEnum.All
	End Function

	''' <summary>
	''' Builds the string in a fixed order and leaves out empty fields. For example, Username u,
	''' Password p and Database db give "User Id=u;Password=p;Data Source=db;", and m_ConnectString
	''' is then appended exactly as entered. skipdb is not consulted.
	''' </summary>
	Friend Overloads Overrides ReadOnly Property ConnectString(Optional ByVal skipdb As Boolean = False) As String
		Get
			Dim sConn As String = ""

			If m_IntegratedSecurity Then
				sConn &= "Integrated Security=yes;"
			End If

			If m_Username <> "" Then
				sConn &= "User Id=" & m_Username & ";"
			End If

			If m_Password <> "" Then
				sConn &= "Password=" & m_Password & ";"
			End If


			If m_Database <> "" Then
				sConn &= "Data Source=" & m_Database & ";"
			End If

			' No separator is added before this text, so it should consist of complete key=value
			' pairs.
			sConn &= m_ConnectString

			Return sConn
		End Get
	End Property

	''' <summary>
	''' Only the Database setting is required. When it is empty, a message is logged through
	''' m_import and False is returned without any attempt to connect.
	''' </summary>
	Protected Overrides ReadOnly Property ConnectStringOK() As Boolean
		Get
			Dim ok As Boolean = True
			If m_Database = "" Then
				m_import.Log_Message(basSWLang.g_Text("errDbConnect") & " Database Name not specified")
				ok = False
			End If
			Return ok
		End Get
	End Property

	''' <summary>
	''' Uses its own connection, separate from m_con, to load every row of the quoted table into a
	''' DataSet for the viewer. Any error is shown in a message box instead of being propagated.
	''' </summary>
	Friend Overrides Sub Dialog_ViewTable()
		Try
			Dim cn As New System.Data.OracleClient.OracleConnection(ConnectString)
			Dim ds As New DataSet
			Dim dblist As New System.Data.OracleClient.OracleDataAdapter("SELECT * FROM " & DbQuote(m_TableName), cn)
			dblist.Fill(ds, "TableDS")
			frmTableViewer.DialogViewDataSet(ds, m_TableName)
			cn.Close()
		Catch ex As Exception
			g_MsgBx("View Table Failed: " & ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Maps the field's type name to an Oracle column type; any type not listed, including Text,
	''' becomes VARCHAR2(255).
	''' </summary>
	Protected Overrides Function FieldDataType(ByVal fld As iwiBase_Field) As String
		Select Case fld.m_DataType
			Case "Memo"
				Return "LONG"
			Case "DateTime"
				Return "DATE"
			Case "Double"
				Return "FLOAT"
			Case "Long"
				Return "INT"
			Case Else
				Return "VARCHAR2(255)" ' Text
		End Select
	End Function
	''' <summary>
	''' Counts matching rows in all_tables through a bound parameter on the shared m_con, which must
	''' already be open. The name is compared exactly, so its case must match the stored name. If
	''' the query fails for any reason, the table is treated as existing.
	''' </summary>
	Protected Overrides Function TableExists() As Boolean
		Dim cmd As System.Data.OracleClient.OracleCommand = Nothing
		Try
			cmd = New System.Data.OracleClient.OracleCommand("SELECT COUNT(*) FROM all_tables WHERE table_name = :tname", m_con)
			cmd.Parameters.AddWithValue(":tname", m_TableName)
			TableExists = CInt(cmd.ExecuteScalar()) > 0
		Catch ex As Exception
			TableExists = True
		Finally
			If cmd IsNot Nothing Then cmd.Dispose()
		End Try
	End Function
	''' <summary>
	''' Runs the statement on m_con and returns the affected-row count reported by the provider.
	''' </summary>
	Protected Overrides Function ExecuteNonQuery(ByVal sql As String) As Integer
		Return (New System.Data.OracleClient.OracleCommand(sql, m_con)).ExecuteNonQuery()
	End Function
	Protected Overrides Function NewConnection() As System.Data.IDbConnection
		Return New System.Data.OracleClient.OracleConnection(ConnectString)
	End Function
	Protected Overrides Function NewCommand() As System.Data.IDbCommand
		Return New System.Data.OracleClient.OracleCommand
	End Function
	''' <summary>
	''' Each adapter gets its own unopened connection, built from the current settings.
	''' </summary>
	Protected Overrides Function NewDataAdapter(ByVal sql As String) As System.Data.IDbDataAdapter
		Return New System.Data.OracleClient.OracleDataAdapter(sql, New System.Data.OracleClient.OracleConnection(ConnectString))
	End Function

	''' <summary>
	''' Rebuilds the property bag from scratch and wires up its get and set events. The numeric
	''' prefixes make the categories sort in the intended order, and the base class adds its own
	''' entries to the mandatory category.
	''' </summary>
	Friend Overrides Sub PropertyBag_Init()
		Dim isel As PropertySpec
		m_PropertyBag = New PropertyBag
		AddHandler m_PropertyBag.GetValue, AddressOf PropertyBag_GetValue
		AddHandler m_PropertyBag.SetValue, AddressOf PropertyBag_SetValue
		Dim Cat As String = "1. " & basSWLang.g_Text("propCat_Mandatory")

		m_PropertyBag.Properties.Add(New PropertySpec("Database", "Database", GetType(System.String), Cat, "Oracle Database name to connect to.", ""))

		' The table-name field is a combo box whose list is filled on demand by
		' PropGrid_EventHandlerGetTableNames.
		isel = New PropertySpec("TableName", basSWLang.g_Text("propTableName"), GetType(System.String), Cat, "Output table name.", "")
		m_PropertyBag.Properties.Add(isel.Combo_Setup(Nothing))
		AddHandler isel.Combo_GetValuesEvent, AddressOf PropGrid_EventHandlerGetTableNames
		PropertyBag_Init_BASE(Cat)

		Cat = "2. " & basSWLang.g_Text("propCat_Server")
		m_PropertyBag.Properties.Add(New PropertySpec("IntegratedSecurity", "Integrated Security", GetType(System.Boolean), Cat, "Sets the authentication method, True: use Integrated Security, False: use entered Username and Password)", False))
		m_PropertyBag.Properties.Add(New PropertySpec("Username", basSWLang.g_Text("propUsername"), GetType(System.String), Cat, "Username, not used with Integrated Security.", ""))
		m_PropertyBag.Properties.Add(New PropertySpec("Password", basSWLang.g_Text("propPassword"), GetType(System.String), Cat, "Password, not used with Integrated Security.", ""))

		Cat = "3. " & basSWLang.g_Text("propCat_Optional")
		' These three text settings are edited in the frmEdit dialog through
		' PropertyBag_EventHandlerEditor rather than inline.
		isel = New PropertySpec("ConnectString", basSWLang.g_Text("propConnectString"), GetType(System.String), Cat, "Connect string properties in addition to the Server, Integrated Security, Database, Username and Password properties can be specified here.", "")
		AddHandler isel.Editor_EditValueEvent, AddressOf PropertyBag_EventHandlerEditor
		m_PropertyBag.Properties.Add(isel.Editor_Setup())
		isel = New PropertySpec("PreImportSQL", basSWLang.g_Text("propPreImportSQL"), GetType(System.String), Cat, basSWLang.g_Text("propPreImportSQLHelp"), "")
		AddHandler isel.Editor_EditValueEvent, AddressOf PropertyBag_EventHandlerEditor
		m_PropertyBag.Properties.Add(isel.Editor_Setup())
		isel = New PropertySpec("PostImportSQL", basSWLang.g_Text("propPostImportSQL"), GetType(System.String), Cat, basSWLang.g_Text("propPostImportSQLHelp"), "")
		AddHandler isel.Editor_EditValueEvent, AddressOf PropertyBag_EventHandlerEditor
		m_PropertyBag.Properties.Add(isel.Editor_Setup())
	End Sub
	''' <summary>
	''' Passes the current value to frmEdit by reference and writes back whatever the dialog leaves
	''' in it.
	''' </summary>
	Private Sub PropertyBag_EventHandlerEditor(ByVal ps As PropertySpec, ByRef value As Object)
		Dim valuestr As String = value
		frmEdit.Dialog(ps.Name, valuestr)
		value = valuestr
	End Sub

	''' <summary>
	''' Properties the base class does not handle are answered here by tag. The password is never
	''' returned; a fixed mask is shown when one is set. An unknown tag yields Nothing.
	''' </summary>
	Private Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
		If PropertyBag_GetValue_BASE(sender, e) Then Exit Sub
		Dim o As Object = Nothing

		Select Case e.Property.Tag
		Case "Database" : o = m_Database
		Case "TableName" : o = m_TableName
		Case "IntegratedSecurity" : o = m_IntegratedSecurity
		Case "Username" : o = m_Username
		Case "Password"
			If m_Password = "" Then
				o = ""
			Else
				o = "**********"
			End If
		Case "ConnectString" : o = m_ConnectString
		Case "PreImportSQL" : o = m_PreImportSQL
		Case "PostImportSQL" : o = m_PostImportSQL
		End Select
		e.Value = o
	End Sub
	''' <summary>
	''' Mirrors GetValue. Values are assigned with implicit conversion, so the IntegratedSecurity
	''' value must be convertible to Boolean.
	''' </summary>
	Private Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
		If PropertyBag_SetValue_BASE(sender, e) Then Exit Sub
		Dim v As Object = e.Value

		Select Case e.Property.Tag
		Case "Database" : m_Database = v
		Case "TableName" : m_TableName = v
		Case "IntegratedSecurity" : m_IntegratedSecurity = v
		Case "Username" : m_Username = v
		Case "Password" : m_Password = v
		Case "ConnectString" : m_ConnectString = v
		Case "PreImportSQL" : m_PreImportSQL = v
		Case "PostImportSQL" : m_PostImportSQL = v
		End Select
	End Sub

	''' <summary>
	''' Fills the combo box with every table name the connected user can see. On failure, the list
	''' is cleared and the error is shown.
	''' </summary>
	Friend Sub PropGrid_EventHandlerGetTableNames(ByVal ps As PropertySpec)
		Try
			ps.Combo_Setup(GetOracleArray("SELECT table_name FROM all_tables", 0))
		Catch ex As Exception
			ps.Combo_Setup(Nothing)
			MsgBox("Unable to connect to the database server: " & ex.Message, MsgBoxStyle.OkOnly, g_SoftwareName)
		End Try
	End Sub
	Friend Sub PropGrid_EventHandlerGetDatabaseNames(ByVal ps As PropertySpec)
		Try
		Catch ex As Exception
			ps.Combo_Setup(Nothing)
			MsgBox("Unable to connect to the database server: " & ex.Message, MsgBoxStyle.OkOnly, g_SoftwareName)
		End Try
	End Sub

	''' <summary>
	''' Returns a connection that is already open; the caller owns it and must dispose of it.
	''' </summary>
	Private Function GetConnection() As System.Data.OracleClient.OracleConnection
		Dim conn As New System.Data.OracleClient.OracleConnection(ConnectString)
		conn.Open()
		Return conn
	End Function
	''' <summary>
	''' Reads column colno of each row as a string, so three matching rows give a three-element
	''' array. The reader and connection are released in Finally, even when an error is rethrown. An
	''' empty result returns Nothing rather than an empty array.
	''' </summary>
	Private Function GetOracleArray(ByVal sql As String, ByVal colno As Integer) As String()
		Dim cmd As System.Data.OracleClient.OracleCommand
		Dim rdr As System.Data.OracleClient.OracleDataReader = Nothing
		Dim conn As System.Data.OracleClient.OracleConnection = Nothing
		Dim results As New System.Collections.ArrayList
		Try
			conn = GetConnection()
			cmd = New System.Data.OracleClient.OracleCommand(sql, conn)
			rdr = cmd.ExecuteReader()
			While rdr.Read()
				results.Add(rdr.GetString(colno))
			End While
		Catch ex As System.Data.OracleClient.OracleException
			Throw (ex)
		Finally
			If rdr IsNot Nothing Then rdr.Close()
			If conn IsNot Nothing Then conn.Dispose()
		End Try
		If results.Count = 0 Then Return Nothing
		Dim retstr(results.Count - 1) As String
		results.CopyTo(retstr)
		Return retstr
	End Function
End Class
