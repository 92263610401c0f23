' Writes imported records to an XML file, one element per record inside a single root element,
' with one child element per data field. DatabaseOpen must run first: it may delete an existing
' file, numbers the fields, opens the file and writes the declaration and opening root tag.
' RecordInsert then appends one record per call, and DatabaseClose writes the closing root tag and
' releases the shared file handle. The table-level operations do nothing. Settings are public
' fields serialized under their XmlElement names and edited through a property bag whose handlers
' map tags onto those fields.
#Region "Imports"

Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.IO
Imports Microsoft.VisualBasic.Compatibility

#End Region

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class iwoFileXml
    Inherits iwoBase

#Region "Fields"

    <XmlElement("OutputFile")> Public m_OutputFile As String = ""
    <XmlElement("RootTag")> Public m_RootTag As String = "Table"
    <XmlElement("RecordTag")> Public m_RecordTag As String = "Record"
    <XmlElement("DateFormat")> Public m_DateFormat As String = ""
    <XmlElement("NumericFormat")> Public m_NumericFormat As String = ""
    <XmlElement("OutputFieldNames")> Public m_OutputFieldNames As Boolean = True

    ''' <summary>
    ''' File number from FreeFile, shared by the open, write and close methods.
    ''' </summary>
    Dim m_FileHandle As Integer

#End Region

#Region "Base"

    Friend Overrides Function StatName() As String
        Return "OX"
    End Function

    Public Overrides Function ToString() As String
        Return "XML File"
    End Function

    ''' <summary>
    ''' The flags are combined with Or, so this output supports dropping the file and inserting
    ''' records but not updating them.
    ''' </summary>
    Friend Overrides Function Capabilities() As CapabilitiesEnum
        Return CapabilitiesEnum.TableDrop Or CapabilitiesEnum.RecordInsert
    End Function

    Private ReadOnly Property OutputFile() As String
        Get
            ' The path is expanded on each read, so m_OutputFile itself keeps the form the user
            ' entered.
            Return IW_ExpandEnviron(m_OutputFile)
        End Get
    End Property

    Friend Overrides Sub Dialog_ViewTable()
        ImportWizardSDK.Dialog_FileEditor(OutputFile)
    End Sub

    Friend Overrides Sub SetDefaults(ByVal name As String)
        ' Example: name "Orders" gives "Orders_Output.xml".
        m_OutputFile = name & "_Output.xml"
    End Sub

#End Region

#Region "Database and table management"

    Friend Overrides Sub DatabaseClose()
        ' Errors are ignored so that this can also run from the failure path of DatabaseOpen,
        ' where the file may never have opened.
        On Error Resume Next
        PrintLine(m_FileHandle, "</" & m_RootTag & ">")
        FileClose(m_FileHandle)
    End Sub

    Friend Overrides Function DatabaseOpen() As Boolean
        On Error Resume Next
        With m_import

            ' Drop file if requested
            If ActionDrop AndAlso TableExists() Then
                ' Declining the confirmation aborts before the file is touched.
                If Not ConfirmDrop() Then Return False
                TableDrop()
            End If

            ' update field positions
            Dim It As Integer
            ' Output column numbers follow field order, with field 0 in column 0.
            For It = 0 To .DataFields.Length - 1
                .DataFields(It).TblColumn = It
            Next

            ' open file
            m_FileHandle = -1
            ' With Resume Next active, a failing FreeFile leaves the handle at -1.
            m_FileHandle = FreeFile()
            FileOpen(m_FileHandle, OutputFile, OpenMode.Output, OpenAccess.Write)
            PrintLine(m_FileHandle, "<?xml version='1.0'?>")
            PrintLine(m_FileHandle, "<" & m_RootTag & ">")
            ' Under On Error Resume Next, the open and both header writes all run, and later
            ' successful statements do not clear Err. This single check therefore catches an error
            ' from any of them.
            If Err.Number <> 0 Then
                .Log_Message(g_Text("errOutputFile", OutputFile) & " " & Err.Description)
                DatabaseClose()
                Return False
            End If

            Return True


        End With
    End Function

    Protected Overrides Function TableExists() As Boolean
        Return FileExists(OutputFile)
    End Function

    Protected Overrides Sub TableDrop()
        Try
            ' Deletion errors are swallowed. DatabaseOpen later opens the file for output, which
            ' replaces any content left behind.
            Kill(OutputFile)
        Catch ex As Exception

        End Try
    End Sub

    Friend Overrides Function TableCreate() As Boolean
        ' nop
        Return False
    End Function

#End Region

#Region "Record import / update"

    Friend Overrides Function RecordInsert() As Boolean

        With m_import

            ' On any error the handler logs the field and resumes at the statement after the
            ' failing one, so the rest of the record is still written.
            On Error GoTo InsertESC
            Dim It As Integer
            PrintLine(m_FileHandle, "<" & m_RecordTag & ">")
            For It = 0 To .DataFields.Length - 1
                With .DataFields(It)
                    ' A null field becomes an empty element such as <Price />, which differs from
                    ' an element that holds an empty string.
                    If IsDBNull(.Data) Then
                        PrintLine(m_FileHandle, "<" & .Name & " />")
                    Else
                        Print(m_FileHandle, "<" & .Name & ">")
                        ' The first letter of the field's table type picks the format: N uses the
                        ' numeric format, D the date format, and anything else plain text.
                        ' Example: data 1234.5 of type N with format "#,##0.00" writes
                        ' <Amount>1,234.50</Amount>.
                        Select Case Left(.TblType, 1)
                            Case "N"
                                export_xml_print(VB6.Format(.Data, m_NumericFormat))
                            Case "D"
                                export_xml_print(VB6.Format(.Data, m_DateFormat))
                            Case Else
                                export_xml_print(cstr1(.Data))
                        End Select
                        PrintLine(m_FileHandle, "</" & .Name & ">")
                    End If
                End With
            Next
            PrintLine(m_FileHandle, "</" & m_RecordTag & ">")
            Return True

InsertESC:
            Dim Name As String, Value As Object
            ' The error may come from the record tags outside the loop, where It can be out of
            ' range, so the name and value are read only for a valid index.
            If It >= 0 And It < .DataFields.Length Then
                Name = .DataFields(It).Name
                Value = .DataFields(It).Data
            End If
            .Log_Message(g_Text("warnRecordAppend", Err.Description, Name, Value))
            Resume Next
        End With

    End Function

    Friend Overrides Function RecordUpdate() As Boolean
        ' nop
        Return False
    End Function

#End Region

#Region "Table open / close"

    Friend Overrides Sub TableClose()
        ' nop
    End Sub

    Friend Overrides Function TableOpen() As Boolean
        ' nop, should not be called
        Return True
    End Function

#End Region

#Region "Helper functions"

    ''' <summary>
    ''' Escapes &amp; before &lt;, because the reverse order would turn the &amp; of each new
    ''' &amp;lt; into &amp;amp;lt;. Each search restarts one character past the replaced one, so an
    ''' inserted entity is not matched again. Example: a&lt;b&amp;c is written as
    ''' a&amp;lt;b&amp;amp;c. Print adds no line break, which keeps the closing tag on the same
    ''' line.
    ''' </summary>
    Private Sub export_xml_print(ByVal v As String)
        Dim pos As Integer = InStr(1, v, "&")
        Do While pos > 0
            v = Left(v, pos - 1) & "&amp;" & Mid(v, pos + 1)
            pos = InStr(pos + 1, v, "&")
        Loop
        pos = InStr(1, v, "<")
        Do While pos > 0
            v = Left(v, pos - 1) & "&lt;" & Mid(v, pos + 1)
            pos = InStr(pos + 1, v, "<")
        Loop
        Print(m_FileHandle, v)
    End Sub

#End Region

#Region "m_PropertyBag methods"

    Friend Overrides Sub PropertyBag_Init()
        m_PropertyBag = New PropertyBag
        AddHandler m_PropertyBag.GetValue, AddressOf PropertyBag_GetValue
        AddHandler m_PropertyBag.SetValue, AddressOf PropertyBag_SetValue

        Dim Category As String, p As PropertySpec
        Category = "1. " & g_Text("propCat_Mandatory")
        p = New PropertySpec("OutputFile", "Output File", GetType(String), _
             Category, "The output is stored in this file")
        m_PropertyBag.Properties.Add( _
             p.FileOpenDialog_Setup("Select output file", _
             "XML files (*.xml)|*.xml|All Files (*.*)|*.*"))
        ' Allows a file name that does not exist yet, since the file is created as output.
        p.m_FileDialog.CheckFileExists = False

        p = New PropertySpec("RootTag", "Root Tag", GetType(String), _
             Category, "Root XML tag.")
        m_PropertyBag.Properties.Add(p)

        p = New PropertySpec("RecordTag", "Record Tag", GetType(String), _
             Category, "Record XML tag.")
        m_PropertyBag.Properties.Add(p)

        ' The base-class properties join the mandatory category.
        PropertyBag_Init_BASE(Category)

        Category = "2. " & g_Text("propCat_Optional")
        p = New PropertySpec("OutputFieldnames", "Output Fieldnames", GetType(Boolean), _
             Category, "Output fieldnames to the first line of the output file", True)
        m_PropertyBag.Properties.Add(p)

        p = New PropertySpec("DateFormat", g_Text("propDateFormat"), GetType(String), _
             Category, g_Text("propDateFormatHelp"))
        m_PropertyBag.Properties.Add(p.Combo_Setup(New String() {"", "yyyy-mm-dd hh:nn:ss", "mm/dd/yyyy", "Or enter own..."}))

        p = New PropertySpec("NumericFormat", g_Text("propNumberFormat"), GetType(String), _
             Category, g_Text("propNumberFormatHelp"))
        m_PropertyBag.Properties.Add(p.Combo_Setup(New String() {"", "#,##0.00", "Or enter own..."}))

    End Sub

    Private Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        ' The base handler runs first and stops here when it recognises the tag. A tag matched by
        ' neither handler sets the value to Nothing.
        If PropertyBag_GetValue_BASE(sender, e) Then Exit Sub

        Dim o As Object = Nothing
        Select Case e.Property.Tag
            Case "OutputFile" : o = m_OutputFile
            Case "RootTag" : o = m_RootTag
            Case "RecordTag" : o = m_RecordTag
            Case "OutputFieldnames" : o = m_OutputFieldNames
            Case "DateFormat" : o = m_DateFormat
            Case "NumericFormat" : o = m_NumericFormat
        End Select
        e.Value = o

    End Sub

    Private Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        If PropertyBag_SetValue_BASE(sender, e) Then Exit Sub
        Dim o As Object = e.Value
        ' Tags must match the strings used in PropertyBag_Init and PropertyBag_GetValue, including
        ' the spelling OutputFieldnames.
        Select Case e.Property.Tag
            Case "OutputFile" : m_OutputFile = o
            Case "RootTag" : m_RootTag = o
            Case "RecordTag" : m_RecordTag = o
            Case "OutputFieldnames" : m_OutputFieldNames = o
            Case "DateFormat" : m_DateFormat = o
            Case "NumericFormat" : m_NumericFormat = o
        End Select
    End Sub

#End Region

End Class
