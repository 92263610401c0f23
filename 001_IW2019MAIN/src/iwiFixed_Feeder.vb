''' <summary>
''' Reads a fixed-width text or PDF report into a line buffer and cuts out each field by line and
''' column.
''' </summary>
Friend Class iwiFixed_Feeder : Inherits iwiBase_Feeder

	Friend m_iwFile As iwFile

	Private pdf_class As pdfClass

	' pdf_OpenFile -- helper function
	Private Function pdf_OpenFile(ByVal filename As String) As Boolean

		pdf_class = New pdfClass
		Return pdf_class.pdf_OpenFile(filename, DirectCast(m_iwi, iwiFixed).m_PdfCharSpacing, m_ErrorMessageDelegate)

	End Function	' pdf_OpenFile

	' pdf_CloseFile -- helper function
	Private Sub pdf_CloseFile()

		pdf_class = Nothing		' close file, kill object

	End Sub	' pdf_CloseFile

	' Init -- base override
	Friend Overrides Sub Init()
		With Me
			If m_iwi.Fields IsNot Nothing Then
				Dim fld As iwiFixed_Field		' array of fields
				For Each fld In m_iwi.Fields
					fld.i_Init(DirectCast(m_iwi, iwiFixed), m_ErrorMessageDelegate)
				Next fld
			End If
		End With

	End Sub	' Init

	' Designer_OpenFile -- base override
	Friend Overrides Function Designer_OpenFile(ByVal filename As String, ByVal numfields As Integer, ByVal numlines As Integer) As Boolean
		With Me
			Try
				m_Buf = Nothing			' clear buffer object
				If DirectCast(m_iwi, iwiFixed).m_PdfEnabled Then		' Adobe Acrobat file handling
					If Not pdf_OpenFile(filename) Then Return False			' open pdf file

					m_Buf = New iwiBaseMrk_Buf(m_iwi)
					m_Buf.Design_BufOpen(AddressOf pdf_class.pdf_LoadFieldOfNextLine, numfields, numlines, 0)

				Else		' normal text file handling
					' The designer open always passes False for Chinese characters.
					m_iwFile = iwFile.Open(filename, m_iwi.m_NewLineDelim_FR, m_iwi.m_CodePage, m_iwi.m_FirstCharOffset, m_iwi.m_LineLength, False)
					If m_iwFile Is Nothing Then Return False

					m_Buf = New iwiBaseMrk_Buf(m_iwi)
					m_Buf.Design_BufOpen(AddressOf LoadFieldOfNextLine, numfields, numlines, 0)
					' The file is closed right after Design_BufOpen, so the designer works only
					' with what that call loaded.
					m_iwFile.Close()
					m_iwFile = Nothing
				End If
				Return True
			Catch ex As Exception
				CloseFile()
				m_ErrorMessageDelegate(g_Text("warnFileOpen", filename) & " " & ex.Message)
				Return False
			End Try
		End With

	End Function	' Designer_OpenFile

	' OpenFile -- base override
	Friend Overrides Function OpenFile(ByVal filename As String) As Boolean
		With Me
			Try
				m_Buf = Nothing			' clear buffer object
				If DirectCast(m_iwi, iwiFixed).m_PdfEnabled Then		' Adobe Acrobat file handling
					If Not pdf_OpenFile(filename) Then Return False			' open pdf file

					m_Buf = New iwiBaseMrk_Buf(m_iwi)
					m_Buf.Design_BufOpen(AddressOf pdf_class.pdf_LoadFieldOfNextLine, _
					  m_iwi.ModelFieldNoMax, _
					  m_iwi.MostNegLineOffset + 10, _
					  m_iwi.MostNegLineOffset + 10 + 256)

				Else		' normal text file handling

					m_iwFile = iwFile.Open(filename, m_iwi.m_NewLineDelim_FR, m_iwi.m_CodePage, m_iwi.m_FirstCharOffset, m_iwi.m_LineLength, CType(m_iwi, iwiFixed).m_ChineseChars)
					If m_iwFile Is Nothing Then Return False

					m_Buf = New iwiBaseMrk_Buf(m_iwi)
					m_Buf.DiscardMarkers_Init()			' discard marker options (for performance)
					' Both buffer sizes follow MostNegLineOffset. For example, an offset of 3
					' gives 13 and 269.
					m_Buf.BufOpen(AddressOf LoadFieldOfNextLine, _
					  m_iwi.ModelFieldNoMax, _
					  m_iwi.MostNegLineOffset + 10, _
					  m_iwi.MostNegLineOffset + 10 + 256)
				End If
				Return True
			Catch ex As Exception
				m_ErrorMessageDelegate(g_Text("warnFileOpen", filename) & " " & ex.Message)
				Return False
			End Try
		End With

	End Function	' OpenFile

	' CloseFile -- base override
	Friend Overrides Sub CloseFile()
		With Me
			If m_iwFile IsNot Nothing Then m_iwFile.Close()
			m_iwFile = Nothing

			m_Buf = Nothing		' delete buffer object
			pdf_CloseFile()		' close PDF file, if open
		End With
	End Sub 'CloseFile

	' IsFileOpen -- base override
	Friend Overrides Function IsFileOpen() As Boolean
		With Me
			' The PDF path never sets m_iwFile, so the PDF object is checked as well.
			Return m_iwFile IsNot Nothing OrElse pdf_class IsNot Nothing
		End With
	End Function	' IsFileOpen

	' GetFieldData -- base override
	Friend Overrides Function GetFieldData(ByRef fld As iwiBase_Field, ByVal Line As Integer) As Object
		With Me
			Dim fx As iwiFixed_Field = DirectCast(fld, iwiFixed_Field)		' handy ref
			Dim retvar As String		' function return value
			If fx.m_ConvType <> iwiBase_Field.ConvTypeEnum.MultiLine Then		' {fixed field}
				' Mid is 1-based and returns a shorter or empty string when the line ends before
				' Start + Length.
				retvar = Mid(m_Buf.GetField(Line + fx.m_Line, 0), fx.m_Start, fx.m_Length)
			Else
				' MultiLine Fixed Fields
				Dim LCount As Integer = fx.i_MultiLineLines(m_Buf, Line + fx.m_Line) 'Number of lines to handle for this data
				Dim line_counter As Integer
				If fx.m_MultilineTrim Then		' trim fields
					If fx.m_MultilineClip Then		' clip width
						retvar = Trim(Mid(m_Buf.GetField(Line + fx.m_Line, 0), fx.m_Start, fx.m_Length))
						' With clipping, every line is cut to the same Start and Length columns.
						For line_counter = 1 To LCount - 1
							retvar = retvar & fx.i_MultiLineLineBreak & Trim(Mid(m_Buf.GetField(Line + fx.m_Line + line_counter, 0), fx.m_Start, fx.m_Length))
						Next
					Else		' no width clip
						If LCount = 1 Then
							retvar = Trim(Mid(m_Buf.GetField(Line + fx.m_Line, 0), fx.m_Start, fx.m_Length))
						Else
							' Without clipping, the first line runs from Start to its end and the
							' middle lines are taken whole.
							retvar = Trim(Mid(m_Buf.GetField(Line + fx.m_Line, 0), fx.m_Start))
							For line_counter = 1 To LCount - 2
								retvar = retvar & fx.i_MultiLineLineBreak & Trim(m_Buf.GetField(Line + fx.m_Line + line_counter, 0))
							Next
							' The last line is cut at the field's right edge, Start + Length - 1.
							' For example, Start 5 and Length 10 keep the first 14 characters.
							retvar = retvar & fx.i_MultiLineLineBreak & Trim(Left(m_Buf.GetField(Line + fx.m_Line + LCount - 1, 0), fx.m_Start + fx.m_Length - 1))
						End If
					End If
				Else		' no trim
					If fx.m_MultilineClip Then		' clip width
						' Pads with Length spaces, so a line that ends inside the field still
						' gives a full-width value. For example, "ABCDEF" with Start 5 and Length
						' 4 gives "EF  ".
						retvar = Mid(m_Buf.GetField(Line + fx.m_Line, 0) & Space(fx.m_Length), fx.m_Start, fx.m_Length)
						For line_counter = 1 To LCount - 1
							retvar = retvar & fx.i_MultiLineLineBreak & Mid(m_Buf.GetField(Line + fx.m_Line + line_counter, 0) & Space(fx.m_Length), fx.m_Start, fx.m_Length)
						Next
					Else		' no width clip
						If LCount = 1 Then
							retvar = Mid(m_Buf.GetField(Line + fx.m_Line, 0), fx.m_Start, fx.m_Length)
						Else
							retvar = Mid(m_Buf.GetField(Line + fx.m_Line, 0), fx.m_Start)
							For line_counter = 1 To LCount - 2
								retvar = retvar & fx.i_MultiLineLineBreak & m_Buf.GetField(Line + fx.m_Line + line_counter, 0)
							Next
							retvar = retvar & fx.i_MultiLineLineBreak & Left(m_Buf.GetField(Line + fx.m_Line + LCount - 1, 0), fx.m_Start + fx.m_Length - 1)
						End If
					End If
				End If
			End If

			fx = Nothing

			If DirectCast(m_iwi, iwiFixed).m_ChineseChars AndAlso (retvar IsNot Nothing) Then	'''6/13/14
				' Only applies when m_ChineseChars is set. &H200B is the Unicode zero-width space.
				retvar = retvar.Replace(ChrW(&H200B), "")	' Chinese Unicode character is returned as
															' the first character in a fixed text field.
															' For text clip, Chinese Unicode code point
															' is indicated in f.m_start with &H200B but
															' is not returned in the assembled field.
															' 4/16/13 return with &H200B removed
			End If	' 5/10/13 .... 4/16/13 end

			Return retvar
		End With
	End Function	' GetFieldData

	' Designer_FieldNames -- base override
	Friend Overrides Function Designer_FieldNames() As String()
		With Me
			Return Nothing

		End With
	End Function	' Designer_FieldNames

	' ProgressPercent -- base override
	Friend Overrides Function ProgressPercent() As Single
		With Me

			' return result
			If m_iwFile Is Nothing OrElse m_iwFile.Length = 0 Then Return 0
			' For example, Position 2500 of Length 10000 gives 25.
			Return 100 * m_iwFile.Position / m_iwFile.Length

		End With
	End Function	' ProgressPercent

	' LoadFieldOfNextLine --
	'	Returns Object() -- the line of fixed-length fields. The number of fields to load must be
	'	passed in the "MaxFields" argument.
	Private Function LoadFieldOfNextLine(ByVal MaxFields As Integer) As Object()			' Load Fixed Line
		With Me
			' Reads one whole line into a one-element array, whatever MaxFields is. That is why
			' every caller reads column 0 of the buffer and slices it by position.
			Dim fLine() As String = {m_iwFile.ReadLine}		' load next line into Object()
			Return fLine																	' return the loaded Object
		End With

	End Function	' LoadFieldOfNextLine

End Class
