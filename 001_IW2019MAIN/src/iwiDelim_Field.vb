' Describes one input field of a delimited-text import spec. The spec is stored as XML and edited
' through a property bag. Three extra settings, the column number, marker number and line, sit
' beside the inherited field settings, and each is exposed both as an XML element and as a bag
' entry. DesignItem_Init registers the bag tags in six numbered groups, and PropertyBag_GetValue
' and PropertyBag_SetValue then answer only for the three input tags, by tag name.
Imports System.Xml.Serialization

<System.Runtime.InteropServices.ComVisible(False)> Public Class iwiDelim_Field
    Inherits iwiBase_Field

    ''' <summary>
    ''' Serialized as ColumnNumber, but reads and writes go through the inherited ColumnNumber
    ''' property rather than a field of this class.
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
        ' A failed lookup skips the assignment, so the caption comes back as Nothing instead of
        ' raising. IIf evaluates both branches, so every g_Text call runs each time. Example: Name
        ' Amount with RepeatEmpty set and UpdateKey clear gives the field label, " Amount  -----
        ' (", ConvType, ", " and the repeat label, then ")".
        On Error Resume Next
        DesignItem_TreeNodeCaption = basSWLang.g_Text("propNodeField") & " " & Name & "  -----  (" & ConvType & IIf(m_RepeatEmpty Or m_RepeatNoImport, ", " & basSWLang.g_Text("propNodeRepeat"), "") & IIf(m_UpdateKey, ", " & basSWLang.g_Text("propUpdateKey"), "") & ")"
    End Function

    Friend Overrides Function DesignItem_Init() As Boolean

        Dim tpRepeat As String
        Dim tpSplit As String
        Dim tpFloat As String
        Dim tpCatName As String
        Dim tpCatConv As String
        Dim tpCatField As String

        ' Runs before any tag is added. The numeric prefixes on the category labels that follow
        ' give the groups a fixed order, whatever the translated text is.
        PropertyBag_Specs_Init()

        tpCatName = "1. " & basSWLang.g_Text("propCat_MainField")
        tpCatConv = "1. " & basSWLang.g_Text("propCat_MainField")
        tpCatField = "1. " & basSWLang.g_Text("propCat_MainField")

        PropertyBag_AddTag("FieldName", tpCatName)
        PropertyBag_AddTag("ConvType", tpCatName)
        PropertyBag_AddTag("ConvMethod", tpCatName)
        PropertyBag_AddTag("DefaultValue", tpCatName)

        tpCatField = "2. " & basSWLang.g_Text(("propCat_Input"))
        PropertyBag_AddTag("ColumnNumber", tpCatField)
        PropertyBag_AddTag("MarkerNo", tpCatField)
        PropertyBag_AddTag("Line", tpCatField)

        tpCatField = "3. " & basSWLang.g_Text(("propCat_Output"))
        PropertyBag_AddTag("DataType", tpCatField)
        PropertyBag_AddTag("UpdateKey", tpCatField)
        PropertyBag_AddTag("Skip", tpCatField)

        tpRepeat = "4. " & basSWLang.g_Text(("propCat_Repeat"))
        PropertyBag_AddTag("RepeatEmpty", tpRepeat)
        PropertyBag_AddTag("RepeatNoImport", tpRepeat)

        tpSplit = "5. " & basSWLang.g_Text(("propCat_Split"))
        PropertyBag_AddTag("DelimFieldNo", tpSplit)
        PropertyBag_AddTag("Delimiter", tpSplit)
        PropertyBag_AddTag("DelimTextQual", tpSplit)

        tpFloat = "6. " & basSWLang.g_Text("propCat_Formula")
        PropertyBag_AddTag("FormulaName", tpFloat)
        PropertyBag_AddTag("Formula", tpFloat)
        PropertyBag_AddTag("FormulaEval", tpFloat)

    End Function

    Friend Overrides Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        ' Any other tag leaves e.Value as it arrived, because this override does not call the
        ' base.
        Select Case e.Property.Tag
            Case "ColumnNumber"
                e.Value = m_ColumnNumber
            Case "MarkerNo"
                e.Value = m_MarkerNo
            Case "Line"
                e.Value = m_Line
        End Select
    End Sub

    Friend Overrides Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        Select Case e.Property.Tag
            Case "ColumnNumber"
                ' CInt rounds fractions to the nearest even integer, so 2.5 becomes 2, and throws
                ' on text that is not numeric.
                m_ColumnNumber = CInt(e.Value)
            Case "MarkerNo"
                m_MarkerNo = CInt(e.Value)
            Case "Line"
                m_Line = CInt(e.Value)
        End Select
    End Sub

End Class
