' Holds one Excel column mapping for an import spec. It carries the inherited field settings plus
' a column number, marker number and line, and each of these is readable as an XML element and as
' a property-bag entry keyed by tag. DesignItem_Init registers the tags in six numbered groups,
' and the get and set handlers serve only the three input tags.
Imports System.Xml.Serialization

<System.Runtime.InteropServices.ComVisible(False)> Public Class iwiExcel_Field
    Inherits iwiBase_Field

    ''' <summary>
    ''' Goes through the inherited ColumnNumber property, not a backing field, both for XML and for
    ''' the bag handlers below.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("ColumnNumber")> Public Property ColumnNumber_io() As Integer
        Get
            ColumnNumber_io = ColumnNumber
        End Get
        Set(ByVal Value As Integer)
            ColumnNumber = Value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("MarkerNo")> Public Property MarkerNo() As Integer
        Get
            MarkerNo = m_MarkerNo
        End Get
        Set(ByVal Value As Integer)
            m_MarkerNo = Value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("Line")> Public Property Line() As Integer
        Get
            Line = m_Line
        End Get
        Set(ByVal Value As Integer)
            m_Line = Value
        End Set
    End Property

    Friend Overrides Function DesignItem_TreeNodeCaption() As String
        ' Errors are suppressed, so a failed text lookup leaves the caption as Nothing rather than
        ' throwing. IIf still calls g_Text for both the repeat label and the key label, whatever
        ' the flags are.
        On Error Resume Next
        DesignItem_TreeNodeCaption = basSWLang.g_Text("propNodeField") & " " & Name & "  -----  (" & ConvType & IIf(m_RepeatEmpty Or m_RepeatNoImport, ", " & basSWLang.g_Text("propNodeRepeat"), "") & IIf(m_UpdateKey, ", " & basSWLang.g_Text("propUpdateKey"), "") & ")"
    End Function

    Friend Overrides Function DesignItem_Init() As Boolean
        Dim tpCat As String

        PropertyBag_Specs_Init()

        tpCat = "1. " & basSWLang.g_Text("propCat_MainField")
        PropertyBag_AddTag("FieldName", tpCat)
        PropertyBag_AddTag("ConvType", tpCat)
        PropertyBag_AddTag("ConvMethod", tpCat)
        PropertyBag_AddTag("DefaultValue", tpCat)

        ' Only this group's three tags are answered by this class's get and set handlers.
        tpCat = "2. " & basSWLang.g_Text("propCat_Input")
        PropertyBag_AddTag("ColumnNumber", tpCat)
        PropertyBag_AddTag("MarkerNo", tpCat)
        PropertyBag_AddTag("Line", tpCat)

        tpCat = "3. " & basSWLang.g_Text("propCat_Output")
        PropertyBag_AddTag("DataType", tpCat)
        PropertyBag_AddTag("UpdateKey", tpCat)
        PropertyBag_AddTag("Skip", tpCat)

        tpCat = "4. " & basSWLang.g_Text("propCat_Repeat")
        PropertyBag_AddTag("RepeatEmpty", tpCat)
        PropertyBag_AddTag("RepeatNoImport", tpCat)

        tpCat = "5. " & basSWLang.g_Text("propCat_Split")
        PropertyBag_AddTag("DelimFieldNo", tpCat)
        PropertyBag_AddTag("Delimiter", tpCat)
        PropertyBag_AddTag("DelimTextQual", tpCat)

        tpCat = "6. " & basSWLang.g_Text("propCat_Formula")
        PropertyBag_AddTag("FormulaName", tpCat)
        PropertyBag_AddTag("Formula", tpCat)
        PropertyBag_AddTag("FormulaEval", tpCat)

    End Function

    Friend Overrides Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        ' A tag not matched here returns with e.Value unchanged.
        Select Case e.Property.Tag
            Case "ColumnNumber"
                e.Value = ColumnNumber
            Case "MarkerNo"
                e.Value = m_MarkerNo
            Case "Line"
                e.Value = m_Line
        End Select
    End Sub

    Friend Overrides Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        Select Case e.Property.Tag
            Case "ColumnNumber"
                ' CInt rounds halves to even, so 3.5 stores 4 and 2.5 stores 2. It throws on text
                ' that is not numeric.
                ColumnNumber = CInt(e.Value)
            Case "MarkerNo"
                m_MarkerNo = CInt(e.Value)
            Case "Line"
                m_Line = CInt(e.Value)
        End Select
    End Sub

End Class
