' Turns each imported record into a line of SQL text in an output file, as a script rather than
' against a live database. DatabaseOpen must run first: it classifies every field for formatting,
' builds the CREATE, INSERT and UPDATE templates, and opens the file. RecordInsert and
' RecordUpdate then write one statement per call through the shared file handle, and FormatField
' turns each value into a literal. DatabaseClose releases the handle, and the property bag
' handlers expose the settings to the editor.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
<System.Runtime.InteropServices.ComVisible(False)> Public Class iwoFileSql
	Inherits iwoBase
	''' <summary>
	''' Code returned by StatName.
	''' </summary>
	Const mc_SubType As String = "OQ"
	
    ''' <summary>
    ''' Formatting class of a field, chosen in DatabaseOpen from the first letter of its TblType.
    ''' </summary>
    Private Enum iwDataClassEnum
        iwDataClassText = 1
        iwDataClassNumeric = 2
        iwDataClassDate = 3
    End Enum

    ''' <summary>
    ''' Serialized settings; the output path may hold environment references, which OutputFile
    ''' expands.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("OutputFile")> Public m_OutputFile As String = ""
    <System.Xml.Serialization.XmlElement("TableName")> Public m_TableName As String = ""
    <System.Xml.Serialization.XmlElement("DateFormat")> Public m_DateFormat As String = ""
    <System.Xml.Serialization.XmlElement("NumericFormat")> Public m_NumericFormat As String = ""
    ''' <summary>
    ''' This character doubles itself inside text literals and also escapes single quotes when it is
    ''' not one.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("TextEscape")> Public m_TextEscape As String = "'"
    ''' <summary>
    ''' Column type names written into the CREATE TABLE statement, chosen from the field's TblType.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("DoubleDataType")> Public m_DoubleDataType As String = "Double"
    <System.Xml.Serialization.XmlElement("LongDataType")> Public m_LongDataType As String = "Long"
    <System.Xml.Serialization.XmlElement("DateDataType")> Public m_DateDataType As String = "Date"
    <System.Xml.Serialization.XmlElement("MemoDataType")> Public m_MemoDataType As String = "Memo"
    <System.Xml.Serialization.XmlElement("TextDataType")> Public m_TextDataType As String = "Text"

    ''' <summary>
    ''' INSERT text before and after the value list, built once in DatabaseOpen.
    ''' </summary>
    Private m_SqlPrefix As String
    Private m_SqlPostfix As String
    ''' <summary>
    ''' Handle from FreeFile, shared by every Print call and closed in DatabaseClose.
    ''' </summary>
    Private m_FileHandle As Integer
    ''' <summary>
    ''' Update parts: entries 0..n-1 are SET clauses, then one WHERE/AND clause per update key, then
    ''' the terminator at index m_sqlUpdatePartCount.
    ''' </summary>
    Private m_sqlUpdatePartCount As Integer
    Private m_sqlUpdatePart() As String
    ''' <summary>
    ''' Field index for each update part, kept as strings and turned back with CInt when writing.
    ''' </summary>
    Private m_sqlUpdateFieldIdx() As String
    ''' <summary>
    ''' Indexed by field position, as renumbered in DatabaseOpen.
    ''' </summary>
    Private m_DataClass() As iwDataClassEnum

    'Editor pane properties:
    Protected m_DbSqlPrefix As String = "", m_DbSqlPostfix As String = ""
    ''' <summary>
    ''' Empty means no name quoting; one character is used on both sides; otherwise only the first
    ''' two count, e.g. "[]" gives "[" and "]". A single "`" reads back as "``", which sets the same
    ''' pair again.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("NameEscape")> Public Property DbSqlPrefixPostfix() As String
        Get
            DbSqlPrefixPostfix = m_DbSqlPrefix & m_DbSqlPostfix
        End Get
        Set(ByVal Value As String)
            If Value = vbNullString Then
                m_DbSqlPrefix = ""
                m_DbSqlPostfix = ""
            ElseIf Len(Value) = 1 Then
                m_DbSqlPrefix = Value.Chars(0)
                m_DbSqlPostfix = Value.Chars(0)
            Else
                m_DbSqlPrefix = Value.Chars(0)
                m_DbSqlPostfix = Value.Chars(1)
            End If
        End Set
    End Property
    ''' <summary>
    ''' With "[]", the name Order becomes [Order].
    ''' </summary>
    Protected Function DbQuote(ByVal name As String) As String
        'Database quoting of name by the execution database:
        DbQuote = m_DbSqlPrefix & name & m_DbSqlPostfix
    End Function

    Friend Overrides Function StatName() As String
		StatName = mc_SubType
	End Function
	
	Public Overrides Function ToString() As String
		ToString = "SQL Script File"
	End Function

    ''' <summary>
    ''' No TableCreate capability; TableCreate returns False and the CREATE text comes from
    ''' DatabaseOpen.
    ''' </summary>
    Friend Overrides Function Capabilities() As iwoBase.CapabilitiesEnum
        Capabilities = CapabilitiesEnum.TableDrop Or CapabilitiesEnum.TableAppend Or CapabilitiesEnum.RecordInsert Or CapabilitiesEnum.RecordUpdate
    End Function
	
	Friend Overrides Sub Dialog_ViewTable()
		Call ImportWizardSDK.Dialog_FileEditor(OutputFile)
	End Sub
	
    ''' <summary>
    ''' Expanded on every read, so each use gets the current expansion.
    ''' </summary>
    Private ReadOnly Property OutputFile() As String
        Get
            OutputFile = basTools.IW_ExpandEnviron(m_OutputFile)
        End Get
    End Property
	
	Friend Overrides Sub SetDefaults(ByVal name As String)
		m_OutputFile = name & "_Output.txt"
	End Sub
	
	Friend Overrides Sub DatabaseClose()
		' Errors are ignored so that closing a handle that never opened is harmless.
		On Error Resume Next
		FileClose(m_FileHandle)
	End Sub
	
	Friend Overrides Function DatabaseOpen() As Boolean
		Dim imp As iwiBase_Import
        Dim i As Integer
		Dim temp As String
        Dim updatekeySeen As Boolean

        'Drop new database file if it exists:
        If ActionDrop Then
            If TableExists() Then
                If Not ConfirmDrop() Then
                    DatabaseOpen = False
                    Exit Function
                End If
                Call TableDrop()
            End If
        End If

		imp = m_import
        'Make indexes 0-based:
        For i = 0 To imp.DataFields.Length - 1
            imp.DataFields(i).TblColumn = CShort(i)
        Next i

        'Get data classes for output formatting:
        ReDim m_DataClass(imp.DataFields.Length - 1)
        For i = 0 To imp.DataFields.Length - 1
            ' N gives numeric, D gives date, any other letter gives text, which is quoted.
            Select Case Left(imp.DataFields(i).TblType, 1)
                Case "N"
                    m_DataClass(i) = iwDataClassEnum.iwDataClassNumeric
                Case "D"
                    m_DataClass(i) = iwDataClassEnum.iwDataClassDate
                Case Else
                    m_DataClass(i) = iwDataClassEnum.iwDataClassText
            End Select
        Next i
		
		'The CREATE command:
        temp = "CREATE TABLE " & DbQuote(m_TableName) & " ("
        For i = 0 To imp.DataFields.Length - 1
            If i <> 0 Then
                temp &= ", "
            End If
            temp &= DbQuote(imp.DataFields(i).Name) & " "
            ' Matching uses two characters, so "N" and "D" only match one-letter type codes; "ND"
            ' and "NL" pick double and long.
            Select Case Left(imp.DataFields(i).TblType, 2)
                Case "N", "ND"
                    temp &= m_DoubleDataType
                Case "NL"
                    temp &= m_LongDataType
                Case "D"
                    temp &= m_DateDataType
                Case "TL"
                    temp &= m_MemoDataType
                Case Else
                    temp &= m_TextDataType
            End Select
        Next i
        ' Held in temp and only written further down when the table is being dropped.
        temp &= ");" & vbNewLine
		
		'The INSERT command:
		m_SqlPrefix = "INSERT INTO " & DbQuote(m_TableName) & " ("
        ' Field 0 goes first without a comma, so at least one field is needed.
        m_SqlPrefix &= DbQuote(imp.DataFields(0).Name)
		For i = 1 To imp.DataFields.Length - 1
            m_SqlPrefix &= "," & DbQuote(imp.DataFields(i).Name)
        Next i
		m_SqlPrefix = m_SqlPrefix & ") VALUES ("
		m_SqlPostfix = ");" & vbNewLine
		
		'The UPDATE command:
        m_sqlUpdatePartCount = 0
        ' Sized 2n+1: n SET parts, up to n key conditions, one terminator. With fields a, b, c and
        ' b as key: parts 0–2 are SET, 3 is " WHERE b", 4 is ";", and the count ends at 4.
        ReDim m_sqlUpdatePart(2 * imp.DataFields.Length)
        ReDim m_sqlUpdateFieldIdx(2 * imp.DataFields.Length)
        '* Set column values:
        'First:
        i = 0
        m_sqlUpdatePart(i) = "UPDATE " & DbQuote(m_TableName) & " SET " & DbQuote(imp.DataFields(i).Name) & "="
        m_sqlUpdateFieldIdx(i) = CStr(i)
        For i = 1 To imp.DataFields.Length - 1
            m_sqlUpdatePart(i) = ", " & DbQuote(imp.DataFields(i).Name) & "="
            m_sqlUpdateFieldIdx(i) = CStr(i)
        Next i
        ' After the loop i equals n, so conditions start at index n.
        m_sqlUpdatePartCount = i
        '* Set conditions:
        updatekeySeen = True
        For i = 0 To imp.DataFields.Length - 1
            If imp.DataFields(i).UpdateKey Then
                If updatekeySeen Then
                    m_sqlUpdatePart(m_sqlUpdatePartCount) = " WHERE " & DbQuote(imp.DataFields(i).Name)
                    updatekeySeen = False
                Else
                    m_sqlUpdatePart(m_sqlUpdatePartCount) = " AND " & DbQuote(imp.DataFields(i).Name)
                End If
                m_sqlUpdateFieldIdx(m_sqlUpdatePartCount) = CStr(i)
                m_sqlUpdatePartCount = m_sqlUpdatePartCount + 1
            End If
        Next i
        ' With no update key no condition is added, and the statement has no WHERE clause.
        m_sqlUpdatePart(m_sqlUpdatePartCount) = ";" & vbNewLine

		'Open file:
        On Error Resume Next
        ' Under Resume Next, a failing FreeFile leaves -1 instead of an old handle.
        m_FileHandle = -1
		m_FileHandle = FreeFile
        ' Append keeps earlier script text; Output truncates the file.
        If ActionAppend Then
            FileOpen(m_FileHandle, OutputFile, OpenMode.Append, OpenAccess.Write)
        Else
            FileOpen(m_FileHandle, OutputFile, OpenMode.Output, OpenAccess.Write)
        End If

        ' FileOpen errors surface only through Err because of the Resume Next above.
        If (Err.Number <> 0) Then
            imp.Log_Message(basSWLang.g_Text("errOutputFile", OutputFile) & " " & Err.Description)
            Call DatabaseClose()
            DatabaseOpen = False
            Exit Function
        End If

        'Emit create table:
        If ActionDrop Then
            Print(m_FileHandle, temp)
        End If

		DatabaseOpen = True
	End Function
	
	Protected Overrides Function TableExists() As Boolean
		' The output file existing stands in for the table existing.
		TableExists = bas_Global.FileExists(OutputFile)
	End Function
	
	Protected Overrides Sub TableDrop()
        Try
            ' Errors such as a missing file are swallowed.
            Kill(OutputFile)
        Catch e As Exception
        End Try
	End Sub
	
	Friend Overrides Function TableCreate() As Boolean
		TableCreate = False
	End Function
	
	Friend Overrides Function RecordInsert() As Boolean
		Dim imp As iwiBase_Import
		Dim i As Integer
		Dim fname As String
		Dim fdata As Object
		
		imp = m_import
		' An error logs a warning and resumes at the next statement, so a record still returns
		' True.
		On Error GoTo L0
		' Print adds no newline; the statement ends with the newline in m_SqlPostfix.
		Print(m_FileHandle, m_SqlPrefix)
		' i is still 0 here, so this writes field 0.
		Print(m_FileHandle, (FormatField(i)))
        For i = 1 To imp.DataFields.Length - 1
            Print(m_FileHandle, ", " & FormatField(i))
        Next i
        Print(m_FileHandle, m_SqlPostfix)
		
		RecordInsert = True
		Exit Function
L0: 
		' After a loop i can be past the last field, so name and data are only read inside range.
		If (i >= 0 And i < imp.DataFields.Length) Then
			fname = imp.DataFields(i).Name
			fdata = imp.DataFields(i).Data
		End If
		imp.Log_Message(g_Text("warnRecordAppend", Err.Description, fname, fdata))
		Resume Next
    End Function

    Friend Overrides Function RecordUpdate() As Boolean
        Dim imp As iwiBase_Import
        Dim i As Integer
        Dim temp, fname As String
        Dim fdata As Object

        imp = m_import
        On Error GoTo L0
        '* Emit set commands:
        For i = 0 To imp.DataFields.Length - 1
            ' SET parts use the first n entries, one per field, in field order.
            Print(m_FileHandle, m_sqlUpdatePart(i) & FormatField(CInt(m_sqlUpdateFieldIdx(i))))
        Next i
        '* Emit conditions:
        For i = imp.DataFields.Length To m_sqlUpdatePartCount - 1
            temp = FormatField(CInt(m_sqlUpdateFieldIdx(i)))
            If temp = "NULL" Then
                Print(m_FileHandle, m_sqlUpdatePart(i) & " IS NULL")
            Else
                Print(m_FileHandle, m_sqlUpdatePart(i) & "=" & temp)
            End If
        Next i
        ' After the loop i equals m_sqlUpdatePartCount, the terminator's index.
        Print(m_FileHandle, m_sqlUpdatePart(i))

        RecordUpdate = True
        Exit Function
L0:
        If (i >= 0 And i < imp.DataFields.Length) Then
            fname = imp.DataFields(i).Name
            fdata = imp.DataFields(i).Data
        End If
        imp.Log_Message(g_Text("warnRecordAppend", Err.Description, fname, fdata))
        Resume Next
    End Function

    Friend Overrides Sub TableClose()
	End Sub
	
	Friend Overrides Function TableOpen() As Boolean
		TableOpen = True
	End Function
	
	''' <summary>
	''' Returns the field as a SQL literal; any error yields NULL.
	''' </summary>
	Private Function FormatField(ByRef i As Integer) As String
		Dim obj As iwoBase_Field
		Dim t_string As String
		
		On Error GoTo L0
		
		obj = m_import.DataFields(i)
        ' DBNull gives bare NULL, which RecordUpdate checks for by this exact string.
        If IsDBNull(obj.Data) Then
            FormatField = "NULL"
            Exit Function
        End If

        Select Case m_DataClass(i)
            Case iwDataClassEnum.iwDataClassNumeric
                '** Numerical:
                FormatField = Trim(Str(obj.Data))
            Case iwDataClassEnum.iwDataClassDate
                '** Date:
                FormatField = VB6.Format(obj.Data, m_DateFormat)
                ' A date format carries its own delimiters, such as 'yyyy-mm-dd'; the empty default
                ' has none, so the date is quoted here.
                If m_DateFormat = "" Then FormatField = "'" & FormatField & "'"
            Case Else
                '** Text:
                t_string = Replace(obj.Data, m_TextEscape, m_TextEscape & m_TextEscape)
                'Special case - always the single quote also on other combinations
                If m_TextEscape <> "'" Then
                    t_string = Replace(t_string, "'", m_TextEscape & "'")
                End If
                FormatField = "'" & t_string & "'"
        End Select
		Exit Function
L0: 
		FormatField = "NULL"
    End Function

    Friend Overrides Sub PropertyBag_Init()
        Dim cat As String
        Dim item As PropertySpec

        ' A new bag on every call, with the get/set handlers wired to it.
        m_PropertyBag = New PropertyBag

        AddHandler m_PropertyBag.GetValue, AddressOf PropertyBag_GetValue
        AddHandler m_PropertyBag.SetValue, AddressOf PropertyBag_SetValue

        '* 1. Mandatory:
        cat = "1. " & g_Text("propCat_Mandatory")

        '*** Output File
        item = New PropertySpec("OutputFile", g_Text("propOutputFile"), _
            GetType(System.String), cat, _
            "The output is stored in this file", "")
        m_PropertyBag.Properties.Add(item.FileOpenDialog_Setup("Select output file", _
            "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"))
        ' Lets the user pick a file that does not exist yet.
        item.m_FileDialog.CheckFileExists = False

        '*** Table Name
        item = New PropertySpec("TableName", g_Text("propTableName"), GetType(System.String), cat, _
            "Output table name.", "")
        m_PropertyBag.Properties.Add(item)


        ' Base properties join the mandatory category.
        PropertyBag_Init_BASE(cat)

        '* 2. Optional:
        cat = "2. " & g_Text("propCat_Optional")

        '*** DateFormat
        item = New PropertySpec("DateFormat", g_Text("propDateFormat"), GetType(System.String), cat, _
            g_Text("propDateFormatHelp"), "")
        m_PropertyBag.Properties.Add(item.Combo_Setup(New String() {"", "yyyy-dd-mm hh:nn:ss", _
            "mm/dd/yyyy", "Or enter own..."}))

        '*** NumericFormat
        item = New PropertySpec("NumericFormat", g_Text("propNumberFormat"), GetType(System.String), cat, _
            g_Text("propNumberFormatHelp"), "")
        m_PropertyBag.Properties.Add(item.Combo_Setup(New String() {"", "#,##0.00", _
            "Or enter own..."}))

        '*** Text Escape
        item = New PropertySpec("TextEscape", "Text Escape", GetType(System.String), cat, _
            "Single quotes are escaped with this character.", "")
        m_PropertyBag.Properties.Add(item)

        '*** Name Escape (Prefix and Postfix)
        item = New PropertySpec("NameEscape", "Name Escape", GetType(System.String), cat, _
            "The characters to use to escape field names. For example [] (square brackets) or ` (backtick)..", "")
        m_PropertyBag.Properties.Add(item)
    End Sub

    Private Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        ' The base handles shared properties and returns True when it did.
        If PropertyBag_GetValue_BASE(sender, e) Then Exit Sub
        'Properties common to all types of databases.

        Dim result As Object = Nothing

        ' Tags match the XML element names; an unknown tag passes back Nothing.
        Select Case e.Property.Tag
            Case "OutputFile"
                result = m_OutputFile
            Case "TableName"
                result = m_TableName
            Case "DateFormat"
                result = m_DateFormat
            Case "NumericFormat"
                result = m_NumericFormat
            Case "TextEscape"
                result = m_TextEscape
            Case "NameEscape"
                result = DbSqlPrefixPostfix
        End Select

        'Pass back the result. If result corresponds to a "root" property and not to one of its
        'sub-properties (like Date in a range) we can pass it back directly (e.Value = result).
        'Otherwise, we need to assemble the new root property value from the values of its
        'sub-properties:
        e.Value = result
    End Sub

    Private Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        ' With Option Strict Off the object value converts implicitly on assignment.
        If PropertyBag_SetValue_BASE(sender, e) Then Exit Sub
        Dim v As Object = e.Value
        Select Case e.Property.Tag
            Case "OutputFile"
                m_OutputFile = v
            Case "TableName"
                m_TableName = v
            Case "TextEscape"
                m_TextEscape = v
            Case "NameEscape"
                ' Goes through the property setter, which splits the value into prefix and
                ' postfix.
                DbSqlPrefixPostfix = v
            Case "DateFormat"
                m_DateFormat = v
            Case "NumericFormat"
                m_NumericFormat = v
        End Select
    End Sub
End Class
