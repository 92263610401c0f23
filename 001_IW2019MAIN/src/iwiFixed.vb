''' <summary>
''' Models a fixed-width text import spec, with switches for PDF input and for wide characters, and
''' builds the importer and design form for it. The property bag gets the shared file settings plus
''' three typed entries of its own, and the get and set handlers serve those three and then forward
''' every request to the base. Fields and markers live in typed arrays that grow and shrink one slot
''' at a time. CreateImportClass sorts the markers in place before handing the spec to the
''' marker-based importer with an iwiFixed_Feeder. The constructor runs SetDefaults so that a new
''' spec starts empty and not dirty.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Public Class iwiFixed
    Inherits iwiBase

    Friend Overrides Function DesignItem_Init() As Boolean
        Dim tpProp As String

        PropertyBag_Specs_Init()

        tpProp = "File Properties"
        PropertyBag_AddTag("Year2000Cutoff", tpProp)

        tpProp = "File Properties"
        PropertyBag_AddTag("CodePage", tpProp)

        tpProp = "File Properties"
        PropertyBag_AddTag("NewLineDelimiter", tpProp)

        tpProp = "File Properties"
        PropertyBag_AddTag("LineLength", tpProp)

        tpProp = "File Properties"
        PropertyBag_AddTag("SkipNumLines", tpProp)

        tpProp = "File Properties"
        PropertyBag_AddTag("FirstByteOffset", tpProp)

        ' These three entries are built directly, with their types and defaults (False, False,
        ' 3.0), instead of by tag, and all sit under the same File Properties label.
        ' PdfLineSpacing below is serialized but has no bag entry.
        Me.PropertyBag.Properties.Add(New PropertySpec("ChineseChars", g_Text("iwiFixed_propChineseChars"), GetType(Boolean), tpProp, g_Text("iwiFixed_propChineseChars_ToolTip"), False))
        Me.PropertyBag.Properties.Add(New PropertySpec("PdfEnabled", g_Text("iwiFixed_propPdfEnabled"), GetType(Boolean), tpProp, g_Text("iwiFixed_propPdfEnabled_ToolTip"), False))
        Me.PropertyBag.Properties.Add(New PropertySpec("PdfCharSpacing", g_Text("iwiFixed_propPdfCharSpacing"), GetType(Single), tpProp, g_Text("iwiFixed_propPdfCharSpacing_ToolTip"), 3.0!))

    End Function

    <System.Xml.Serialization.XmlElement("ChineseChars")> Public m_ChineseChars As Boolean = False
    <System.Xml.Serialization.XmlElement("PdfEnabled")> Public m_PdfEnabled As Boolean = False
    <System.Xml.Serialization.XmlElement("PdfLineSpacing")> Public m_PdfLineSpacing As Single = 0.0!
    <System.Xml.Serialization.XmlElement("PdfCharSpacing")> Public m_PdfCharSpacing As Single = 3.0!
    Friend Overrides Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        Select Case e.Property.Tag
            Case "ChineseChars"
                e.Value = m_ChineseChars
            Case "PdfEnabled"
                e.Value = m_PdfEnabled
            Case "PdfCharSpacing"
                e.Value = m_PdfCharSpacing
        End Select
        ' Runs after the Select, so the base sees every request, including these three tags.
        MyBase.PropertyBag_GetValue(sender, e)
    End Sub

    Friend Overrides Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        Select Case e.Property.Tag
            Case "ChineseChars"
                m_ChineseChars = CBool(e.Value)
            Case "PdfEnabled"
                m_PdfEnabled = CBool(e.Value)
            Case "PdfCharSpacing"
                ' CSng throws on non-numeric text before the base call is reached.
                m_PdfCharSpacing = CSng(e.Value)
        End Select
        MyBase.PropertyBag_SetValue(sender, e)
    End Sub

    Friend Overrides Function StatName() As String
        ' Returns IP when PdfEnabled is set and IF otherwise, so this one class reports two codes.
        If m_PdfEnabled = True Then
            StatName = "IP"
        Else
            StatName = "IF"
        End If
    End Function

    Friend Shadows m_Fields() As iwiFixed_Field
    Friend Overrides Property Fields() As iwiBase_Field()
        Get
            Fields = m_Fields
        End Get
        Set(ByVal Value As iwiBase_Field())
            ' CType on an array succeeds only if the array was created as iwiFixed_Field or a
            ' subtype of it. A plain iwiBase_Field array throws.
            m_Fields = CType(Value, iwiFixed_Field())
        End Set
    End Property

    Friend Overrides Sub Field_Delete(ByRef fld As iwiBase_Field)
        Dim index As Integer
        Dim i As Integer


        If m_Fields Is Nothing Then Exit Sub

        index = Array.IndexOf(m_Fields, fld)
        If index < 0 Then Exit Sub

        For i = index To m_Fields.Length - 2
            m_Fields(i) = m_Fields(i + 1)
        Next i
        ' Length is still the old length at this point, so the array loses exactly its last,
        ' duplicated slot. Removing the sole field leaves a zero-length array.
        ReDim Preserve m_Fields(m_Fields.Length - 2)
    End Sub

    Friend Overrides Function Field_Add(ByRef fld As iwiBase_Field) As iwiBase_Field
        Dim a_len As Integer

        If m_Fields Is Nothing Then a_len = 0 Else a_len = m_Fields.Length()
        ReDim Preserve m_Fields(a_len)
        If fld Is Nothing Then fld = New iwiFixed_Field
        If fld.Name = "" Then fld.Name = NextFieldName("Field")
        m_Fields(a_len) = CType(fld, iwiFixed_Field)
        Return fld
    End Function


    Friend Shadows m_Markers() As iwiFixed_Marker
    Friend Overrides Property Markers() As iwiBase_Marker()
        Get
            Markers = m_Markers
        End Get
        Set(ByVal Value As iwiBase_Marker())
            m_Markers = CType(Value, iwiFixed_Marker())
        End Set
    End Property


    Friend Overrides Function Marker_Add(ByRef arri As iwiBase_Marker) As Integer
        Dim i As Integer

        If m_Markers Is Nothing Then i = 0 Else i = m_Markers.Length
        ReDim Preserve m_Markers(i)
        If arri Is Nothing Then arri = New iwiFixed_Marker
        m_Markers(i) = CType(arri, iwiFixed_Marker)
        ' Returns the index where the marker was stored. That index holds only until
        ' CreateImportClass reorders the array.
        Marker_Add = i
    End Function

    Friend Overrides Sub Marker_Delete(ByRef arri As iwiBase_Marker)
        Dim index As Integer
        Dim i As Integer

        If m_Markers Is Nothing Then Exit Sub

        index = Array.IndexOf(m_Markers, arri)
        If index < 0 Or index >= m_Markers.Length Then Exit Sub

        For i = index To m_Markers.Length - 2
            m_Markers(i) = m_Markers(i + 1)
        Next i
        ReDim Preserve m_Markers(m_Markers.Length - 2)
    End Sub

    Friend Overrides Function CreateImportClass() As iwiBase_Import
        ' Each line is tested against the markers in this order, so a header or footer marker
        ' (numbered after the record marker) is read before the record on that line is appended.
        If m_Markers IsNot Nothing Then LoadModel_SortMarkers()
        Return New iwiBaseMrk_Import(Me, New iwiFixed_Feeder)
    End Function
    Friend Overrides Sub ShowDesignDialog(ByVal impwiz As ImportWizardSDK)
        Try
            Dim tform As New iwiFixed_frmDesign
            tform.ShowForm(impwiz)
        Catch excp As System.Exception
            g_MsgBx(excp.ToString, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub Class_Terminate_Renamed()

        ' Keeps going instead of raising when either array is Nothing.
        On Error Resume Next
        Dim i As Integer
        For i = 0 To m_Fields.Length - 1
            m_Fields(i) = Nothing
        Next
        For i = 0 To m_Markers.Length - 1
            m_Markers(i) = Nothing
        Next
    End Sub
    Public Sub New()
        MyBase.New()

        ''reset file/spec info
        Me.SetDefaults()
    End Sub
    Friend Sub SetDefaults()
        ''make sure we reset when a new spec is being loaded
        m_SourceFile = ""
        m_FirstCharOffset = 0
        m_LineLength = 0
        m_CodePage = ""
        m_NewLineDelim_FR = ""
        ' Cleared last, after the file settings are reset, so the spec starts out unchanged.
        Me.IsDirty = False
    End Sub
    ''' <summary>
    ''' Orders m_Markers by m_MarkerNo, highest first. It compares each slot with every later slot
    ''' and swaps when the later number is larger. Example: 1, 3, 2 becomes 3, 1, 2 after the first
    ''' pass and 3, 2, 1 after the second. It needs a non-Nothing array with no Nothing entries, and
    ''' markers with equal numbers may change their relative order.
    ''' </summary>
    Private Sub LoadModel_SortMarkers()
        Dim I As Integer
        Dim J As Integer
        Dim tmp As iwiFixed_Marker

        For I = 0 To m_Markers.Length - 2
            For J = I + 1 To m_Markers.Length - 1
                If m_Markers(I).m_MarkerNo < m_Markers(J).m_MarkerNo Then
                    tmp = m_Markers(I)
                    m_Markers(I) = m_Markers(J)
                    m_Markers(J) = tmp
                End If
            Next
        Next
    End Sub
End Class
