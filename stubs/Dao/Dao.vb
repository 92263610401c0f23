' Stand-in for Access DAO (Microsoft.Office.Interop.Access.Dao, COM ProgId DAO.DBEngine.120), which
' does not run here. Only the members the program calls. Tables and records are kept in the database
' file the code names (.mdb/.accdb path), stored as an SQLite database through Mono.Data.Sqlite.
' Opened with an "Excel ..." connect string, the TableDefs list the sheets of an .xlsx workbook
' (read with DocumentFormat.OpenXml), named "Sheet1$" as the Excel driver names them.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Namespace Global.Microsoft.Office.Interop.Access.Dao

    Public Enum DataTypeEnum
        dbBoolean = 1
        dbByte = 2
        dbInteger = 3
        dbLong = 4
        dbCurrency = 5
        dbSingle = 6
        dbDouble = 7
        dbDate = 8
        dbBinary = 9
        dbText = 10
        dbLongBinary = 11
        dbMemo = 12
        dbGUID = 15
        dbBigInt = 16
        dbVarBinary = 17
        dbChar = 18
        dbNumeric = 19
        dbDecimal = 20
        dbFloat = 21
        dbTime = 22
        dbTimeStamp = 23
    End Enum

    Public Enum DatabaseTypeEnum
        dbVersion20 = 16
        dbVersion30 = 32
        dbVersion40 = 64
        dbVersion120 = 128
    End Enum

    Public Enum RecordsetOptionEnum
        dbSeeChanges = 512
    End Enum

    Public Enum RecordsetTypeEnum
        dbOpenDynaset = 2
    End Enum

    Public Enum TableDefAttributeEnum
        dbSystemObject = &H80000002
    End Enum

    Public Enum WorkspaceTypeEnum
        dbUseJet = 2
    End Enum

    <ProgId("DAO.DBEngine.120")> _
    Public Class DBEngine
        Public ReadOnly Property Version() As String
            Get
                Return "12.0"
            End Get
        End Property

        ''' <summary>
        ''' The name, user, password and type are ignored here; DAO would create a named workspace
        ''' with them.
        ''' </summary>
        Public Function CreateWorkspace(ByVal Name As String, ByVal UserName As String, ByVal Password As String, Optional ByVal UseType As Object = Nothing) As Workspace
            Return New Workspace
        End Function

        ''' <summary>
        ''' Options and ReadOnly are ignored here, so a file is never opened exclusive or read-only
        ''' as DAO would open it.
        ''' </summary>
        Public Function OpenDatabase(ByVal Name As String, Optional ByVal Options As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing, Optional ByVal Connect As Object = Nothing) As Database
            Return New Workspace().OpenDatabase(Name, Options, [ReadOnly], Connect)
        End Function

        ''' <summary>
        ''' An exception whose HRESULT carries the DAO error number, so the callers' Err.Number
        ''' reads e.g. 3265 as with COM DAO.
        ''' </summary>
        Friend Shared Function DaoError(ByVal nNumber As Integer, ByVal sMessage As String) As Exception
            Return New COMException(sMessage, &H800A0000 Or nNumber)
        End Function
    End Class

    Public Class Workspace
        ''' <summary>Locale and Option (format version) are ignored: every file is an SQLite database.</summary>
        Public Function CreateDatabase(ByVal Name As String, ByVal Locale As String, Optional ByVal [Option] As Object = Nothing) As Database
            If IO.File.Exists(Database.LocalPath(Name)) Then Throw DBEngine.DaoError(3204, "Database already exists.")
            Return New Database(Name, Nothing)
        End Function

        ''' <summary>A Connect starting with "Excel" opens a workbook and lists its sheets as TableDefs.</summary>
        Public Function OpenDatabase(ByVal Name As String, Optional ByVal Options As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing, Optional ByVal Connect As Object = Nothing) As Database
            If Not IO.File.Exists(Database.LocalPath(Name)) Then Throw DBEngine.DaoError(3024, "Could not find file '" & Name & "'.")
            Return New Database(Name, If(Connect Is Nothing, "", CStr(Connect)))
        End Function

        Public Sub Close()
        End Sub
    End Class

    Public Class Database
        Private m_Name As String
        Private m_cn As SqliteConnection
        Private m_Sheets As List(Of String)
        Private m_RecordsAffected As Integer
        Private m_TableDefs As TableDefs

        ''' <summary>
        ''' Opens (creating if missing) the SQLite file, or with an Excel connect reads the workbook's
        ''' sheet names. Also used by the Access host stand-in for CurrentDb.
        ''' </summary>
        Friend Sub New(ByVal sName As String, ByVal sConnect As String)
            m_Name = sName
            m_TableDefs = New TableDefs(Me)
            If UCase(Trim(sConnect)).StartsWith("EXCEL") Then
                m_Sheets = New List(Of String)
                Using doc As SpreadsheetDocument = SpreadsheetDocument.Open(LocalPath(sName), False)
                    For Each sh As Sheet In doc.WorkbookPart.Workbook.Sheets.Elements(Of Sheet)()
                        m_Sheets.Add(sh.Name.Value & "$")
                    Next
                End Using
            Else
                m_cn = New SqliteConnection("Data Source=" & LocalPath(sName) & ";Version=3")
                m_cn.Open()
                Run("PRAGMA synchronous=OFF", Nothing)
            End If
        End Sub

        ''' <summary>Backslash paths are turned into the native form, as the SQLite library opens the file itself.</summary>
        Friend Shared Function LocalPath(ByVal sName As String) As String
            If IO.Path.DirectorySeparatorChar = "/"c Then Return sName.Replace("\"c, "/"c)
            Return sName
        End Function

        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property TableDefs() As TableDefs
            Get
                Return m_TableDefs
            End Get
        End Property

        Public ReadOnly Property RecordsAffected() As Integer
            Get
                Return m_RecordsAffected
            End Get
        End Property

        Public Function CreateTableDef(Optional ByVal Name As Object = Nothing) As TableDef
            Return New TableDef(CStr(Name))
        End Function

        ''' <summary>
        ''' Runs Access SQL on SQLite, which accepts the [name] quoting. Date literals #mm/dd/yyyy
        ''' hh:nn:ss# outside string literals become the stored 'yyyy-MM-dd HH:mm:ss' form.
        ''' </summary>
        Public Sub Execute(ByVal Query As String, Optional ByVal Options As Object = Nothing)
            Dim Parts() As String = Split(Query, "'")
            For i As Integer = 0 To UBound(Parts) Step 2
                Parts(i) = Regex.Replace(Parts(i), "#(\d+)/(\d+)/(\d+)(?:\s+(\d+):(\d+)(?::(\d+))?)?#", _
                    Function(m As Match) "'" & New DateTime(CInt(m.Groups(3).Value), CInt(m.Groups(1).Value), CInt(m.Groups(2).Value), _
                        CInt(Val(m.Groups(4).Value)), CInt(Val(m.Groups(5).Value)), CInt(Val(m.Groups(6).Value))).ToString(Field.DateFormat) & "'")
            Next
            m_RecordsAffected = Run(Join(Parts, "'"), Nothing)
        End Sub

        Public Function OpenRecordset(ByVal Name As String, Optional ByVal Type As Object = Nothing, Optional ByVal Options As Object = Nothing, Optional ByVal LockEdit As Object = Nothing) As Recordset
            ' Type, Options and LockEdit are ignored. The Recordset here can only add records; it
            ' cannot read or move through rows as a DAO dynaset does.
            Return New Recordset(Me, m_TableDefs(Name))
        End Function

        Public Sub Close()
            If m_cn IsNot Nothing Then m_cn.Close()
            m_cn = Nothing
        End Sub

        Friend Function Run(ByVal sSql As String, ByVal Values() As Object) As Integer
            Using cmd As SqliteCommand = NewCommand(sSql, Values)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Friend Function NewCommand(ByVal sSql As String, ByVal Values() As Object) As SqliteCommand
            Dim cmd As New SqliteCommand(sSql, m_cn)
            If Values IsNot Nothing Then
                For i As Integer = 0 To UBound(Values)
                    cmd.Parameters.Add(New SqliteParameter("@p" & i, Values(i)))
                Next
            End If
            Return cmd
        End Function

        ''' <summary>A TableDef with the table's columns, types read back from their declared SQL types.</summary>
        Friend Function LoadTableDef(ByVal sName As String) As TableDef
            Dim tdf As New TableDef(sName)
            If m_cn Is Nothing Then Return tdf
            Using cmd As SqliteCommand = NewCommand("PRAGMA table_info([" & sName & "])", Nothing)
                Using rdr As SqliteDataReader = cmd.ExecuteReader()
                    While rdr.Read()
                        tdf.Fields.Append(New Field(CStr(rdr("name")), Field.TypeFromSql(rdr("type").ToString())))
                    End While
                End Using
            End Using
            Return tdf
        End Function

        ''' <summary>User table names (SQLite's own sqlite_* tables left out), or the workbook's sheets.</summary>
        Friend Function TableNames() As List(Of String)
            If m_Sheets IsNot Nothing Then Return m_Sheets
            Dim lst As New List(Of String)
            Using cmd As SqliteCommand = NewCommand("SELECT name FROM sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite\_%' ESCAPE '\' ORDER BY name", Nothing)
                Using rdr As SqliteDataReader = cmd.ExecuteReader()
                    While rdr.Read()
                        lst.Add(rdr.GetString(0))
                    End While
                End Using
            End Using
            Return lst
        End Function
    End Class

    Public Class TableDefs
        Implements IEnumerable

        Private m_db As Database

        Friend Sub New(ByVal db As Database)
            m_db = db
        End Sub

        ''' <summary>By position or by name (any case); a missing name raises DAO error 3265.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As TableDef
            Get
                Dim lst As List(Of String) = m_db.TableNames()
                Dim sName As String = Nothing
                If TypeOf Index Is String Then
                    sName = lst.Find(Function(s) String.Compare(s, CStr(Index), True) = 0)
                ElseIf CInt(Index) >= 0 And CInt(Index) < lst.Count Then
                    sName = lst(CInt(Index))
                End If
                If sName Is Nothing Then Throw DBEngine.DaoError(3265, "Item not found in this collection.")
                Return m_db.LoadTableDef(sName)
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return m_db.TableNames().Count
            End Get
        End Property

        ''' <summary>
        ''' Creates the table in the file from the fields appended to the TableDef; an empty name
        ''' raises DAO error 3125.
        ''' </summary>
        Public Sub Append(ByVal [Object] As Object)
            Dim tdf As TableDef = [Object]
            If Trim(tdf.Name) = "" Then Throw DBEngine.DaoError(3125, "'" & tdf.Name & "' is not a valid name.")
            Dim Cols As New List(Of String)
            For Each fld As Field In tdf.Fields
                Cols.Add("[" & fld.Name & "] " & fld.SqlType())
            Next
            ' A table that already exists fails with SQLite's error rather than a DAO error
            ' number.
            m_db.Run("CREATE TABLE [" & tdf.Name & "] (" & String.Join(", ", Cols) & ")", Nothing)
        End Sub

        Public Sub Delete(ByVal Name As String)
            m_db.Run("DROP TABLE [" & Item(Name).Name & "]", Nothing)
        End Sub

        ''' <summary>
        ''' Empty here, since Item, Count and the enumerator read the file's table list on every
        ''' call. In DAO, the collection must be refreshed before it shows tables made through SQL.
        ''' </summary>
        Public Sub Refresh()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_db.TableNames().ConvertAll(Function(s) m_db.LoadTableDef(s)).GetEnumerator()
        End Function
    End Class

    Public Class TableDef
        Private m_Name As String
        Private m_Fields As New Fields

        Friend Sub New(ByVal sName As String)
            m_Name = sName
        End Sub

        ''' <summary>
        ''' Read-only here, while a DAO TableDef's Name can be set to rename the table.
        ''' </summary>
        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property Fields() As Fields
            Get
                Return m_Fields
            End Get
        End Property

        ''' <summary>No system tables are kept, so this is always 0.</summary>
        Public ReadOnly Property Attributes() As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property Updatable() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Function CreateField(Optional ByVal Name As Object = Nothing, Optional ByVal Type As Object = Nothing, Optional ByVal Size As Object = Nothing) As Field
            Return New Field(CStr(Name), CInt(Type), If(Size Is Nothing, 255, CInt(Size)))
        End Function
    End Class

    Public Class Fields
        Implements IEnumerable

        Private m_List As New List(Of Field)

        ''' <summary>By position or by name (any case); a missing one raises DAO error 3265.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Dim fld As Field = Nothing
                If TypeOf Index Is String Then
                    fld = m_List.Find(Function(f) String.Compare(f.Name, CStr(Index), True) = 0)
                ElseIf CInt(Index) >= 0 And CInt(Index) < m_List.Count Then
                    fld = m_List(CInt(Index))
                End If
                If fld Is Nothing Then Throw DBEngine.DaoError(3265, "Item not found in this collection.")
                Return fld
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        Public Sub Append(ByVal [Object] As Object)
            m_List.Add([Object])
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.GetEnumerator()
        End Function
    End Class

    Public Class Field
        Friend Const DateFormat As String = "yyyy-MM-dd HH:mm:ss"
        Private m_Name As String
        Private m_Type As Integer
        Private m_Size As Integer
        Private m_Value As Object = DBNull.Value

        Friend Sub New(ByVal sName As String, ByVal nType As Integer, Optional ByVal nSize As Integer = 255)
            m_Name = sName
            m_Type = nType
            m_Size = nSize
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property Type() As Integer
            Get
                Return m_Type
            End Get
        End Property

        ''' <summary>
        ''' Converted to the field's type (a failed conversion raises, as DAO's type mismatch does).
        ''' </summary>
        Public WriteOnly Property Value() As Object
            Set(ByVal v As Object)
                If v Is Nothing OrElse IsDBNull(v) Then
                    m_Value = DBNull.Value
                    Return
                End If
                Select Case m_Type
                    Case DataTypeEnum.dbDate : m_Value = CDate(v)
                    Case DataTypeEnum.dbDouble : m_Value = CDbl(v)
                    Case DataTypeEnum.dbLong : m_Value = CLng(v)
                    Case DataTypeEnum.dbBoolean : m_Value = CBool(v)
                    Case Else : m_Value = CStr(v)
                End Select
            End Set
        End Property

        ''' <summary>The value as bound into SQL: dates as 'yyyy-MM-dd HH:mm:ss' text.</summary>
        Friend ReadOnly Property SqlValue() As Object
            Get
                If TypeOf m_Value Is DateTime Then Return CDate(m_Value).ToString(DateFormat)
                Return m_Value
            End Get
        End Property

        Friend Sub SetRaw(ByVal v As Object)
            m_Value = v
        End Sub

        ''' <summary>The declared SQL type for the field types the program creates.</summary>
        Friend Function SqlType() As String
            ' Only these four types can be created here. DAO also creates dbLong, dbBoolean and
            ' the other DataTypeEnum types, which this stub refuses with error 3259.
            Select Case m_Type
                Case DataTypeEnum.dbText : Return "VARCHAR(" & m_Size & ")"
                Case DataTypeEnum.dbMemo : Return "LONGTEXT"
                Case DataTypeEnum.dbDouble : Return "DOUBLE"
                Case DataTypeEnum.dbDate : Return "DATETIME"
                Case Else : Throw DBEngine.DaoError(3259, "Invalid field data type.")
            End Select
        End Function

        ''' <summary>Maps a declared SQL type (also of tables made by the user's SQL) back to a DAO type.</summary>
        Friend Shared Function TypeFromSql(ByVal sType As String) As Integer
            sType = UCase(sType)
            If sType Like "*CHAR*" OrElse sType Like "TEXT(*" Then Return DataTypeEnum.dbText
            If sType Like "*TEXT*" OrElse sType Like "*MEMO*" Then Return DataTypeEnum.dbMemo
            If sType Like "*DATE*" OrElse sType Like "*TIME*" Then Return DataTypeEnum.dbDate
            If sType Like "*INT*" OrElse sType = "LONG" OrElse sType Like "COUNTER*" Then Return DataTypeEnum.dbLong
            If sType Like "*BIT*" OrElse sType Like "*BOOL*" Then Return DataTypeEnum.dbBoolean
            If sType Like "*DOUBLE*" OrElse sType Like "*FLOAT*" OrElse sType Like "*REAL*" OrElse sType Like "*NUM*" OrElse sType Like "*DEC*" OrElse sType Like "*CURRENCY*" Then Return DataTypeEnum.dbDouble
            Return DataTypeEnum.dbText
        End Function
    End Class

    Public Class Recordset
        Private m_db As Database
        Private m_Table As String
        Private m_Fields As Fields

        Friend Sub New(ByVal db As Database, ByVal tdf As TableDef)
            m_db = db
            m_Table = tdf.Name
            m_Fields = tdf.Fields
        End Sub

        Public ReadOnly Property Fields() As Fields
            Get
                Return m_Fields
            End Get
        End Property

        Public Sub AddNew()
            For Each fld As Field In m_Fields
                fld.SetRaw(DBNull.Value)
            Next
        End Sub

        ''' <summary>Inserts the record begun with AddNew into the table.</summary>
        Public Sub Update()
            Dim Names As New List(Of String), Params As New List(Of String), Values As New List(Of Object)
            For Each fld As Field In m_Fields
                Names.Add("[" & fld.Name & "]")
                Params.Add("@p" & Values.Count)
                Values.Add(fld.SqlValue)
            Next
            m_db.Run("INSERT INTO [" & m_Table & "] (" & String.Join(", ", Names) & ") VALUES (" & String.Join(", ", Params) & ")", Values.ToArray())
        End Sub

        Public Sub Close()
        End Sub
    End Class

End Namespace
