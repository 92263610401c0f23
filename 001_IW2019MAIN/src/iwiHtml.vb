' Defines an HTML import: the table-number setting, the import's fields and markers, its designer
' properties and design dialog, and the field class iwiHtml_Field. CreateImportClass pairs this
' definition with an iwiHtml_Feeder inside iwiBaseMrk_Import. Fields and markers are plain arrays
' that grow or shrink by one element on each add or delete. The Fields and Markers properties
' expose them under their base types. HTMLTableNo_First extracts the first table number from the
' setting.
Imports System.Runtime.InteropServices

<ComVisible(False)> _
Public Class iwiHtml
    Inherits iwiBase

    ''' <summary>
    ''' Holds the table selection as typed, such as "1,3-5"; HTMLTableNo_First reads only its
    ''' leading number.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("HTMLTableNo")> Public m_HTMLTableNo As String
    Friend m_Fields() As iwiHtml_Field
    Friend m_Markers() As iwiDelim_Marker

    Friend Overrides Function DesignItem_Init() As Boolean
        Dim CatStr As String = "File Properties"
        PropertyBag_Specs_Init()
        ' The table list is the only property spec built here. The other three are added by tag
        ' through PropertyBag_AddTag.
        Me.PropertyBag.Properties.Add(New PropertySpec("HtmlTables", "HTML Table(s)", GetType(String), CatStr, "HTML Table number(s) to import. Use commas and dashes to specify multiple tables: '1,3-5' imports tables 1, 3, 4, and 5", ""))
        PropertyBag_AddTag("SkipNumLines", CatStr)
        PropertyBag_AddTag("Year2000Cutoff", CatStr)
        PropertyBag_AddTag("CodePage", CatStr)
    End Function
    ''' <summary>
    ''' This handles only the table tag itself and then passes every request to the base class for
    ''' the shared tags.
    ''' </summary>
    Friend Overrides Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        Select Case e.Property.Tag
            Case "HtmlTables"
                e.Value = m_HTMLTableNo
        End Select
        MyBase.PropertyBag_GetValue(sender, e)
    End Sub
    Friend Overrides Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        Select Case e.Property.Tag
            Case "HtmlTables" : m_HTMLTableNo = CStr(e.Value)
        End Select
        MyBase.PropertyBag_SetValue(sender, e)
    End Sub

    Friend Overrides Function StatName() As String
        Return "IH"
    End Function
    Friend Overrides Function CreateImportClass() As iwiBase_Import
        Return New iwiBaseMrk_Import(Me, New iwiHtml_Feeder)
    End Function

    Friend Overrides Property Fields() As iwiBase_Field()
        Get
            Return m_Fields
        End Get
        Set(value As iwiBase_Field())
            ' The array cast succeeds only if the passed array really is an iwiHtml_Field array
            ' (or an array of a derived type); otherwise CType throws InvalidCastException.
            m_Fields = CType(value, iwiHtml_Field())
        End Set
    End Property
    Friend Overrides Sub Field_Delete(ByRef fld As iwiBase_Field)
        Dim i As Integer
        If m_Fields Is Nothing Then Exit Sub
        ' IndexOf finds the first matching entry. A field that is not in the array leaves the
        ' array unchanged.
        i = Array.IndexOf(m_Fields, fld)
        If i < 0 Then Exit Sub
        ' Later fields shift down one slot before the last slot is cut off. For example, with
        ' three fields, deleting index 0 makes two shifts and then a ReDim to length 2. Deleting
        ' the only field leaves an empty array, not Nothing.
        For j As Integer = i To m_Fields.Length - 2
            m_Fields(j) = m_Fields(j + 1)
        Next
        ReDim Preserve m_Fields(m_Fields.Length - 2)
    End Sub
    Friend Overrides Function Field_Add(ByRef fld As iwiBase_Field) As iwiBase_Field
        Dim n As Integer
        If m_Fields Is Nothing Then n = 0 Else n = m_Fields.Length
        ' Grows the array by one, starting from empty when there are no fields yet.
        ReDim Preserve m_Fields(n)
        ' Because fld is ByRef, a new field created here for a Nothing argument is also handed
        ' back to the caller. A blank name is replaced by NextFieldName("Field").
        If fld Is Nothing Then fld = New iwiHtml_Field
        If fld.Name = "" Then fld.Name = NextFieldName("Field")
        m_Fields(n) = CType(fld, iwiHtml_Field)
        Return fld
    End Function

    Friend Overrides Property Markers() As iwiBase_Marker()
        Get
            Return m_Markers
        End Get
        Set(value As iwiBase_Marker())
            m_Markers = CType(value, iwiDelim_Marker())
        End Set
    End Property
    Friend Overrides Sub Marker_Delete(ByRef arri As iwiBase_Marker)
        Dim i As Integer
        If m_Markers Is Nothing Then Exit Sub

        ' Uses the same first-match removal as Field_Delete.
        i = Array.IndexOf(m_Markers, arri)
        If i < 0 Or i >= m_Markers.Length Then Exit Sub

        For j As Integer = i To m_Markers.Length - 2
            m_Markers(j) = m_Markers(j + 1)
        Next
        ReDim Preserve m_Markers(m_Markers.Length - 2)
    End Sub
    Friend Overrides Function Marker_Add(ByRef arri As iwiBase_Marker) As Integer
        Dim n As Integer
        If m_Markers Is Nothing Then n = 0 Else n = m_Markers.Length
        ReDim Preserve m_Markers(n)
        If arri Is Nothing Then arri = New iwiDelim_Marker
        m_Markers(n) = CType(arri, iwiDelim_Marker)
        ' Returns the index of the new marker, which equals the old length.
        Marker_Add = n
    End Function

    Friend Overrides Sub ShowDesignDialog(ByVal impwiz As ImportWizardSDK)
        ' Any error while opening the design form is shown in a message box with the full
        ' exception text instead of propagating.
        Try
            Dim frm As New iwiHtml_frmDesign
            frm.ShowForm(impwiz)
        Catch ex As Exception
            g_MsgBx(ex.ToString(), MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the leading run of digits in the trimmed setting: "3-5,7" gives tblno 3 and True,
    ''' while "" or "abc" gives tblno 0 and False. A run too large for Integer makes CInt throw.
    ''' </summary>
    Friend Function HTMLTableNo_First(ByRef tblno As Integer) As Boolean
        Dim s As String = Trim(m_HTMLTableNo)
        Dim i As Integer = 1
        ' Mid past the end returns "", which compares below "0", so the scan stops at the end of
        ' the string.
        Do While (Mid(s, i, 1) >= "0") And (Mid(s, i, 1) <= "9")
            i = i + 1
        Loop
        If i = 1 Then
            tblno = 0       ' Default invalid...
            HTMLTableNo_First = False
        Else
            tblno = CInt(Left(s, i - 1))
            HTMLTableNo_First = True
        End If
    End Function

    End Class

    ''' <summary>
    ''' Maps one column of an HTML table to an output field, located by column number, marker and
    ''' line, with an option to strip HTML tags.
    ''' </summary>
    <ComVisible(False)> _
    Public Class iwiHtml_Field
        Inherits iwiBase_Field

        ''' <summary>
        ''' Exposes the inherited ColumnNumber to XML serialization under the element name
        ''' ColumnNumber.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ColumnNumber")> _
        Public Property ColumnNumber_io As Integer
            Get
                Return ColumnNumber
            End Get
            Set(value As Integer)
                ColumnNumber = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("MarkerNo")> _
        Public Property MarkerNo As Integer
            Get
                Return m_MarkerNo
            End Get
            Set(value As Integer)
                m_MarkerNo = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("Line")> _
        Public Property Line As Integer
            Get
                Return m_Line
            End Get
            Set(value As Integer)
                m_Line = value
            End Set
        End Property

        Friend Overrides Function DesignItem_TreeNodeCaption() As String
            On Error Resume Next
            Return basSWLang.g_Text("propNodeField") & " " & Name & "  -----  (" & ConvType _
                 & IIf(m_RepeatEmpty Or m_RepeatNoImport, ", " & basSWLang.g_Text("propNodeRepeat"), "") _
                 & IIf(m_UpdateKey, ", " & basSWLang.g_Text("propUpdateKey"), "") _
                 & ")"
        End Function
        Friend Overrides Function DesignItem_Init() As Boolean
            PropertyBag_Specs_Init()
            Dim CatStr As String = "1. " & basSWLang.g_Text("propCat_MainField")
            PropertyBag_AddTag("FieldName", CatStr)
            PropertyBag_AddTag("ConvType", CatStr)
            PropertyBag_AddTag("ConvMethod", CatStr)
            PropertyBag_AddTag("DefaultValue", CatStr)

            CatStr = "2. " & basSWLang.g_Text("propCat_Input")
            PropertyBag_AddTag("ColumnNumber", CatStr)
            PropertyBag_AddTag("MarkerNo", CatStr)
            PropertyBag_AddTag("Line", CatStr)
            ' Strip Tags is built here as its own spec rather than added by tag, and its grid
            ' default of True matches m_StripTags.
            Me.PropertyBag.Properties.Add(New PropertySpec("StripTags", "Strip Tags", GetType(Boolean), CatStr, "Strip HTML tags from imported data.", True))

            CatStr = "3. " & basSWLang.g_Text("propCat_Output")
            PropertyBag_AddTag("DataType", CatStr)
            PropertyBag_AddTag("UpdateKey", CatStr)
            PropertyBag_AddTag("Skip", CatStr)

            CatStr = "4. " & basSWLang.g_Text("propCat_Repeat")
            PropertyBag_AddTag("RepeatEmpty", CatStr)
            PropertyBag_AddTag("RepeatNoImport", CatStr)

            CatStr = "5. " & basSWLang.g_Text("propCat_Split")
            PropertyBag_AddTag("DelimFieldNo", CatStr)
            PropertyBag_AddTag("Delimiter", CatStr)
            PropertyBag_AddTag("DelimTextQual", CatStr)

            CatStr = "6. " & basSWLang.g_Text("propCat_Formula")
            PropertyBag_AddTag("FormulaName", CatStr)
            PropertyBag_AddTag("Formula", CatStr)
            PropertyBag_AddTag("FormulaEval", CatStr)
        End Function
        Friend Overrides Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
            Select Case e.Property.Tag
                Case "ColumnNumber" : e.Value = ColumnNumber
                Case "MarkerNo" : e.Value = m_MarkerNo
                Case "Line" : e.Value = m_Line
                Case "StripTags" : e.Value = m_StripTags
            End Select
        End Sub
        Friend Overrides Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
            Select Case e.Property.Tag
                Case "ColumnNumber" : ColumnNumber = CInt(e.Value)
                Case "MarkerNo" : m_MarkerNo = CInt(e.Value)
                Case "Line" : m_Line = CInt(e.Value)
                Case "StripTags" : m_StripTags = CBool(e.Value)
            End Select
        End Sub

        ''' <summary>
        ''' Backs the Strip Tags option and defaults to True.
        ''' </summary>
        Friend m_StripTags As Boolean = True
    End Class
