Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System

<System.Runtime.InteropServices.ComVisible(False)> Public Class iwoFileDbase
    Inherits iwoBase

    '===========================================================================
    ' PROPERTIES
    '===========================================================================
    <System.Xml.Serialization.XmlElement("OutputFile")> Public m_OutputFile As String = ""

    '===========================================================================
    ' MEMBERS
    '===========================================================================
    Private f As Integer        ' file handle

    ' field types (in dBase format):
    Private Structure fld_type
        Public Type As String   ' field types
        Public Size As Integer  ' sizes
        Public name As String   ' names
        Public Data As Object   ' temporary storage for data read from binary
    End Structure

    Dim fld() As fld_type   ' fld defs...
    Dim fldcount As Integer ' number of fields in this table

    Dim rowcount As Integer 'number of records


    Public Overrides Function ToString() As String
        Return "dBase III File"
    End Function


    Friend Overrides Function StatName() As String
        Return "OB"
    End Function

    Private ReadOnly Property OutputFile() As String
        Get
            Return basTools.IW_ExpandEnviron(m_OutputFile)
        End Get
    End Property

    Friend Overrides Function Capabilities() As CapabilitiesEnum
        Return CapabilitiesEnum.TableDrop + CapabilitiesEnum.RecordInsert
    End Function

    Friend Overrides Sub Dialog_ViewTable()
        g_MsgBx("No viewer available, please use the dBase to view the table.")
    End Sub

    Friend Overrides Sub SetDefaults(ByVal name As String)
        m_OutputFile = name + ".dbf"
    End Sub

    ' ---------------------------------------------------------------------------------------------------
    ' DatabaseOpen()
    ' connect to database, make sure we can connect OK
    ' ---------------------------------------------------------------------------------------------------
    Friend Overrides Function DatabaseOpen() As Boolean
        ' Errors from the open and header writes are only checked after PutHeader. On failure the
        ' file is closed and False is returned.
        On Error Resume Next

        If ActionDrop AndAlso TableExists() Then
            If Not ConfirmDrop() Then Return False
            TableDrop()
        End If


        With m_import

            Dim i As Integer
            For i = 0 To .DataFields.Length - 1
                ' Output columns follow the source field order one to one.
                .DataFields(i).TblColumn = i
            Next


            ' setup a handle for the output file:
            f = FreeFile()
            FileOpen(f, OutputFile, OpenMode.Binary)

            ' record some vars we need for this table...
            fldcount = .DataFields.Length
            ReDim fld(fldcount - 1)
            For i = 0 To fldcount - 1
                fld(i).name = .DataFields(i).Name
                ' translate from sql types to dbase (iii) types:
                Select Case Microsoft.VisualBasic.Strings.Left(.DataFields(i).TblType, 1)
                    Case "T"
                        fld(i).Type = "C"
                        fld(i).Size = 0
                        ' Val stops at the first non-digit, so a size after the first two
                        ' characters is read. A missing or 0 size, or one over 254, becomes 254.
                        fld(i).Size = Val(Mid(.DataFields(i).TblType, 3))
                        If fld(i).Size > 254 Or fld(i).Size < 1 Then fld(i).Size = 254
                    Case "N"
                        fld(i).Type = "N"
                        fld(i).Size = 20
                    Case "D"
                        fld(i).Type = "D"
                        fld(i).Size = 8
                    Case Else
                        fld(i).Type = "C"   ' character type (FOR ALL OTHERS);
                        fld(i).Size = 254   ' maximum field size
                End Select
            Next

            ' initialise the destination file with a good header
            PutHeader()

            ' PutHeader clears its own errors with On Error Resume Next, so this sees only errors
            ' from before it.
            If Err.Number Then
                m_import.Log_Message(g_Text("errOutputFile", OutputFile) & " " & Err.Description)
            Else
                Return True
            End If
        End With
        DatabaseClose()

    End Function

    Protected Overrides Function TableExists() As Boolean
        Return FileExists(OutputFile)
    End Function
    Protected Overrides Sub TableDrop()
        Try
            Kill(OutputFile)
        Catch ex As Exception
        End Try
    End Sub


    ' ---------------------------------------------------------------------------------------------------
    ' TableOpen()
    ' create table if required and open it ready to insert rows
    ' ---------------------------------------------------------------------------------------------------
    Friend Overrides Function TableOpen() As Boolean
        'ensure we return true....
        Return True
    End Function

    Friend Overrides Function TableCreate() As Boolean
        Return False
    End Function

    ' ---------------------------------------------------------------------------------------------------
    ' RecordInsert()
    ' insert records from source into this database
    ' ---------------------------------------------------------------------------------------------------
    Friend Overrides Function RecordInsert() As Boolean

        Dim i As Integer
        Dim s As String

        ' reset our output here
        FilePut(f, CByte(32))

        ' put data for a row here
        For i = 0 To fldcount - 1
            Select Case fld(i).Type
                Case "C"
                    s = VB.Left(cstr1(m_import.DataFields(i).Data), fld(i).Size)
                    s = s + Space(fld(i).Size - Len(s))
                    FilePut(f, s)
                Case "N"
                    ' Mantissa and exponent give 19 characters, or 20 with a minus sign. The value
                    ' is right-aligned in the 20-wide field. VB6's Format gives "" for an empty
                    ' (DBNull) value, which is written as blanks.
                    s = VB.Compatibility.VB6.Format(m_import.DataFields(i).Data, ".00000000000000E+00")
                    s = Space(fld(i).Size - Len(s)) + s
                    FilePut(f, s)
                Case "D"
                    s = VB.Compatibility.VB6.Format(m_import.DataFields(i).Data, "yyyyMMdd")
                    ' Any value that does not format to exactly 8 characters is written as an
                    ' empty date.
                    If Len(s) <> 8 Then s = "00000000"
                    FilePut(f, s)
            End Select
        Next i

        ' successfully inserted/appended a row
        rowcount = rowcount + 1
        Return True
    End Function

    Friend Overrides Function RecordUpdate() As Boolean
        Return False
    End Function
    Friend Overrides Sub TableClose()
    End Sub

    Friend Overrides Sub DatabaseClose()

        ' 26 is the dBase end-of-file marker and follows the last record.
        FilePut(f, CByte(26))

        ' if writing to disk and recrods inserted are less than those copied then
        ' update that count
        Seek(f, 5)
        FilePut(f, rowcount)

        FileClose(f)
    End Sub

    Private Sub PutHeader()
        Dim l As Integer        ' number of bytes per record
        Dim i As Integer
        Dim j As Integer
        Dim fldname As String

        On Error Resume Next

        ' The count restarts with each new header and is written back on close.
        rowcount = 0

        ' to put out a header we need the field definitions to select the
        ' mapped datatype in the database as well as the length to offset each
        ' record
        FilePut(f, CByte(3))
        ' The header's first 32 bytes are laid out by these writes: version 3, a date as years
        ' since 1900 plus month and day, a 4-byte record count, 2-byte header length, 2-byte
        ' record length, then 20 zero bytes (5 Integers of 4 bytes).
        FilePut(f, CByte(Year(Now()) - 1900))
        FilePut(f, CByte(Month(Now)))
        FilePut(f, CByte(DateAndTime.Day(Now)))   'the date
        ' This Integer is the 4-byte record count at offset 4. DatabaseClose overwrites it, so it
        ' must stay the first multi-byte write after the date.
        FilePut(f, 0)
        ' The header is 32 bytes, plus 32 per field, plus the 13 terminator. For example, 3 fields
        ' give 129.
        FilePut(f, CShort(fldcount * 32 + 33))
        ' Each record is the flag byte plus every field width. RecordInsert must write exactly
        ' this many bytes per row.
        l = 1 ' record "deleted" flag
        For i = 0 To fldcount - 1
            l = l + fld(i).Size
        Next
        FilePut(f, CShort(l))
        For i = 1 To 5
            FilePut(f, 0)
        Next

        ' store all the column names, types and size:
        For i = 0 To fldcount - 1
            ' Names are cut to 11 bytes and padded with zero bytes, so each descriptor stays 32
            ' bytes (11+1+4+2+2+1+4+4+3).
            fldname = Microsoft.VisualBasic.Left(fld(i).name, 11)
            FilePut(f, fldname, , False)
            For j = Len(fldname) + 1 To 11
                FilePut(f, CByte(0))
            Next
            FilePut(f, fld(i).Type, , False)    ' field type
            FilePut(f, 0)                       ' field data address
            ' Size is never above 254, so this little-endian Short puts the length in the first
            ' byte and 0 in the following decimal-count byte.
            FilePut(f, CShort(fld(i).Size))     ' field length in bytes
            FilePut(f, CShort(0))               ' no of decimal places
            FilePut(f, CByte(1))                ' designate field is used (ie 17 & 18 set to 0)
            FilePut(f, 0)                       ' address in work area
            FilePut(f, 0)                       ' multi-user dbase stuff
            FilePut(f, CByte(0))
            FilePut(f, CByte(0))
            FilePut(f, CByte(0))
        Next i
        FilePut(f, CByte(13))
    End Sub

    Private Function cstr1(ByVal s As Object) As String
        On Error Resume Next
        cstr1 = s
    End Function

    ' ---------------------------------------------------------------------------------------------------
    ' PropertyBag stuff - used to manage user options
    ' add all properties
    ' ---------------------------------------------------------------------------------------------------
    Friend Overrides Sub PropertyBag_Init()

        Dim prop As PropertySpec

        m_PropertyBag = New PropertyBag

        ' add the events that may handle PropertyBag events
        AddHandler m_PropertyBag.GetValue, AddressOf PropertyBag_GetValue
        AddHandler m_PropertyBag.SetValue, AddressOf PropertyBag_SetValue

        ' Add any properties we want to surface here.

        ' terminolgy categories seem to be displayed sorted alphabetically
        ' so put the Category name first.
        Dim cat As String = "1. " & g_Text("propCat_Mandatory")
        prop = New PropertySpec("OutputFile", g_Text("propOutputFile"), GetType(String), cat, "The output is stored in this file", "")
        m_PropertyBag.Properties.Add(prop.FileOpenDialog_Setup( _
                        "Select output file", _
                        "dBase files (*.dbf)|*.dbf|All Files (*.*)|*.*"))
        ' The file need not exist, so a new output name can be typed.
        prop.m_FileDialog.CheckFileExists = False

        PropertyBag_Init_BASE(cat)
    End Sub

    Private Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        If PropertyBag_GetValue_BASE(sender, e) Then Exit Sub

        Dim v As Object = Nothing  'default return value will be null - use default
        Select Case e.Property.Tag
            Case "OutputFile" : v = m_OutputFile
        End Select
        e.Value = v
    End Sub

    Private Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        If PropertyBag_SetValue_BASE(sender, e) Then Exit Sub

        Dim v As Object

        v = e.Value
        Select Case e.Property.Tag
            Case "OutputFile" : m_OutputFile = v
        End Select
    End Sub

End Class
