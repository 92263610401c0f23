Partial Friend Class iwiBaseMrk_Buf

    Friend m_iwi As iwiBase
    Private m_DiscardMarkers() As iwiBase_Marker
    Private GetNextLine As GetNextLineDelegate
	Private m_NumLines As Integer
	Private m_NumFields As Integer
	Private m_NumLinesMarginEnd As Integer
	
	Private m_Buf() As BufferItem
	Private m_BufLineCount As Integer
	Private m_BufLinenoLast As Integer
	Private m_NextReadLineNo As Integer = 0
	
	Private m_DiscardLines() As DiscardLinesType
	Private m_DiscardLineCount As Long
	Private m_DiscardLineIn As Integer
	Private m_DiscardLineInInit As Integer
	Private m_DiscardLineOut As Integer
	
	Private Structure DiscardLinesType
		Dim Buf() As Object
	End Structure
	
	Private Structure BufferItem
		Dim Data() As Object
		Dim LineNo As Integer
		Dim Design_Discarded As Boolean
	End Structure
	
	Friend Delegate Function GetNextLineDelegate(ByVal MaxFields As Integer) As Object()
	
	Friend Sub New(ByRef m_iwi As iwiBase)
		MyBase.New()
		Me.m_iwi = m_iwi
	End Sub
	
	Friend Sub BufOpen(ByVal GetNextLineFunction As GetNextLineDelegate, ByVal m_NumFields As Integer, ByVal m_NumLines As Integer, ByVal m_NumLinesMarginEnd As Integer)
		
		GetNextLine = GetNextLineFunction
		
		Me.m_NumLines = m_NumLines
		Me.m_NumFields = m_NumFields
		Me.m_NumLinesMarginEnd = m_NumLinesMarginEnd
		
		m_NextReadLineNo = 0
		m_BufLinenoLast = -1
		
		m_BufLineCount = m_NumLines + m_NumLinesMarginEnd
		ReDim m_Buf(m_BufLineCount - 1)
		
		DiscardMarker_Load()
		
		Dim I As Integer
		For I = 0 To m_BufLineCount - 1
			If Not BufLoadNextLine() Then
				Exit Sub
			End If
		Next 
	End Sub
	
	Friend Function ZZZ_GetField(ByVal lineno As Integer, ByVal fieldno As Integer, ByVal loadnewdata As Boolean) As Object
		If lineno < 0 Then
			Return Nothing
		ElseIf lineno < m_BufLinenoLast + 1 - m_BufLineCount Then 
			Return Nothing
		Else
			If loadnewdata Then
				While lineno > m_BufLinenoLast - m_NumLinesMarginEnd
					BufLoadNextLine()
				End While
			ElseIf lineno > m_BufLinenoLast Then 
				Return Nothing
			End If
			Return m_Buf(lineno Mod m_BufLineCount).Data(fieldno)
		End If
	End Function
	
	Friend Function GetField_LoadNewData(ByVal lineno As Integer, ByVal fieldno As Integer) As Object
		If lineno < 0 Then
			Return Nothing
		Else
			While lineno > m_BufLinenoLast - m_NumLinesMarginEnd
				BufLoadNextLine()
			End While
			
			Return m_Buf(lineno Mod m_BufLineCount).Data(fieldno)
		End If
	End Function
	
	Friend Function GetField(ByVal lineno As Integer, ByVal fieldno As Integer) As Object
		If lineno < 0 OrElse lineno > m_BufLinenoLast Then
			Return Nothing
		ElseIf fieldno < 0 OrElse fieldno > m_Buf(lineno Mod m_BufLineCount).Data.GetUpperBound(0) Then 
			Return Nothing
		Else
			Return m_Buf(lineno Mod m_BufLineCount).Data(fieldno)
		End If
	End Function
	
	Default Friend ReadOnly Property GetFileLineNo(ByVal lineno As Integer) As Integer
		Get
			Try
				GetFileLineNo = m_Buf(lineno Mod m_BufLineCount).LineNo
			Catch excpt As System.Exception
				GetFileLineNo = 0
			End Try
		End Get
	End Property
	
	Private Function BufLoadNextLine() As Boolean
		Dim lData() As Object
		
		Do 
			lData = GetNextLine(m_NumFields)
			ReDim Preserve lData(m_NumFields)
			m_NextReadLineNo += 1
			
			If Not lData(0) Is Nothing Then
				If m_NextReadLineNo <= m_iwi.m_SkipNumLines Then
					'* skip line
					GoTo continue_do
				End If
			End If
			
			If Not m_DiscardMarkers Is Nothing Then
				Dim markobj As iwiBase_Marker
				If m_DiscardLineCount = 1 Then
					For Each markobj In m_DiscardMarkers
						With markobj
							If .MatchString(CStr(lData(.m_ColumnNumber)), 0) Then
								'* skip line
								GoTo continue_do
							End If
						End With
					Next 
				Else
					'* M_DiscardLineOut is always up to date
					m_DiscardLineIn = (m_DiscardLineIn + 1) Mod m_DiscardLineCount
					m_DiscardLineOut = (m_DiscardLineOut + 1) Mod m_DiscardLineCount
					
					Dim found As Boolean = False
					'* add active line to M_DiscardLineIn
					m_DiscardLines(m_DiscardLineIn).Buf = lData
					
					For Each markobj In m_DiscardMarkers
						With markobj
							If .MatchString(m_DiscardLines(((m_DiscardLineOut - .m_Line + m_DiscardLineCount) Mod m_DiscardLineCount)).Buf(.m_ColumnNumber), 0) Then
								'* skip line
								GoTo continue_do
							End If
						End With
					Next 
					lData = m_DiscardLines(m_DiscardLineOut).Buf
				End If
			End If
			
			Exit Do
continue_do: 
		Loop 
		
		m_BufLinenoLast += 1
		With m_Buf(m_BufLinenoLast Mod m_BufLineCount)
            .Data = lData
            .LineNo = m_NextReadLineNo
		End With
		BufLoadNextLine = Not lData(0) Is Nothing
	End Function
	
	Friend Sub DiscardMarkers_Init()
		Dim mark As iwiBase_Marker
        Dim discardmarkercount As Integer = 0
		m_DiscardMarkers = Nothing
		If Not m_iwi.Markers Is Nothing Then
			For Each mark In m_iwi.Markers
				With mark
					If .m_Type = iwiBase_Marker.MarkerTypeEnum.Discard Then
						ReDim Preserve m_DiscardMarkers(discardmarkercount)
						m_DiscardMarkers(discardmarkercount) = mark
						discardmarkercount += 1
					End If
				End With
			Next 
		End If
		
		Dim LineOffsetMin As Integer = 0
		Dim LineOffsetMax As Integer = 0
		If Not m_DiscardMarkers Is Nothing Then
			For Each mark In m_DiscardMarkers
				With mark
					If LineOffsetMin > .m_Line Then
						LineOffsetMin = .m_Line
					End If
					If LineOffsetMax < .m_Line Then
						LineOffsetMax = .m_Line
					End If
				End With
			Next 
		End If
		
		m_DiscardLineCount = -LineOffsetMin + LineOffsetMax + 1
		ReDim m_DiscardLines(m_DiscardLineCount - 1)
		m_DiscardLineInInit = -LineOffsetMin
	End Sub
	
	Private Sub DiscardMarker_Load()
		Dim lData() As String
		
		If m_DiscardMarkers Is Nothing Then
			Exit Sub
		End If
		
		Dim I As Integer
		For I = 0 To m_DiscardLineCount - 1
			ReDim m_DiscardLines(I).Buf(m_NumFields)
		Next 
		
		m_DiscardLineOut = 0
		m_DiscardLineIn = m_DiscardLineInInit
		For I = m_DiscardLineOut To m_DiscardLineIn - 1
			m_DiscardLineIn = (m_DiscardLineIn + 1) Mod m_DiscardLineCount
			m_DiscardLineOut = (m_DiscardLineOut + 1) Mod m_DiscardLineCount
			
			lData = GetNextLine(m_NumFields)
			ReDim Preserve lData(m_NumFields)
			m_DiscardLines(m_DiscardLineIn).Buf = lData
		Next 
	End Sub
	
	Friend Sub Design_Discarded_Init()
		Dim I, aa, bb As Integer
		Dim mark As iwiBase_Marker
		'*
		If m_Buf Is Nothing Then Exit Sub
		'*
		For I = 0 To m_BufLineCount - 1
			m_Buf(I).Design_Discarded = (m_Buf(I).LineNo <= m_iwi.m_SkipNumLines)
		Next 
		'*
		If Not m_iwi.Markers Is Nothing Then
			For Each mark In m_iwi.Markers
				With mark
					If .m_Type = iwiBase_Marker.MarkerTypeEnum.Discard Then
						.MatchInit()
						'*
						If .m_Line < 0 Then
							aa = -.m_Line
							bb = m_BufLineCount - 1
						Else
							aa = 0
							bb = m_BufLineCount - 1 - .m_Line
						End If
						'*
						For I = aa To bb
							With m_Buf(I)
                                If Not .Data Is Nothing Then
                                    If mark.MatchString(CStr(.Data(mark.m_ColumnNumber)), 0) Then
                                        ' The line at the marker's offset from the match is the one discarded.
                                        m_Buf(I + mark.m_Line).Design_Discarded = True
                                    End If
                                End If
                            End With
						Next 
					End If
				End With
			Next 
		End If
        
    End Sub
    Friend ReadOnly Property Design_Discarded(ByVal lineno As Integer) As Boolean
        Get
            Try
                Design_Discarded = m_Buf(lineno Mod m_BufLineCount).Design_Discarded
            Catch excpt As System.Exception
                Design_Discarded = False
            End Try
        End Get
    End Property
    '*
    Friend Sub Design_BufOpen(ByVal GetNextLineFunction As GetNextLineDelegate, ByVal m_NumFields As Integer, ByVal m_NumLines As Integer, ByVal m_NumLinesMarginEnd As Integer)
        Dim I As Integer
        '*
        GetNextLine = GetNextLineFunction
        '*
        Me.m_NumLines = m_NumLines
        Me.m_NumFields = m_NumFields
        Me.m_NumLinesMarginEnd = m_NumLinesMarginEnd
        '*
        m_NextReadLineNo = 0
        m_BufLinenoLast = -1
        '*
        m_BufLineCount = m_NumLines + m_NumLinesMarginEnd
        ReDim m_Buf(m_BufLineCount - 1)
        '*
        For I = 0 To m_BufLineCount - 1
            If Not Design_BufLoadNextLine() Then
                Exit Sub
            End If
        Next
    End Sub
    Private Function Design_BufLoadNextLine() As Boolean
        '*
        Dim lData() As Object
        '*
        lData = GetNextLine(m_NumFields)
        ReDim Preserve lData(m_NumFields)
        '*
        m_NextReadLineNo += 1
        m_BufLinenoLast += 1
        '*
        With m_Buf(m_BufLinenoLast Mod m_BufLineCount)
            .Data = lData
            .LineNo = m_NextReadLineNo
        End With
        '*
        Design_BufLoadNextLine = (Not lData(0) Is Nothing)
    End Function
    Friend Function Design_GetFieldNames(ByVal lineno As Integer) As String()
        Dim lData As Object
        Dim Names() As String
        Dim I As Integer
        '*
        On Error Resume Next
        '*
        ReDim Names(m_NumFields - 1)
        '*
        For I = 0 To m_NumFields - 1
            lData = Nothing
            lData = m_Buf(lineno).Data(1 + I)
            If lData Is Nothing Then Exit For
            Names(I) = lData.ToString
        Next
        '*
        If I = 0 Then
            Names = Nothing
        Else
            ReDim Preserve Names(I - 1)
        End If
        '*
        Design_GetFieldNames = Names
    End Function
    Friend Function Design_GetFieldsArray(ByVal lineno As Integer) As Object()
        Dim I As Integer
        Dim lData() As Object
        Dim FieldsArray() As Object
        '*
        If lineno < 0 Then
            Exit Function
        ElseIf lineno < m_BufLinenoLast + 1 - m_BufLineCount Then
            '* line data is discarded for lineno
            Exit Function
        ElseIf lineno > m_BufLinenoLast + 0 Then
            '* line not loaded yet, don't load
            Exit Function
        End If
        '*
        ReDim FieldsArray(m_NumFields - 1)
        '*
        With m_Buf(lineno Mod m_BufLineCount)
            lData = .Data
            For I = 0 To m_NumFields - 1
                If lData(1 + I) Is Nothing Then
                    ReDim Preserve FieldsArray(I - 1)
                    Return FieldsArray
                End If
                FieldsArray(I) = lData(1 + I)
            Next
        End With
        '*
        Return FieldsArray
    End Function
End Class
