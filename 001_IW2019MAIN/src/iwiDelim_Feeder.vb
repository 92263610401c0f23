' Reads a delimited text file through iwFile and serves its fields, line by line, to the
' iwiBaseMrk_Buf line buffer. Init must run before any open call, because the open methods and the
' parser read their settings from m_iwiDelim. The buffer pulls each line through
' LoadFieldOfNextLine, which hands m_iwFile.ReadLine to the shared parser ConvertDelimited2. The
' parser splits on the delimiter, honours the text qualifier and lets a quoted field span several
' physical lines. In design mode the file is closed once the buffer has been loaded; otherwise it
' stays open until CloseFile.
Option Strict Off
Option Explicit On

Partial Friend Class iwiDelim_Feeder
	Inherits iwiBase_Feeder
	
	''' <summary>
	''' Kept open across buffer refills outside design mode; IsFileOpen and ProgressPercent both
	''' read it.
	''' </summary>
	Friend m_iwFile As iwFile
	Private m_iwiDelim As iwiDelim
	Private m_delim As String ' Multi-Byte Char Delimiter
	Private m_textqual As String ' Multi-Byte Char Text Qualifier (typically "" = none, or " = quote")
	
	''' <summary>
	''' Caches the delimiter and qualifier strings, which LoadFieldOfNextLine passes on every line
	''' read.
	''' </summary>
	Friend Overrides Sub Init()
		m_iwiDelim = CType(m_iwi, iwiDelim)
		m_delim = m_iwiDelim.Delimiter
		m_textqual = m_iwiDelim.TextQualifier
	End Sub
	
	Friend Overrides Function Designer_FieldNames() As String()
		' m_FieldNameLine is 1-based, with 0 meaning there is no header line; the buffer call
		' takes a 0-based index.
		If m_iwi.m_FieldNameLine > 0 Then
            Dim fld() As String = m_Buf.Design_GetFieldNames(m_iwi.m_FieldNameLine - 1)
            If fld Is Nothing Then Return Nothing
			For i As Integer = 0 To fld.Length - 1
                fld(i) = m_iwi.FieldNameCaseConvert(fld(i))
				fld(i) = m_iwi.FieldNameCharsConvert(fld(i))
                ' A name left empty after both conversions gets its 1-based position, so an empty
                ' third column becomes "Field3".
                If fld(i) = "" Then fld(i) = "Field" & CStr(i + 1)
            Next i
            Return fld
		Else
            Return Nothing
		End If
	End Function
	
	Friend Overrides Function Designer_OpenFile(ByVal filename As String, ByVal numfields As Integer, ByVal numlines As Integer) As Boolean
		Return OpenFile_Local(True, filename, numfields, numlines, 0)
	End Function
	Friend Overrides Function OpenFile(ByVal filename As String) As Boolean
		' The buffer window and its end margin are both sized as m_iwi.MostNegLineOffset + 10
		' lines, and the field count comes from ModelFieldNoMax.
		Return OpenFile_Local(False, filename, m_iwi.ModelFieldNoMax, m_iwi.MostNegLineOffset + 10, m_iwi.MostNegLineOffset + 10)
	End Function
	Private Function OpenFile_Local(ByVal designmode As Boolean, ByVal filename As String, ByVal NumFields As Integer, _
                                        ByVal NumLines As Integer, ByVal NumLinesMarginEnd As Integer) As Boolean
		Try
			' The old buffer is dropped first, so after a failed open GetFieldData has no buffer
			' to read from.
			m_Buf = Nothing
            m_iwFile = iwFile.Open(filename, m_iwiDelim.m_NewLineDelim_FR, m_iwiDelim.m_CodePage, m_iwiDelim.m_FirstCharOffset, m_iwiDelim.m_LineLength, False)
            If m_iwFile Is Nothing Then Return False
			If designmode Then
				m_Buf = New iwiBaseMrk_Buf(m_iwi)
				m_Buf.DiscardMarkers_Init()
                m_Buf.Design_BufOpen(New iwiBaseMrk_Buf.GetNextLineDelegate(AddressOf LoadFieldOfNextLine), NumFields, NumLines, NumLinesMarginEnd)
				m_iwFile.Close()
			Else
				m_Buf = New iwiBaseMrk_Buf(m_iwi)
				m_Buf.DiscardMarkers_Init()
                m_Buf.BufOpen(New iwiBaseMrk_Buf.GetNextLineDelegate(AddressOf LoadFieldOfNextLine), NumFields, NumLines, NumLinesMarginEnd)
			End If
            Return True
        Catch ex As Exception
            m_ErrorMessageDelegate.Invoke(g_Text("warnFileOpen", filename) & " " & ex.Message)
			Return False
		End Try
	End Function
	
	Friend Overrides Function IsFileOpen() As Boolean
        Return Not m_iwFile Is Nothing
	End Function
	
	Friend Overrides Sub CloseFile()
        If Not m_iwFile Is Nothing Then m_iwFile.Close()
		m_iwFile = Nothing
		m_Buf = Nothing
	End Sub
	
	Friend Overrides Function GetFieldData(ByRef fld As iwiBase_Field, ByVal Line As Integer) As Object
		' A field's m_Line is an offset added to the current line, so one record can pull values
		' from neighbouring buffered lines.
		Return m_Buf.GetField(Line + fld.m_Line, fld.m_ColumnNumber)
	End Function
	
	Friend Overrides Function ProgressPercent() As Single
		If m_iwFile Is Nothing Then Return 0
		Return 100 * m_iwFile.Position / m_iwFile.Length
	End Function
	
	Private Function LoadFieldOfNextLine(ByVal MaxFields As Integer) As Object()
        Dim fl() As String = Nothing
        Dim cfd As ConvertDelimited_ReadLineDelegate = AddressOf m_iwFile.ReadLine
        ' Returns Nothing at end of file; otherwise index 0 holds the raw source text and fields
        ' start at index 1.
        If Not ConvertDelimited2(cfd, m_delim, m_textqual, fl, MaxFields) Then Return Nothing
        Return fl
	End Function
	
	Friend Sub Designer_GuessDelim(ByVal filename As String, ByRef delim As String, ByRef textqual As String)
		Dim iwf As iwFile = iwFile.Open(filename, m_iwiDelim.m_NewLineDelim_FR, m_iwiDelim.m_CodePage, m_iwiDelim.m_FirstCharOffset, m_iwiDelim.m_LineLength, False)
		If iwf Is Nothing Then Return
		
		' Only the first three lines are sampled; a missing line reads as Nothing, which CountChar
		' treats as zero occurrences.
		Dim line(2) As String
		Try
			For i As Integer = 0 To 2
				line(i) = iwf.ReadLine
			Next i
		Finally
			iwf.Close()
		End Try
		Dim DelimiterCandidates() As String = New String() {"{TAB}", "{COMMA}", "{SPACE}", ";", ":"}
        ' The first candidate, in array order, that occurs at least once and equally often in all
        ' three lines wins; if none qualifies, delim is left unchanged and textqual is never
        ' touched.
        For i As Integer = 0 To DelimiterCandidates.Length - 1
            Dim c As Char = basTools.unfriendly_Delim(DelimiterCandidates(i))
            If CountChar(line(0), c) > 0 Then
                If CountChar(line(0), c) = CountChar(line(1), c) Then
                    If CountChar(line(1), c) = CountChar(line(2), c) Then
                        delim = DelimiterCandidates(i)
                        Exit For
                    End If
                End If
            End If
        Next i
	End Sub
	
	Private Function CountChar(ByVal s As String, ByVal c As Char) As Integer
		Dim count, i As Integer
		count = 0
        If s Is Nothing Then Return count
        i = -1
        Do
            ' Each search starts just past the previous hit, so overlapping matches are impossible
            ' and the loop ends at the first miss.
            i = s.IndexOf(c, i + 1)
            If i >= 0 Then
                count = count + 1
            Else
                Return count
            End If
        Loop
    End Function

#Region "ConvertDelimited2"
    Friend Delegate Function ConvertDelimited_ReadLineDelegate() As String

    Friend Shared Function ConvertDelimited2(ByRef ReadLineDelegate As ConvertDelimited_ReadLineDelegate, _
                                      ByRef DelDelim As String, ByRef DelTextQual As String, _
                                      ByRef fld() As String, ByVal fieldcountmax As Integer) As Boolean
        ' Fields are stored from index 1; index 0 collects the raw text, joined with vbCrLf when a
        ' quoted field spans several lines.
        Dim fieldcount As Integer = 1
        ReDim fld(fieldcountmax)
        Dim pBuffer As String
        Dim nStart As Integer, lngAnfTextQual As Integer
        Dim lngDelimLen As Integer = Len(DelDelim)
        If lngDelimLen = 0 Then Return False

        pBuffer = ReadLineDelegate()
        If pBuffer Is Nothing Then Return False
        fld(0) = pBuffer
        nStart = 1

        Do
            ' A field is quoted only if its very first character is the qualifier; a qualifier
            ' later in the field is kept as plain text.
            If Len(DelTextQual) > 0 And Mid(pBuffer, nStart, 1) = DelTextQual Then
                nStart = nStart + 1
                lngAnfTextQual = nStart
                Do
                    lngAnfTextQual = InStr(lngAnfTextQual, pBuffer, DelTextQual)
                    If lngAnfTextQual > 0 Then
                        ' A doubled qualifier is an escaped one: the text up to and including the
                        ' first qualifier is kept and the second is skipped. Tracing the line
                        ' `"a""b",c` with qualifier `"` and delimiter `,` gives `a"`, then `b`, so
                        ' field 1 is `a"b`, and field 2 is `c`.
                        If Mid(pBuffer, lngAnfTextQual + 1, 1) = DelTextQual Then
                            fld(fieldcount) = fld(fieldcount) & Mid(pBuffer, nStart, lngAnfTextQual - nStart + 1)
                            nStart = lngAnfTextQual + 2
                            lngAnfTextQual = nStart
                        Else
                            fld(fieldcount) = fld(fieldcount) & Mid(pBuffer, nStart, lngAnfTextQual - nStart)
                            ' Any text between the closing qualifier and the next delimiter is
                            ' discarded; with no delimiter left, nStart = 0 ends the record.
                            lngAnfTextQual = InStr(lngAnfTextQual, pBuffer, DelDelim)
                            If lngAnfTextQual > 0 Then
                                nStart = lngAnfTextQual + lngDelimLen
                                lngAnfTextQual = 0
                            Else
                                nStart = 0
                            End If
                        End If
                    Else
                        ' No closing qualifier on this line, so the rest of the line is appended
                        ' and the field continues on the following lines.
                        fld(fieldcount) = fld(fieldcount) & Mid(pBuffer, nStart)
                        Dim bTextEnd As Boolean = False
                        Do
                            pBuffer = ReadLineDelegate()
                            If pBuffer Is Nothing Then
                                ' End of file inside an open quote still returns True, with the
                                ' fields read so far.
                                ReDim Preserve fld(fieldcount)
                                Return True
                            End If
                            fld(0) = fld(0) & vbCrLf & pBuffer
                            lngAnfTextQual = 0
                            Do
                                lngAnfTextQual = InStr(lngAnfTextQual + 1, pBuffer, DelTextQual)
                                If lngAnfTextQual = 0 Then
                                    fld(fieldcount) = fld(fieldcount) & vbCrLf & pBuffer
                                    Exit Do
                                ElseIf Mid(pBuffer, lngAnfTextQual + 1, 1) = DelTextQual Then
                                    ' Removing one of the two qualifiers shifts the text left, so
                                    ' the next search at lngAnfTextQual + 1 starts past the
                                    ' qualifier that was kept.
                                    pBuffer = Left(pBuffer, lngAnfTextQual) & Mid(pBuffer, lngAnfTextQual + 2)
                                Else
                                    fld(fieldcount) = fld(fieldcount) & vbCrLf & Left(pBuffer, lngAnfTextQual - 1)
                                    lngAnfTextQual = InStr(lngAnfTextQual, pBuffer, DelDelim)
                                    If lngAnfTextQual > 0 Then
                                        nStart = lngAnfTextQual + lngDelimLen
                                        lngAnfTextQual = 0
                                    Else
                                        nStart = 0
                                    End If
                                    bTextEnd = True
                                    Exit Do
                                End If
                            Loop Until bTextEnd
                        Loop Until bTextEnd
                    End If
                Loop Until lngAnfTextQual = 0
            Else
                lngAnfTextQual = InStr(nStart, pBuffer, DelDelim)
                If lngAnfTextQual > 0 Then
                    fld(fieldcount) = Mid(pBuffer, nStart, lngAnfTextQual - nStart)
                    nStart = lngAnfTextQual + lngDelimLen
                Else
                    fld(fieldcount) = Mid(pBuffer, nStart)
                    nStart = 0
                End If
            End If
            ' Once fieldcountmax fields are filled, the rest of the line is ignored.
            If fieldcount >= fieldcountmax Then Exit Do
            If nStart <> 0 Then fieldcount = fieldcount + 1
        Loop Until nStart = 0
        If fieldcount > 0 Then
            ' The array is trimmed from fieldcountmax + 1 slots down to the fields actually read,
            ' plus slot 0.
            ReDim Preserve fld(fieldcount)
        Else 'fieldcount = 0
            ReDim fld(0)
        End If
        Return True
    End Function
#End Region


End Class
