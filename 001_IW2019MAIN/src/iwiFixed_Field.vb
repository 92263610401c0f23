' Describes one field of a fixed-position import: where its text sits (marker, line, start,
' length), how it appears in the designer's property grid, and, for MultiLine conversions, how far
' its value runs. The designer reads and writes settings through PropertyBag_GetValue and
' PropertyBag_SetValue. PropertyBag_Refresh hides the multiline options unless the conversion type
' is MultiLine. Before import, i_Init must run: it stores the error sink and turns the multiline
' end text into a mode and a marker list. i_MultiLineLines then uses that state to count the lines
' a multiline value covers.
Imports System.Runtime.InteropServices

<ComVisible(False)> _
Public Class iwiFixed_Field
    Inherits iwiBase_Field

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

    ''' <summary>
    ''' Start never goes below 1: assigning 0 or -5 stores 1.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Start")> _
    Public Property Start As Integer
        Get
            Return m_Start
        End Get
        Set(value As Integer)
            If value < 1 Then
                m_Start = 1
            Else
                m_Start = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Negative lengths are stored as 0, so Length is never negative, though 0 itself is allowed.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Length")> _
    Public Property Length As Integer
        Get
            Return m_Length
        End Get
        Set(value As Integer)
            If value < 0 Then
                m_Length = 0
            Else
                m_Length = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing fields for Start and Length. Both default to 1. Code inside the assembly can write
    ''' them directly, which bypasses the clamping in the property setters.
    ''' </summary>
    Friend m_Start As Integer = 1
    Friend m_Length As Integer = 1

    ' Multiline Property.
    <System.Xml.Serialization.XmlElement("MultiLineEnd")> Public m_MultiLineEnd_FR As String = ""
    <System.Xml.Serialization.XmlElement("MultilineTrim")> Public m_MultilineTrim As Boolean = True
    <System.Xml.Serialization.XmlElement("MultilineClip")> Public m_MultilineClip As Boolean = True
    <System.Xml.Serialization.XmlElement("MultilineLineBreak")> Public m_MultilineLineBreak_FR As String = ""

    ''' <summary>
    ''' Mode set by i_Init for MultiLine fields: 0 ends the value at a blank line, and 1 ends it at
    ''' a line matched by one of i_MultiLineMarkers.
    ''' </summary>
    Friend i_MultiLineType As Integer

    ' For MULTILINETYPE_MARKER        
    Friend i_MultiLineMarkers() As iwiFixed_Marker
    ''' <summary>
    ''' Number of used entries in i_MultiLineMarkers; the array grows by one slot for each marker
    ''' added.
    ''' </summary>
    Friend i_MultiLineMarkerCount As Integer
    ''' <summary>
    ''' Line separator chosen by i_Init: CR LF when the setting is empty, otherwise the setting
    ''' passed through basTools.unfriendly_Delim.
    ''' </summary>
    Friend i_MultiLineLineBreak As String

    ''' <summary>
    ''' Starts at iwiBase_Feeder.ErrorMessageSink so warnings have a target before i_Init supplies
    ''' the caller's own delegate.
    ''' </summary>
    Friend m_ErrorMessageDelegate As iwiBase_Feeder.iwiFeeder_ErrorMessageDelegate = AddressOf iwiBase_Feeder.ErrorMessageSink

    Friend Overrides Function DesignItem_TreeNodeCaption() As String
        ' The caption adds the Repeat text when either repeat option is set and the update-key
        ' text when the field is a key. Any error while building it is ignored through On Error
        ' Resume Next.
        On Error Resume Next
        Return basSWLang.g_Text("propNodeField") & " " & Name & "  -----  (" & ConvType _
             & IIf(m_RepeatEmpty Or m_RepeatNoImport, ", " & basSWLang.g_Text("propNodeRepeat"), "") _
             & IIf(m_UpdateKey, ", " & basSWLang.g_Text("propUpdateKey"), "") _
             & ")"
    End Function
    Friend Overrides Function DesignItem_Init() As Boolean
        ' The number in front of each category name gives the grid groups a fixed order: main
        ' field, input, output, repeat, split, formula.
        Dim CatStr As String = "1. " & basSWLang.g_Text("propCat_MainField")
        Dim pspecname As PropertySpec
        PropertyBag_Specs_Init()
        PropertyBag_AddTag("FieldName", CatStr)
        PropertyBag_AddTag("ConvType", CatStr)
        PropertyBag_AddTag("ConvMethod", CatStr)

        pspecname = New PropertySpec("MultilineEnd", basSWLang.g_Text("propMultilineEnd"), GetType(String), CatStr, basSWLang.g_Text("propMultilineEndHelp"), "")
        ' The end setting is a combo with three suggestions. i_Init treats "Blank Line" and text
        ' starting with "Marker" specially and treats anything else as any marker.
        Me.PropertyBag.Properties.Add(pspecname.Combo_Setup("Any Marker", "Marker <n>,<m>,...", "Blank Line"))

        Me.PropertyBag.Properties.Add(New PropertySpec("MultilineClip", basSWLang.g_Text("propMultilineClip"), GetType(Boolean), CatStr, basSWLang.g_Text("propMultilineClipHelp"), True))
        Me.PropertyBag.Properties.Add(New PropertySpec("MultilineTrim", basSWLang.g_Text("propMultilineTrim"), GetType(Boolean), CatStr, basSWLang.g_Text("propMultilineTrimHelp"), True))

        pspecname = New PropertySpec("MultilineLineBreak", basSWLang.g_Text("propMultilineLineBreak"), GetType(String), CatStr, basSWLang.g_Text("propMultilineLineBreakHelp"), True)
        ' These are suggested line-break tokens. i_Init turns an empty value into CR LF and passes
        ' any other value through basTools.unfriendly_Delim.
        Me.PropertyBag.Properties.Add(pspecname.Combo_Setup("", "{space}", "{none}", "{10}{13}", "{10}", "{13}", "Or enter own..."))

        PropertyBag_AddTag("DefaultValue", CatStr)

        CatStr = "2. " & basSWLang.g_Text("propCat_Input")
        PropertyBag_AddTag("MarkerNo", CatStr)
        PropertyBag_AddTag("Line", CatStr)
        PropertyBag_AddTag("Start", CatStr)
        PropertyBag_AddTag("Length", CatStr)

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
        PropertyBag_Refresh()
    End Function

    Friend Overrides Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        Select Case e.Property.Tag
            Case "MultilineEnd"
                e.Value = m_MultiLineEnd_FR
            Case "MarkerNo"
                e.Value = m_MarkerNo
            Case "Line"
                e.Value = m_Line
            Case "Start"
                e.Value = Start
            Case "Length"
                e.Value = Length
            Case "MultilineClip"
                e.Value = m_MultilineClip
            Case "MultilineTrim"
                e.Value = m_MultilineTrim
            Case "MultilineLineBreak"
                e.Value = m_MultilineLineBreak_FR
        End Select
    End Sub
    Friend Overrides Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        Select Case e.Property.Tag
            Case "MultilineEnd" : m_MultiLineEnd_FR = CStr(e.Value)
            Case "MarkerNo" : m_MarkerNo = CInt(e.Value)
            Case "Line" : m_Line = CInt(e.Value)
            Case "Start" : Start = CInt(e.Value)
            Case "Length" : Length = CInt(e.Value)
            Case "ConvType"
                ' Choosing MultiLine resets every multiline option to its default ("Any Marker",
                ' clip and trim on, empty line break) and sets the output data type to Memo,
                ' overwriting earlier choices.
                If m_ConvType = ConvTypeEnum.MultiLine Then
                    m_MultiLineEnd_FR = "Any Marker"
                    m_MultilineClip = True
                    m_MultilineTrim = True
                    m_MultilineLineBreak_FR = ""
                    m_DataType = "Memo"
                End If
            Case "MultilineClip" : m_MultilineClip = CBool(e.Value)
            Case "MultilineTrim" : m_MultilineTrim = CBool(e.Value)
            Case "MultilineLineBreak" : m_MultilineLineBreak_FR = CStr(e.Value)
        End Select
    End Sub
    Friend Overrides Sub PropertyBag_Refresh()
        MyBase.PropertyBag_Refresh()

        ' The multiline options are shown only while the conversion type is MultiLine, and they
        ' keep their values while hidden.
        m_PropertyBag("MultilineEnd").Browsable = m_ConvType = ConvTypeEnum.MultiLine
        m_PropertyBag("MultilineClip").Browsable = m_ConvType = ConvTypeEnum.MultiLine
        m_PropertyBag("MultilineTrim").Browsable = m_ConvType = ConvTypeEnum.MultiLine
        m_PropertyBag("MultilineLineBreak").Browsable = m_ConvType = ConvTypeEnum.MultiLine
    End Sub

    Friend Sub i_Init(ByRef iwm As iwiFixed, ByRef ErrorMessageDelegate As iwiBase_Feeder.iwiFeeder_ErrorMessageDelegate)
        Dim i As Integer
        Dim BitOfMarker As String

        ' The delegate is stored before the early exit, so every field gets the caller's sink, not
        ' just MultiLine ones.
        m_ErrorMessageDelegate = ErrorMessageDelegate

        ' Non-multiline fields skip the parsing below, so their marker list and line break stay
        ' unset.
        If m_ConvType <> ConvTypeEnum.MultiLine Then Exit Sub

        ' The end setting is compared after trimming and upper-casing, so " blank line " and
        ' "Blank Line" both select mode 0.
        BitOfMarker = UCase(Trim(m_MultiLineEnd_FR))
        If BitOfMarker = "BLANK LINE" Then
            i_MultiLineType = 0

        ElseIf Left(BitOfMarker, 6) = "MARKER" Then
            i_MultiLineType = 1
            i_MultiLineMarkerCount = 0
            ' This drops the six letters of MARKER: "MARKER 2,5" leaves "2,5", which the loop
            ' splits into "2" and then "5".
            BitOfMarker = Trim(Mid(BitOfMarker, 7))
            Do
                Dim commapos As Integer = InStr(BitOfMarker, ",")
                Dim MarkerNoStr As String
                If commapos > 0 Then
                    MarkerNoStr = Left(BitOfMarker, commapos - 1)
                    BitOfMarker = Mid(BitOfMarker, commapos + 1)
                Else
                    MarkerNoStr = BitOfMarker
                    BitOfMarker = ""
                End If
                ' Val reads the leading number of each piece. An empty or non-numeric piece gives
                ' 0 and draws the warning below, so "Marker 2,,5" warns once for the empty entry.
                If Val(MarkerNoStr) <> 0 Then

                    ' Find this marker...
                    Dim fnd As Boolean = False
                    ' Every marker with this number is examined. A match that is a discard marker
                    ' counts as found (no warning) but is not added to the end list.
                    For i = 0 To iwm.m_Markers.Length - 1
                        If iwm.m_Markers(i).m_MarkerNo = Val(MarkerNoStr) Then
                            fnd = True
                            ' if NOT a discard marker...
                            If iwm.m_Markers(i).m_Type <> iwiBase_Marker.MarkerTypeEnum.Discard Then
                                ReDim Preserve i_MultiLineMarkers(i_MultiLineMarkerCount)
                                i_MultiLineMarkers(i_MultiLineMarkerCount) = iwm.m_Markers(i)
                                i_MultiLineMarkerCount = i_MultiLineMarkerCount + 1
                            End If
                        End If
                    Next
                    ' A number that matches no marker is reported through the error delegate and
                    ' otherwise ignored.
                    If Not fnd Then
                        m_ErrorMessageDelegate.Invoke(basSWLang.g_Text("warnMultilineMarker", Name, MarkerNoStr, m_MultiLineEnd_FR))
                    End If
                Else
                    m_ErrorMessageDelegate.Invoke(basSWLang.g_Text("warnMultilineMarker", Name, MarkerNoStr, m_MultiLineEnd_FR))
                End If
            Loop While Len(BitOfMarker) > 0


        Else
            ' Any marker type..
            i_MultiLineType = 1
            ' Any other text, including "Any Marker" or an empty setting, ends the value at any
            ' non-discard marker. With no such markers the count stays 0.
            i_MultiLineMarkerCount = 0
            For i = 0 To iwm.m_Markers.Length - 1
                ' if NOT a discard marker...
                If iwm.m_Markers(i).m_Type <> iwiBase_Marker.MarkerTypeEnum.Discard Then
                    ReDim Preserve i_MultiLineMarkers(i_MultiLineMarkerCount)
                    i_MultiLineMarkers(i_MultiLineMarkerCount) = iwm.m_Markers(i)
                    i_MultiLineMarkerCount = i_MultiLineMarkerCount + 1
                End If
            Next
        End If

        If m_MultilineLineBreak_FR = "" Then
            i_MultiLineLineBreak = Chr(13) & Chr(10)
        Else
            i_MultiLineLineBreak = basTools.unfriendly_Delim(m_MultilineLineBreak_FR)
        End If

    End Sub

    Friend Function i_MultiLineLines(ByRef buf As iwiBaseMrk_Buf, ByRef Line As Integer) As Integer
        Dim Offset As Integer
        Dim i As Integer
        Select Case i_MultiLineType
            Case 0
                Offset = 0
                Do While True
                    Offset = Offset + 1
                    ' The scan also stops when the buffer has no line at this offset, so a block
                    ' running to the end of the data ends there.
                    If (Offset >= 256) Or (Len(Trim(CStr(buf.GetField(Line + Offset, 0)))) = 0) Or (buf.GetField(Line + Offset, 0) Is Nothing) Then
                        Exit Do
                    End If
                Loop
            Case 1
                Offset = 0
                ' With no end markers the loop is skipped and 0 is returned.
                If i_MultiLineMarkerCount > 0 Then
                    Do While True
                        Offset = Offset + 1
                        If (Offset >= 256) Or (buf.GetField(Line + Offset, 0) Is Nothing) Then
                            Exit Do
                        End If
                        For i = 0 To i_MultiLineMarkerCount - 1
                            ' Exit For leaves i below i_MultiLineMarkerCount. Running through all
                            ' markers without a match leaves i equal to the count, and the test
                            ' below relies on that.
                            If i_MultiLineMarkers(i).Match(buf, Line + Offset) Then Exit For
                        Next
                        If i <> i_MultiLineMarkerCount Then
                            Exit Do
                        End If
                    Loop
                End If
        End Select
        ' Reaching 256 means no end was found within the limit. The field name and the limit are
        ' reported, and 256 is returned.
        If (Offset >= 256) Then
            m_ErrorMessageDelegate.Invoke(basSWLang.g_Text("warnMulitlineTrunc", Name, 256))
        End If
        Return Offset
    End Function

End Class
