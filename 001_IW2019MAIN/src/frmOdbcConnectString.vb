' Edits the ODBC connect string of an iwoDbOdbc object in three linked views: the raw string, a
' prefix combo holding a driver or DSN, and nine key/value rows with caption and hint labels.
' Dialog builds a throwaway form, and Dialog_private wires the control arrays, loads the lookup
' tables through odbc_init, shows the form modally and writes the string back only on OK. Edits
' flow one way at a time: string to rows in conn_StringChanged, rows to string in
' conn_PartChanged, and prefix to default rows and then to string in conn_PrefixChanged. Each of
' these sets m_NoEvents while it writes controls, so the TextChanged handlers do not re-enter.
' m_arr holds one record per known driver: prefix, quick-select name and dialect name, followed by
' groups of four (key, default value, caption, hint) starting at MARR_PARTS_IDX. The test button
' opens the string with ADODB and reports the number of tables.
Partial Friend Class frmOdbcConnectString
	Inherits System.Windows.Forms.Form
	'
	' function: This form is used to help connect to different ODBC data
	'           sources. In some ways it is like the ODBC dialog,
	'           but it does not create DNS entries. It instead creates
	'           entries which can go into a configuration file.
	'           It has its own list of data source types.
	'
	' Local variable declarations
	'
	
	' Output setting. The object we changed.
	Dim m_output As iwoDbOdbc
	' Std arrays for TextBoxes
	Dim Text1() As System.Windows.Forms.TextBox
	''' <summary>
	''' Row d of the form is the set Text2(d), Text1(d), Label1(d), Label2(d): Text2 holds the key,
	''' Text1 the value, Label1 the caption and Label2 the hint, as conn_PrefixChanged fills them
	''' from a record group.
	''' </summary>
	Dim Text2() As System.Windows.Forms.TextBox
	Dim Label1() As System.Windows.Forms.Label
	Dim Label2() As System.Windows.Forms.Label
	' Number of items per ODBC-type, max.
	Const m_LastPartIdx As Integer = 8
	''' <summary>
	''' Index of the first four-element group in an m_arr record. In the SQL Server record, indexes
	''' 3..6 are "Database", "mydb", "Database Name" and "", and the next group starts at 7.
	''' </summary>
	Const MARR_PARTS_IDX As Integer = 3
	' Definition arr, contains the definitions for all supported ODBC drivers
	Dim m_arr As Object
	
	' Prevents repeated updating of events
	Dim m_NoEvents As Boolean
	
	' Collection with SQL dialects, keyed by the dialect name in arr(0).
	' Each entry is an array with the quoting symbols for field names and
	' String constants, the DateTime formatting, for example
	' "'yyyy-mm-dd hh:nn:ss'" in MySQL or "\#mm/dd/yyyy hh:nn:ss\#" in Access,
	' followed by the lists of string, numeric and date types.
	Dim m_SqlDialects As Collection
	''' <summary>
	''' Each call gets a fresh form, which is disposed after the modal run. Only the m_ConnectString
	''' member of output is changed, and only when the user confirms.
	''' </summary>
	Friend Shared Function Dialog(ByRef output As iwoDbOdbc) As Boolean ' ok if return true
		Dim frmh As frmOdbcConnectString
		frmh = New frmOdbcConnectString()
		Dialog = frmh.Dialog_private(output)
		frmh.Dispose()
	End Function
	
	' Dialog for configuring a DBOutput object.
	Private Function Dialog_private(ByRef output As iwoDbOdbc) As Boolean ' ok if return true
		On Error Resume Next
		Dim c As Integer
		
		If output Is Nothing Then
			Return False
		End If
		
		' Kept so that the OK branch below can write the edited string back.
		m_output = output
		
		'UPGRADE_WARNING: TextBox array Text1() has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0EED7AB3-A3B6-48C0-8228-187CF25C5A75"'
		Text1 = New System.Windows.Forms.TextBox() {_Text1_0, _Text1_1, _Text1_2, _Text1_3, _Text1_4, _Text1_5, _Text1_6, _Text1_7, _Text1_8}
		'UPGRADE_WARNING: TextBox array Text2() has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0EED7AB3-A3B6-48C0-8228-187CF25C5A75"'
		Text2 = New System.Windows.Forms.TextBox() {_Text2_0, _Text2_1, _Text2_2, _Text2_3, _Text2_4, _Text2_5, _Text2_6, _Text2_7, _Text2_8}
		'UPGRADE_WARNING: Label array Label1() has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0EED7AB3-A3B6-48C0-8228-187CF25C5A75"'
		Label1 = New System.Windows.Forms.Label() {_Label1_0, _Label1_1, _Label1_2, _Label1_3, _Label1_4, _Label1_5, _Label1_6, _Label1_7, _Label1_8}
		'UPGRADE_WARNING: Label array Label2() has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0EED7AB3-A3B6-48C0-8228-187CF25C5A75"'
		Label2 = New System.Windows.Forms.Label() {_Label2_0, _Label2_1, _Label2_2, _Label2_3, _Label2_4, _Label2_5, _Label2_6, _Label2_7, _Label2_8}
		
		' The handlers are attached at run time because the control arrays only exist from this
		' point on. All 18 boxes share one handler that rebuilds the string.
		For c = 0 To 8
			AddHandler Text1(c).TextChanged, New System.EventHandler(AddressOf Text1or2_TextChanged)
			AddHandler Text2(c).TextChanged, New System.EventHandler(AddressOf Text1or2_TextChanged)
		Next 
		
		' Must run before the string is loaded, since conn_StringChanged looks up prefixes in
		' m_arr and would find nothing without it.
		odbc_init()
		
		Me.Text = g_Text("frmOdbc_Caption")
		txtInfo.Text = g_Text("frmOdbc_Help", vbCrLf)
		lblQuickSelect.Text = g_Text("frmOdbc_QuickSelect")
		lblConnectPrefix.Text = g_Text("frmOdbc_ConnectPrefix")
		lblConnectProperties.Text = g_Text("frmOdbc_ConnectProp")
		cmdTestConnect.Text = g_Text("frmOdbc_TestConnection")
		cmdCancel.Text = g_Text("btnCancel")
		cmdSave.Text = g_Text("btnSave")
		
		txtConnectString.Text = m_output.m_ConnectString 'txtConnectString_TextChanged
		' Called explicitly because assigning an unchanged value, for example an empty string to
		' an empty box, raises no TextChanged, and the rows and labels would then stay unfilled.
		txtConnectString_TextChanged(txtConnectString, New System.EventArgs())
		
		' On Cancel or close, m_ConnectString is left exactly as it was.
		If ShowDialog() = System.Windows.Forms.DialogResult.OK Then
			m_output.m_ConnectString = txtConnectString.Text
			Dialog_private = True
		Else
			Dialog_private = False
		End If
	End Function
	
	''' <summary>
	''' Looks the dialect record up by name. When the name is not a key, Collection.Item raises an
	''' error that Resume Next skips, v stays empty, and the "default" record is used instead.
	''' </summary>
	Private Sub SqlDialectSet(ByVal dialect As String)
		On Error Resume Next
		
		Dim v As Object
		v = m_SqlDialects.Item(dialect)
		If Not IsArray(v) Then
			v = m_SqlDialects.Item("default")
		End If
	End Sub
	Private Sub SqlDialectsAdd(ByRef arr As Object)
		On Error Resume Next
		' Element 0 is the key. Adding a duplicate name raises an error that Resume Next swallows,
		' so the first record with that name is kept.
		m_SqlDialects.Add(arr, arr(0)) ' The first element is the key
	End Sub
	
	Private Sub odbc_init()
		On Error Resume Next
		
		Dim v As Object
		Dim drivers As Object
		
		' Each dialect record holds: name, field-name quoting, string quote, date format, string
		' types, numeric types, date types.
		m_SqlDialects = New Collection
		' Following https://www.webmonkey.com/2004/04/sql_traits/
		SqlDialectsAdd(New Object(){"default", "", "\", "\#mm/dd/yyyy hh:nn:ss\#", "VARCHAR(255)", "FLOAT", "DATETIME"})
		' Table 1: Propertiy of data types, for string and constant fields
		' Table 3: Format of Date and Time fields
		SqlDialectsAdd(New Object(){"Access", "[]", "'", "\#mm/dd/yyyy hh:nn:ss\#", "Text,Memo", "Double,Long", "DateTime"})
		' Table 1.
		SqlDialectsAdd(New Object(){"MySQL", "`", "\", "\'yyyy-mm-dd hh:nn:ss\'", "VARCHAR(255),LONGTEXT,MEDIUMTEXT," & "TEXT,TINYTEXT,LONGBLOB,MEDIUMBLOB,BLOB,TINYBLOB,BINARY,VARBINARY,CHAR,ENUM,SET", "DOUBLE,INT,TINYINT,BIT,BOOL,BOOLEAN,SMALLINT,MEDIUMINT,INTEGER,BIGINT,FLOAT,DOUBLE PRECISION,REAL,DECIMAL,DEC,NUMERIC,FIXED,YEAR", "DATETIME,DATE,TIME,TIMESTAMP"})
		' Table 1
		SqlDialectsAdd(New Object(){"SQL Server", "[]", "'", "\'yyyy-mm-dd hh:nn:ss\'", "varchar(255),text,char,nchar,nvarchar,ntext,binary,varbinary,image", "float,int,real,smallint,tinyint,bit,bigint,decimal,numeric,money,smallmoney", "datetime,smalldatetime"})
		' table 1
		SqlDialectsAdd(New Object(){"Interbase", "", "\", "\#mm-ddd-yyyy hh:nn:ss\#", "VARCHAR(255),CHAR,CHARACTER,CHARACTER VARYING,NCHAR,NATIONAL CHARACTER,NATIONAL CHAR,BLOB", "DOUBLE PRECISION,INTEGER,SMALLINT,FLOAT,DECIMAL,NUMERIC", "DATE"})
		' table 1
		SqlDialectsAdd(New Object(){"Firebird", """", "\", "\#mm-ddd-yyyy hh:nn:ss\#", "VARCHAR(255),CHAR,CHARACTER,CHARACTER VARYING,NCHAR,NATIONAL CHARACTER,NATIONAL CHAR,BLOB", "DOUBLE PRECISION,INTEGER,SMALLINT,FLOAT,DECIMAL,NUMERIC", "DATE"})
		
		' Driver details; those with a name are listed in quick select
		m_arr = Nothing
		' Driver record layout: [0] the prefix, matched without regard to case against the text
		' before the first ';'; [1] the quick-select name, where empty means hidden; [2] the
		' dialect name; then key/default/caption/hint groups. A record may have at most nine
		' groups, one per row, and MySQL uses the most with six.
		array_Add(m_arr, New Object(){"DRIVER={SQL Server}", "SQL Server - ODBC Driver", "SQL Server", "Database", "mydb", "Database Name", "", "Server", "(local)", "Server", "", "Trusted_Connection", "yes", "Trusted Connection", "yes = Login with Windows username", "Uid", "", "Username", "Required when not using a Trusted Connection", "Pwd", "", "Password", "Required when not using a Trusted Connection"})
		array_Add(m_arr, New Object(){"DRIVER={Oracle ODBC Driver}", "Oracle - ODBC Driver", "Oracle", "Uid", "", "Username", "", "Pwd", "", "Password", "", "Dbq", "mydb", "Database Name", ""})
		array_Add(m_arr, New Object(){"DRIVER={Microsoft ODBC for Oracle}", "Oracle - Microsoft ODBC Driver", "Oracle", "Uid", "", "Username", "", "Pwd", "", "Password", "", "Server", "OracleServer.world", "Server", ""})
		array_Add(m_arr, New Object(){"DRIVER={Microsoft ODBC Driver for Oracle}", "", "Oracle", "Uid", "", "Username", "", "Pwd", "", "Password", "", "ConnectString", "OracleServer.world", "Server", ""})
		array_Add(m_arr, New Object(){"DRIVER={MySQL ODBC 3.51 Driver}", "MySQL - ODBC Driver", "MySQL", "Uid", "root", "Username", "", "Pwd", "", "Password", "", "DB", "mydb", "Database Name", "Mandatory, do not leave blank!", "Server", "localhost", "Server", "", "Port", "3306", "Server Port", "", "Option", "3", "Options", "3 is required for inserts to work!"})
		array_Add(m_arr, New Object(){"DRIVER={INTERSOLV InterBase ODBC Driver (*.gdb)}", "Interbase - Intersolv ODBC Driver", "Interbase", "Uid", "SYSDBA", "Username", "", "Pwd", "masterkey", "Password", "", "DB", "localhost:C:\path\mydb.gdb", "Database File (.gdb)", "Enter as Hostname + Colon(:) + Full DB Path"})
		array_Add(m_arr, New Object(){"DRIVER={Easysoft IB6 ODBC}", "Interbase - Easysoft ODBC Driver", "Interbase", "Uid", "SYSDBA", "Username", "", "Pwd", "masterkey", "Password", "", "DB", "localhost:C:\path\mydb.gdb", "Database File (.gdb)", "Enter as Hostname + Colon(:) + Full DB Path"})
		array_Add(m_arr, New Object(){"DRIVER={Firebird/InterBase(r) driver}", "Firebird/Interbase - ODBC Driver", "Firebird", "UID", "SYSDBA", "Username", "", "PWD", "masterkey", "Password", "", "DBNAME", "localhost:C:\path\mydb.gdb", "Database File (.gdb)", "Enter as Hostname + Colon(:) + Full DB Path", "CHARSET", "", "Character set", "", "DIALECT", "1", "Dialect", "1-3"})
		array_Add(m_arr, New Object(){"DRIVER={Microsoft dBase Driver (*.dbf)}", "dBase - ODBC Driver", "dBase", "Dbq", "c:\path", "Database Path", "Specify mytable.dbf in SQL statements", "Driver ID", "277", "DriverID", ""})
		array_Add(m_arr, New Object(){"DRIVER={Microsoft dBase-Treiber (*.dbf)}", "", "dBase", "Dbq", "c:\path", "Database Path", "Specify mytable.dbf in SQL statements", "Driver ID", "277", "DriverID", ""})
		array_Add(m_arr, New Object(){"DRIVER={Driver do Microsoft dBase (*.dbf)}", "", "dBase", "Dbq", "c:\path", "Database Path", "Specify mytable.dbf in SQL statements", "Driver ID", "277", "DriverID", ""})
		array_Add(m_arr, New Object(){"DRIVER={Microsoft Paradox Driver (*.db )}", "Paradox - ODBC Driver", "Paradox", "Dbq", "c:\path", "Database Path", "", "DefaultDir", "c:\path", "Default Dir", "", "CollatingSequence", "ASCII", "Collating Sequence", "", "Fil", "Paradox 5.X", "", "", "DriverID", "538", "Driver ID", ""})
		array_Add(m_arr, New Object(){"DRIVER={Microsoft Paradox-Treiber (*.db )}", "", "Paradox", "Dbq", "c:\path", "Database Path", "", "DefaultDir", "c:\path", "Default Dir", "", "CollatingSequence", "ASCII", "Collating Sequence", "", "Fil", "Paradox 5.X", "", "", "DriverID", "538", "Driver ID", ""})
		array_Add(m_arr, New Object(){"DRIVER={Driver do Microsoft Paradox (*.db )}", "", "Paradox", "Dbq", "c:\path", "Database Path", "", "DefaultDir", "c:\path", "Default Dir", "", "CollatingSequence", "ASCII", "Collating Sequence", "", "Fil", "Paradox 5.X", "", "", "DriverID", "538", "Driver ID", ""})
		array_Add(m_arr, New Object(){"DRIVER={Microsoft Access Driver (*.mdb)}", "", "Access", "Uid", "admin", "Username", "", "Pwd", "", "Password", "", "Dbq", "c:\path\mydb.mdb", "Database File", ""})
		array_Add(m_arr, New Object(){"DRIVER={Microsoft Access-Treiber (*.mdb)}", "", "Access", "Uid", "admin", "Username", "", "Pwd", "", "Password", "", "Dbq", "c:\path\mydb.mdb", "Database File", ""})
		array_Add(m_arr, New Object(){"DRIVER={Driver do Microsoft Access (*.mdb)}", "", "Access", "Uid", "admin", "Username", "", "Pwd", "", "Password", "", "Dbq", "c:\path\mydb.mdb", "Database File", ""})
		With txtPrefix
			.Items.Clear()
			' The prefix list offers each installed driver as DRIVER={name} and each DSN as
			' DSN=name. Only entries whose text equals an m_arr prefix bring default rows.
			drivers = GetInstalledDrivers()
			For	Each v In drivers
				.Items.Add("DRIVER={" & v & "}")
			Next v
			Dim lstDsn() As String
			lstDsn = GetDsnList()
			' GetDsnList can return Nothing, and For Each over Nothing would fail, so the guard is
			' needed.
			If Not lstDsn Is Nothing Then
				Dim lstDsn2() As String = GetDsnList()
				For Each dsname As String In lstDsn2
					.Items.Add("DSN=" & dsname)
				Next
			End If
		End With
		With txtQuickSelect
			.Items.Clear()
			' Only records with a non-empty name in element 1 are offered, so the localized
			' Access, dBase and Paradox variants never appear here.
			For	Each v In m_arr
				If Len(v(1)) > 0 Then
					.Items.Add(v(1))
				End If
			Next v
		End With
	End Sub
	Private Sub conn_StringChanged()
		On Error Resume Next
		
		Dim v As Object
		Dim c As Integer
		Dim exists As Boolean
		Dim b1 As Boolean
		Dim s1 As String
		Dim s2 As String
		Dim v2 As Object
		Dim d As Integer
		Dim last_d As Integer
		Dim x As Integer
		Dim pos As Integer
		Dim txt As String
		Dim prefix As String = ""
		
		' v2() arr containing [Tag-Name, Value] pairs following the prefix
		
		m_NoEvents = True
		
		' The string is split on ';'. Element 0 is the prefix, and every later segment is cut at
		' its first '=' into key and value. A segment without '=' becomes a key with an empty
		' value.
		txt = txtConnectString.Text
		If Len(txt) = 0 Then
			last_d = -1
		Else
			Dim vStr_Renamed() As String
			vStr_Renamed = Split(txt, ";")
			last_d = UBound(vStr_Renamed)
			prefix = Trim(vStr_Renamed(0))
			Dim q As Integer
			Dim first_q As Integer
			Dim j As Integer
			first_q = 1
			q = 0
			' Sized one larger than needed and trimmed at the ReDim below. Example: "DRIVER={SQL
			' Server};Server=(local);Database=mydb;" gives the pairs [Server,(local)],
			' [Database,mydb] and ["",""] from the trailing ';', so last_d is 2.
			v2 = New Object(last_d) {}
			For j = first_q To last_d
				txt = vStr_Renamed(j)
				pos = InStr(1, txt, "=")
				If pos = 0 Then
					pos = Len(txt) + 1
				End If
				s1 = Microsoft.VisualBasic.Left(txt, pos - 1)
				s2 = Mid(txt, pos + 1)
				v2(q) = New String(){s1, s2}
				q = q + 1
			Next j
			last_d = q - 1
			ReDim Preserve v2(last_d)
		End If
		
		' Rows past the parsed pairs are blanked. Pairs past the ninth are not shown, and a later
		' row edit rebuilds the string without them.
		For	d = 0 To m_LastPartIdx
			If Not (d > last_d) Then
				Text2(d).Text = CStr(v2(d)(0))
				Text1(d).Text = CStr(v2(d)(1))
			Else
				Text2(d).Text = ""
				Text1(d).Text = ""
			End If
		Next d
		
		If txtPrefix.Text <> prefix Then
			txtPrefix.Text = prefix
		End If
		
		exists = False
		
		' After Exit For, v still holds the matched record, which the label loop below uses.
		For	Each v In m_arr
			If UCase(prefix) = UCase(v(0)) Then
				exists = True
				Exit For
			End If
		Next v
		' clear out unused fields
		If exists Then
			x = UBound(v)
			For	d = 0 To m_LastPartIdx
				s1 = UCase(Text2(d).Text)
				b1 = False
				If Len(s1) > 0 Then
					' Captions come from the group whose key matches the row key without regard to
					' case, whatever the row order. Example: row key "server" in the SQL Server
					' record matches index 7, so its labels become "Server" and "".
					For	c = MARR_PARTS_IDX To x Step 4
						If UCase(v(c)) = s1 Then
							Label1(d).Text = CStr(v(c + 2))
							Label2(d).Text = CStr(v(c + 3))
							b1 = True
							Exit For
						End If
					Next c
				End If
				If Not b1 Then
					Label1(d).Text = ""
					Label2(d).Text = ""
				End If
			Next d
		Else
			For	d = 0 To m_LastPartIdx
				Label1(d).Text = ""
				Label2(d).Text = ""
			Next d
		End If
		' Any edit makes the earlier test result stale, so the status is reset.
		m_NoEvents = False
		
		odbc_ConnectionTestClear()
	End Sub
	
	Private Sub conn_PartChanged()
		On Error Resume Next
		
		Dim txt As String
		Dim c As Integer
		m_NoEvents = True
		' Rebuilds the string as prefix;key=value; for each row whose key is not blank. A value
		' with a blank key is dropped. Example: prefix "DSN=x" and the row Uid/sa give
		' "DSN=x;Uid=sa;". The result always ends in ';'.
		txt = txtPrefix.Text & ";"
		For	c = 0 To m_LastPartIdx
			If Len(Trim(Text2(c).Text)) > 0 Then
				txt = txt & Text2(c).Text & "=" & Text1(c).Text & ";"
			End If
		Next c
		' m_NoEvents keeps this assignment from reparsing the string back into the rows.
		txtConnectString.Text = txt
		m_NoEvents = False
		odbc_ConnectionTestClear()
	End Sub
	
	Private Sub conn_PrefixChanged()
		On Error Resume Next
		
		Dim c As Integer
		Dim d As Integer
		Dim v As Object
		Dim prefix As String
		Dim exists As Boolean
		
		m_NoEvents = True
		
		prefix = txtPrefix.Text
		
		exists = False
		
		' Case-insensitive match against record element 0. An unknown prefix, such as a DSN entry,
		' leaves all rows blank.
		For	Each v In m_arr
			If UCase(prefix) = UCase(v(0)) Then
				exists = True
				Exit For
			End If
		Next v
		
		d = 0
		' A known prefix replaces every row with the record's defaults in group order, which
		' discards any keys the user had typed.
		If exists Then
			For	c = MARR_PARTS_IDX To UBound(v) Step 4
				Text2(d).Text = v(c)
				Text1(d).Text = v(c + 1)
				Label1(d).Text = v(c + 2)
				Label2(d).Text = v(c + 3)
				d = d + 1
			Next c
		End If
		' Continues from the first row the record did not fill and blanks the rest.
		For	d = d To m_LastPartIdx
			Label1(d).Text = ""
			Label2(d).Text = ""
			Text2(d).Text = ""
			Text1(d).Text = ""
		Next d
		' Writes the new rows back into the raw string.
		conn_PartChanged()
		
		m_NoEvents = False
	End Sub
	
	Private Sub odbc_ConnectionTestClear()
		On Error Resume Next
		
		txtConnectStatus.BackColor = System.Drawing.SystemColors.Control
		txtConnectStatus.Text = "Connection Status: Unknown, press 'Test Connection' button to test."
	End Sub
	
	Private Sub cmdTestConnect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTestConnect.Click
		Dim txt As String
		Dim connstr As String
		
		txt = ""
		' The trimmed string goes straight to ADODB Connection.Open. An exception ends up as the
		' FAILED status text and leaves State unopened.
		connstr = Trim(txtConnectString.Text)
		Cursor = System.Windows.Forms.Cursors.WaitCursor
		txtConnectStatus.BackColor = System.Drawing.Color.Yellow
		txtConnectStatus.Text = "Connection Status: Connecting, please wait... (this might take up to 1 minute)"
		
		Dim db As ADODB.Connection
		db = Nothing
		Dim success As Boolean
		success = False
		Dim status As String
		status = ""
		Try
			db = New ADODB.Connection
			db.Open(connstr)
		Catch ex As Exception
			status = "Connection Status: FAILED" & vbCrLf & ex.Message
		End Try
		If Not db Is Nothing Then
			' Only an open connection counts as success. A failed Open leaves success False and
			' keeps the FAILED text.
			If db.State = 1 Then ' adStateOpen
				success = True
				status = "Connection Status: OK"
				Try
					Dim db_schema As ADODB.Recordset
					' The restriction array filters on TABLE_TYPE = "TABLE", so views and system
					' tables are not counted. The rows are counted by walking the recordset.
					db_schema = db.OpenSchema(ADODB.SchemaEnum.adSchemaTables, New Object(){Nothing, Nothing, Nothing, "TABLE"})
					Dim tableCount As Integer = 0
					Do While Not db_schema.EOF
						tableCount = tableCount + 1
						db_schema.MoveNext()
					Loop
					db_schema.Close()
					status = status & vbCrLf & "Database contains " & tableCount & " table(s)"
				Catch ex As Exception
					status = status & vbCrLf & "But unable to determine number of table(s), message=" & ex.Message
				End Try
			End If
			Try
				' The connection is only a probe and is always closed. A failing Close is ignored.
				db.Close()
				db = Nothing
			Catch ex As Exception
				'do nothing
			End Try
		End If
		txtConnectStatus.Text = status ' obj.ConnectionStatus
		Cursor = System.Windows.Forms.Cursors.Default
		If success Then
			txtConnectStatus.BackColor = System.Drawing.Color.LawnGreen
		Else
			txtConnectStatus.BackColor = System.Drawing.Color.Red
			' Red status on failure, and the rest of the method is skipped.
			Exit Sub 'no need to save connect string
		End If
		
		If Len(txt) > 0 And txtConnectString.Text <> txt Then
			If MsgBoxResult.Yes = IW_MsgBx("Save new connect string?" & vbCrLf & vbCrLf & txt, MsgBoxStyle.YesNo, 0, "", -1) Then
				txtConnectString.Text = txt
			End If
			txtConnectStatus.BackColor = System.Drawing.Color.Green
			txtConnectStatus.Text = status ' obj.ConnectionStatus
		End If
	End Sub
	
	Private Sub txtConnectString_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtConnectString.TextChanged
		On Error Resume Next
		
		' Set while the conn_* routines write the controls, so programmatic changes do not start
		' another round of syncing.
		If m_NoEvents Then Exit Sub
		conn_StringChanged()
	End Sub
	Private Sub Text1or2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		On Error Resume Next
		
		If m_NoEvents Then Exit Sub
		conn_PartChanged()
	End Sub
	Private Sub txtPrefix_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPrefix.TextChanged
		On Error Resume Next
		
		If m_NoEvents Then Exit Sub
		conn_PrefixChanged()
	End Sub
	
	''' <summary>
	''' One pick can raise both TextChanged and SelectedIndexChanged. The second run of
	''' conn_PrefixChanged reproduces the same defaults.
	''' </summary>
	Private Sub txtPrefix_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPrefix.SelectedIndexChanged
		On Error Resume Next
		
		If m_NoEvents Then Exit Sub
		conn_PrefixChanged()
	End Sub
	
	''' <summary>
	''' Clearing the text raises TextChanged again, but the second assignment changes nothing and so
	''' raises no further event. The combo works as a command, not a stored choice.
	''' </summary>
	Private Sub txtQuickSelect_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtQuickSelect.TextChanged
		On Error Resume Next
		' erase so the form never shows what we chose.
		
		txtQuickSelect.Text = ""
	End Sub
	
	Private Sub txtQuickSelect_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtQuickSelect.SelectedIndexChanged
		On Error Resume Next
		
		Dim c As Object
		Dim txt As String
		c = Nothing
		
		txt = txtQuickSelect.Text
		' Finds the record whose quick-select name equals the chosen text.
		For	Each c In m_arr
			If c(1) = txt Then
				Exit For
			End If
		Next c
		If Len(c(1)) = 0 Then Exit Sub
		
		' Set the SQL Dialect to the selected ODBC data source
		SqlDialectSet(CStr(c(2)))
		' Raises txtPrefix_TextChanged when the text differs, which fills the default rows and the
		' connect string.
		txtPrefix.Text = c(0)
	End Sub
	
	''' <summary>
	''' Grows arr by one element per call. When arr is not yet an array, for example Nothing, it
	''' becomes a one-element array holding v.
	''' </summary>
	Private Sub array_Add(ByRef arr As Object, ByRef v As Object)
		If Not IsArray(arr) Then
			arr = New Object(){v}
		Else
			ReDim Preserve arr(UBound(arr) + 1)
			arr(UBound(arr)) = v
		End If
	End Sub
End Class
