Imports System.IO
Imports System.Text

''' <summary>
''' A text source read line by line for the delimited and fixed-width inputs, with the model's code
''' page, line delimiter, fixed line length and first-character offset.
''' </summary>
Friend Class iwFile

  Private m_Reader As StreamReader
  Private m_Delim As String
  Private m_LineLength As Integer
  Private m_Chinese As Boolean

  ''' <summary>
  ''' codePage is the model's setting, whose leading number is used ("1252 ANSI ..." gives 1252;
  ''' blank or 0 the system code page). A blank newLineDelim_FR accepts CR LF or LF; otherwise the
  ''' friendly delimiter ends a line. A lineLength above 0 reads records of that many characters.
  ''' With chinese set, each wide (CJK) character is followed by a zero-width space so that it takes
  ''' two character positions, as in the fixed-width layout. Errors opening the file are thrown.
  ''' </summary>
  Friend Shared Function Open(ByVal filename As String, ByVal newLineDelim_FR As String, ByVal codePage As String, _
                              ByVal firstCharOffset As Integer, ByVal lineLength As Integer, ByVal chinese As Boolean) As iwFile
    Dim cp As Integer = CInt(Val(codePage))
    Dim enc As Encoding = Encoding.Default
    If cp > 0 Then enc = Encoding.GetEncoding(cp)
    Dim f As New iwFile
    f.m_Reader = New StreamReader(filename, enc, True)
    f.m_Delim = basTools.unfriendly_Delim(newLineDelim_FR)
    f.m_LineLength = lineLength
    f.m_Chinese = chinese
    For i As Integer = 1 To firstCharOffset
      If f.m_Reader.Read() < 0 Then Exit For
    Next
    Return f
  End Function

  ''' <summary>
  ''' The next line without its delimiter, or Nothing at the end of the file.
  ''' </summary>
  Friend Function ReadLine() As String
    If m_Reader Is Nothing Then Return Nothing
    Dim s As String
    If m_LineLength > 0 Then
      Dim buf(m_LineLength - 1) As Char
      Dim n As Integer = m_Reader.ReadBlock(buf, 0, m_LineLength)
      If n = 0 Then Return Nothing
      s = New String(buf, 0, n)
    ElseIf m_Delim = "" Then
      s = m_Reader.ReadLine()
      If s Is Nothing Then Return Nothing
    Else
      If m_Reader.Peek() < 0 Then Return Nothing
      Dim sb As New StringBuilder
      Do
        Dim c As Integer = m_Reader.Read()
        If c < 0 Then Exit Do
        sb.Append(ChrW(c))
        If sb.Length >= m_Delim.Length AndAlso sb.ToString(sb.Length - m_Delim.Length, m_Delim.Length) = m_Delim Then
          sb.Length -= m_Delim.Length
          Exit Do
        End If
      Loop
      s = sb.ToString
    End If
    If m_Chinese Then
      Dim sb As New StringBuilder
      For Each c As Char In s
        sb.Append(c)
        If AscW(c) >= &H2E80 And AscW(c) < &HFF00 Then sb.Append(ChrW(&H200B))
      Next
      s = sb.ToString
    End If
    Return s
  End Function

  Friend ReadOnly Property Position() As Long
    Get
      If m_Reader Is Nothing Then Return 0
      Return m_Reader.BaseStream.Position
    End Get
  End Property

  Friend ReadOnly Property Length() As Long
    Get
      If m_Reader Is Nothing Then Return 1
      Return Math.Max(1, m_Reader.BaseStream.Length)
    End Get
  End Property

  Friend Sub Close()
    If m_Reader IsNot Nothing Then m_Reader.Close()
    m_Reader = Nothing
  End Sub

End Class
