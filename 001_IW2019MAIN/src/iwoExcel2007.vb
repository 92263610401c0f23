' Writes imported records into one sheet of a new .xlsx workbook through the ox.xl_workbook and
' xl_sheet wrapper. The calls are meant to run in order: DatabaseOpen creates the workbook,
' deleting an existing file first when a drop is requested and confirmed. TableOpen then adds the
' sheet, maps each data field to its column and writes the optional bold header row. RecordInsert
' writes one row per record, and TableClose and DatabaseClose finish the sheet and the workbook.
' m_r carries the current 1-based row across these calls.
Imports System.Xml.Serialization
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class iwoExcel2007 : Inherits iwoBase

    <XmlElement("OutputFile")> Public m_OutputFile As String = ""
    <XmlElement("TableName")> Public m_TableName As String = ""
    <XmlElement("OutputFieldNames")> Public m_OutputFieldNames As Boolean = True

    Private m_ExportLineNo As Integer
    Private m_XlsTableColCount As Integer
    Private m_UpdCollection As Collection

    Friend Overrides Function StatName() As String
        Return "O8"
    End Function

    Public Overrides Function ToString() As String
        Return "Excel .xlsx File"
    End Function

    ''' <summary>
    ''' Only dropping and inserting are offered, which matches RecordUpdate returning False.
    ''' </summary>
    Friend Overrides Function Capabilities() As iwoBase.CapabilitiesEnum
        Return iwoBase.CapabilitiesEnum.TableDrop _
            + iwoBase.CapabilitiesEnum.RecordInsert
    End Function

    ''' <summary>
    ''' Example: name "Orders" gives sheet "Orders" and file "Orders_Output.xlsx".
    ''' </summary>
    Friend Overrides Sub SetDefaults(name As String)
        m_TableName = name
        m_OutputFile = name & "_Output.xlsx"
    End Sub

    Friend Overrides Sub PropertyBag_Init()

        m_PropertyBag = New PropertyBag

        Dim GetHandler As New PropertySpecEventHandler(AddressOf PropertyBag_GetValue)
        Dim SetHandler As New PropertySpecEventHandler(AddressOf PropertyBag_SetValue)
        AddHandler m_PropertyBag.GetValue, GetHandler
        AddHandler m_PropertyBag.SetValue, SetHandler

        Dim ps As PropertySpec
        Dim pscat As String = "1. " & g_Text("propCat_Mandatory")

        ps = New PropertySpec("OutputFile", g_Text("propExcelFile"), GetType(String), pscat, _
            "The output is stored in this file", "")
        m_PropertyBag.Properties.Add(ps.FileOpenDialog_Setup("Select output file", "Excel .xlsx files (*.xlsx)|*.xlsx|All Files (*.*)|*.*"))
        ' Set after setup so that a file which does not exist yet can be chosen as the output.
        ps.m_FileDialog.CheckFileExists = False

        ps = New PropertySpec("TableName", g_Text("propTableName"), GetType(String), pscat, _
            "Excel sheetname.", "")
        m_PropertyBag.Properties.Add(ps)

        PropertyBag_Init_BASE(pscat)
        pscat = "2. " & g_Text("propCat_Optional")

        ' The key "OutputFieldnames" (lower-case n) must match the Case labels in both handlers,
        ' not the XML element name.
        ps = New PropertySpec("OutputFieldnames", "Output Fieldnames", GetType(Boolean), pscat, _
            "Output fieldnames to the first line of the output file", True)
        m_PropertyBag.Properties.Add(ps)
    End Sub

    Private Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        If PropertyBag_GetValue_BASE(sender, e) Then Exit Sub

        Dim ret As Object = Nothing
        Select Case e.Property.Tag
            Case "OutputFile" : ret = m_OutputFile
            Case "TableName" : ret = m_TableName
            Case "OutputFieldnames" : ret = m_OutputFieldNames
        End Select
        e.Value = ret
    End Sub

    Private Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        If PropertyBag_SetValue_BASE(sender, e) Then Exit Sub
        Dim val As Object = e.Value
        Select Case e.Property.Tag
            Case "OutputFile" : m_OutputFile = val
            Case "TableName" : m_TableName = val
            Case "OutputFieldnames" : m_OutputFieldNames = val
        End Select
    End Sub

    ''' <summary>
    ''' Every file operation uses the path after IW_ExpandEnviron, while m_OutputFile keeps the text
    ''' as entered.
    ''' </summary>
    Private ReadOnly Property OutputFile() As String
        Get
            Return IW_ExpandEnviron(m_OutputFile)
        End Get
    End Property

    Friend Overrides Sub Dialog_ViewTable()
        g_Xls.ShellExec(System.IO.Path.GetFullPath(OutputFile))
    End Sub

    ''' <summary>
    ''' Declining the drop confirmation, or failing to delete the file (for example because it is
    ''' open elsewhere), returns False before any workbook is created. m_DbOpened tells
    ''' DatabaseClose whether there is anything to close.
    ''' </summary>
    Friend Overrides Function DatabaseOpen() As Boolean

        If ActionDrop AndAlso FileExists(OutputFile) Then
            If Not ConfirmDrop() Then Return False
            Try
                Kill(OutputFile)
            Catch ex As Exception
                m_import.Log_Message(g_Text("errExcelReadOnly", OutputFile))
                Return False
            End Try
        End If

        m_wb = New ox.xl_workbook(OutputFile)
        m_DbOpened = True
        Return True
    End Function

    Protected Overrides Function TableExists() As Boolean

    End Function

    Protected Overrides Sub TableDrop()

    End Sub


    Dim m_wb As ox.xl_workbook
    Dim m_sh As ox.xl_sheet
    Dim m_r As Integer

    ''' <summary>
    ''' Each data field's TblColumn is set to its own index, so field df goes to sheet column df +
    ''' 1. Writing the header row moves the first data row from 1 to 2.
    ''' </summary>
    Friend Overrides Function TableOpen() As Boolean

        m_sh = m_wb.AddSheet(m_TableName, Nothing)

        If Not TableCreate() Then Return False
        Dim df As Integer
        For df = 0 To m_import.DataFields.Length - 1
            m_import.DataFields(df).TblColumn = df
        Next df

        m_r = 1
        Dim fn As Integer
        If m_OutputFieldNames Then
            For fn = 0 To m_Fields.Length - 1
                Dim col = fn + 1
                m_sh.CellText(m_r, col, ox.xl_Style.Bold, m_Fields(fn).Name)
            Next
            m_r += 1
        End If

        Return True
    End Function

    Friend Overrides Function TableCreate() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The first character of TblType picks the cell type. "N" writes a double only when the value
    ''' is numeric, so "12.5" becomes the number 12.5 and "abc" leaves the cell empty. "D" writes a
    ''' date, and anything else is written as text.
    ''' </summary>
    Friend Overrides Function RecordInsert() As Boolean
        Dim df As Integer
        For df = 0 To m_import.DataFields.Length - 1
            Dim col = df + 1
            With m_import.DataFields(df)
                Select Case Left(.TblType, 1)
                    Case "N"
                        If IsNumeric(.Data) Then m_sh.CellDouble(m_r, col, 0, CDbl(.Data))
                    Case "D"
                        ' An empty (DBNull) or non-date value leaves the cell empty, like a
                        ' non-numeric value above.
                        If IsDate(.Data) AndAlso Not m_sh.CellDateTry(m_r, col, CDate(.Data)) Then

                        End If
                    Case Else
                        m_sh.CellText(m_r, col, 0, .Data.ToString)
                End Select
            End With
        Next df
        ' The row advances even when cells were left empty, so every record takes exactly one row.
        m_r += 1
        Return True
    End Function

    Friend Overrides Function RecordUpdate() As Boolean
        Return False
    End Function

    Friend Overrides Sub TableClose()
        m_sh.Close()
    End Sub

    Dim m_DbOpened As Boolean = False

    ''' <summary>
    ''' The flag turns a repeated call into a no-op, and clearing m_sh and m_wb releases the closed
    ''' objects.
    ''' </summary>
    Friend Overrides Sub DatabaseClose()
        If Not m_DbOpened Then Exit Sub
        m_DbOpened = False
        m_wb.Close()
        m_sh = Nothing
        m_wb = Nothing
    End Sub

End Class
