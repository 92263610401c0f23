' Describes a marker: one or more pattern lines tested against consecutive lines of a buffer, plus
' a type (Record, Header, Footer, Discard or Start Record) and a column to read from. The lines
' are edited as text through MarkerString or the indexer. MatchInit then compiles each line into
' the i_ss tables, which Match and MatchString read, so MatchInit must run again after the lines
' change. Subclasses supply the property-grid side and report edits through PropertyValueChanged.
Option Strict On
Option Explicit On

<System.Runtime.InteropServices.ComVisible(False)>
<System.Xml.Serialization.XmlInclude(GetType(iwiDelim_Marker)), System.Xml.Serialization.XmlInclude(GetType(iwiFixed_Marker))>
Partial Public MustInherit Class iwiBase_Marker
  Implements IiwDesignItem

  ''' <summary>
  ''' Starts as a Record marker with one empty pattern line, so the line array is never Nothing
  ''' after construction.
  ''' </summary>
  Protected Sub New()
    m_Type = MarkerTypeEnum.Record
    m_MarkerStringLines = New String() {""}
    m_ColumnNumber = 0
    m_MarkerNo = 1
    m_Line = 0
  End Sub

#Region " Design Item Implementation " ' ------------------------------------------------------------------ '
  Friend Event PropertyValueChanged(sender As IiwDesignItem) Implements IiwDesignItem.PropertyValueChanged

  Friend Sub DesignItem_RaiseEventPropertyValueChanged(sender As IiwDesignItem) Implements IiwDesignItem.RaiseEventPropertyValueChanged
    RaiseEvent PropertyValueChanged(sender)
  End Sub
#End Region '--------------------------------------------------------------------------------------------- '

#Region " Friend ReadOnly Properties - Format FR " '---------------------------------------------------- '
  ''' <summary>
  ''' Lines are joined and split on CRLF, and setting Nothing stores one empty line. The match
  ''' tables are not rebuilt here.
  ''' </summary>
  <System.Xml.Serialization.XmlElement("MarkerString")>
  Public Property MarkerString As String
    Get
      If m_MarkerStringLines Is Nothing Then Return ""
      Return Join(m_MarkerStringLines, vbCrLf)
    End Get
    Set(value As String)
      If value Is Nothing Then
        m_MarkerStringLines = New String() {""}
      Else
        m_MarkerStringLines = Split(value, vbCrLf)
      End If
    End Set
  End Property
#End Region '--------------------------------------------------------------------------------------------- '

  <System.Xml.Serialization.XmlElement("Type")>
  Public Property Type_FR As String
    Get
      Select Case m_Type
        Case MarkerTypeEnum.Record
          Return "Record"
        Case MarkerTypeEnum.Footer
          Return "Footer"
        Case MarkerTypeEnum.Header
          Return "Header"
        Case MarkerTypeEnum.Discard
          Return "Discard"
        Case MarkerTypeEnum.StartRecord
          Return "Start Record"
        Case Else
          Return "Record"
      End Select
    End Get
    Set(value As String)
      ' Only the first letter counts, case-insensitively, so "start record" and "S" both give
      ' StartRecord. Empty or unknown text falls back to Record. The getter's names all start with
      ' different letters, so they round-trip.
      Select Case UCase(Left(value, 1))
        Case "R"
          m_Type = MarkerTypeEnum.Record
        Case "F"
          m_Type = MarkerTypeEnum.Footer
        Case "H"
          m_Type = MarkerTypeEnum.Header
        Case "D"
          m_Type = MarkerTypeEnum.Discard
        Case "S"
          m_Type = MarkerTypeEnum.StartRecord
        Case Else
          m_Type = MarkerTypeEnum.Record
      End Select
    End Set
  End Property

  '20120216: option to start reading at a column != column 1
  <System.Xml.Serialization.XmlElement("ColumnNumber")>
  Public Property ColumnNumber As Integer
    Get
      Return m_ColumnNumber
    End Get
    Set(value As Integer)
      ' A negative column is ignored and the previous one stays in effect.
      If value < 0 Then Exit Property
      m_ColumnNumber = value
    End Set
  End Property

#Region " Friend Properties - Format IWI " ' --------------------------------------------------------------------- '
  ''' <summary>
  ''' Reading out of range gives "". Writing ignores negative indexes and grows the array with ReDim
  ''' Preserve: with two lines, setting index 4 gives five lines, with indexes 2 and 3 left as
  ''' Nothing.
  ''' </summary>
  Default Friend Property MarkerStringLine(lineno As Integer) As String
    Get
      If m_MarkerStringLines Is Nothing Then Return ""
      If lineno < 0 Or lineno >= m_MarkerStringLines.Length Then Return ""
      Return m_MarkerStringLines(lineno)
    End Get
    Set(value As String)
      If lineno < 0 Then Exit Property
      If m_MarkerStringLines Is Nothing Then
        ReDim m_MarkerStringLines(lineno)
      End If
      If lineno > m_MarkerStringLines.GetUpperBound(0) Then
        'redim preserve
        ReDim Preserve m_MarkerStringLines(lineno)
      End If
      m_MarkerStringLines(lineno) = value
    End Set
  End Property
#End Region '--------------------------------------------------------------------------------------------- '

  Friend Function Clone() As iwiBase_Marker
    ' MemberwiseClone is shallow and only the line array is duplicated, so the copy still shares
    ' the match tables (until its own MatchInit) and the property bag with the original.
    Dim mrk As iwiBase_Marker = CType(MemberwiseClone(), iwiBase_Marker)
    mrk.m_MarkerStringLines = CType(mrk.m_MarkerStringLines.Clone(), String())
    Return mrk
  End Function

  ''' <summary>
  ''' Pattern line li is compared with the field at buffer line lineno + li in m_ColumnNumber, and a
  ''' missing field counts as "". Line-number lines (type 4) instead compare lineno + li + 1 with
  ''' the given number, so lineno counts from 0 where that number counts from 1. Every line must
  ''' pass, and an exception inside the loop means no match.
  ''' </summary>
  Friend Function Match(ByRef buf As iwiBaseMrk_Buf, lineno As Integer) As Boolean
    Try
      Dim li As Integer
      For li = 0 To i_ssLineCount - 1
        If i_ssType(li) <> 4 Then
          Dim fieldValue As Object = buf.GetField(lineno + li, m_ColumnNumber)
          If fieldValue Is Nothing Then fieldValue = ""
          If Not MatchString(fieldValue.ToString(), li) Then Return False
        Else
          If i_ssLineNoRepeat(li) <= 0 Then
            If lineno + li + 1 <> i_ssLineNo(li) Then Return False
          Else
            If (lineno + li + 1 - i_ssLineNo(li)) Mod i_ssLineNoRepeat(li) <> 0 Then Return False
          End If
        End If
      Next
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function

  Friend Function MatchString(s As String, Optional ByRef li As Integer = 0) As Boolean
    If s Is Nothing Then Return False
    ' Regex lines need only a match anywhere in s and skip the length check.
    If i_ssType(li) = 3 Then Return i_ssRegExp(li).Match(s).Success
    ' Text shorter than the last non-underscore pattern position fails before any character is
    ' read.
    If Len(s) < i_ssMinLen(li) Then Return False

    If i_ssType(li) <> 0 Then
      Select Case i_ssType(li)
        Case 1
          Return Trim(s) = ""
        Case 2
          Return Left(Trim(s), 1) = vbFormFeed
        Case Else
          Return False
      End Select
    End If

    ' Walks the recorded one-based positions up to the 0 terminator. Positions left out, which are
    ' the pattern's spaces, are never checked.
    Dim idx As Integer = 0
    Dim pos As Integer = i_ssPos(li, idx)
    Do While pos <> 0
      Dim patternChar As Char = CChar(i_ssChr(li, idx))
      Dim textChar As Char = CChar(Mid(s, pos, 1))
      ' ? needs a non-space, # a digit, @ an ASCII letter, and _ a space or a position past the
      ' end of s. Any other character must match literally.
      Select Case patternChar
        Case "?"c
          If textChar = " " Then Return False
        Case "#"c
          If textChar < "0" Or textChar > "9" Then Return False
        Case "_"c
          If pos <= Len(s) And textChar <> " " Then Return False
        Case "@"c
          If (textChar < "A" Or textChar > "Z") And (textChar < "a" Or textChar > "z") Then Return False
        Case Else
          If textChar <> patternChar Then Return False
      End Select
      idx += 1
      pos = i_ssPos(li, idx)
    Loop
    Return True
  End Function

  Friend Sub MatchInit()
    If m_MarkerStringLines Is Nothing Then m_MarkerStringLines = New String() {""}
    Dim li As Integer, maxLen As Integer
    Dim lineCount As Integer = m_MarkerStringLines.Length
    RegExpUsed = False
    maxLen = 0
    For li = 0 To lineCount - 1
      If maxLen < Len(RTrim(m_MarkerStringLines(li))) Then maxLen = Len(RTrim(m_MarkerStringLines(li)))
    Next

    i_ssLineCount = lineCount
    ' The second dimension runs to maxLen, one past the longest line's last index, so a line with
    ' no spaces still has room for the 0 terminator: "A#B" fills indexes 0 to 2 and ends with 0 at
    ' 3.
    ReDim i_ssChr(lineCount - 1, maxLen)
    ReDim i_ssPos(lineCount - 1, maxLen)
    ReDim i_ssType(lineCount - 1)
    ReDim i_ssMinLen(lineCount - 1)
    ReDim i_ssRegExp(lineCount - 1)
    ReDim i_ssLineNo(lineCount - 1)
    ReDim i_ssLineNoRepeat(lineCount - 1)

    For li = 0 To lineCount - 1
      MatchInitLine(li)
    Next
  End Sub

  Friend Sub MatchInitLine(ByRef li As Integer)
    ' A failing step, such as CInt on a non-numeric line number, is skipped and later steps still
    ' run, so the line keeps the values set so far.
    On Error Resume Next
    Dim s As String = m_MarkerStringLines(li)
    i_ssType(li) = 0
    Dim us As String
    Dim ci As Integer, idx As Integer
    Dim ch As Char
    Dim formulaPos As Integer

    ' A line that RegexFromFormula turns into a regex becomes type 3 and is not read as any other
    ' form.
    i_ssRegExp(li) = RegexFromFormula(s, formulaPos, True)
    If i_ssRegExp(li) IsNot Nothing Then
      i_ssType(li) = 3
      RegExpUsed = True
    Else
      us = UCase(Trim(s))
      If us = "<NEW LINE>" Then
        i_ssType(li) = 1
      ElseIf us = "<NEW PAGE>" Then
        i_ssType(li) = 2
      ElseIf Left(us, 7) = "<LINENO" And Right(us, 1) = ">" Then
        i_ssType(li) = 4
        Dim parts() As String = Split(Mid(us, 8, Len(us) - 8), ",", 3)
        i_ssLineNo(li) = CInt(parts(0))
        If parts.Length >= 2 Then
          i_ssLineNoRepeat(li) = CInt(parts(1))
        Else
          i_ssLineNoRepeat(li) = 0
        End If
      Else
        ' Every character except space and non-breaking space is recorded with its one-based
        ' position, so spaces leave unchecked gaps.
        us = RTrim(s)
        idx = 0
        For ci = 1 To Len(us)
          ch = CChar(Mid(us, ci, 1))
          If ch <> " "c And ch <> Chr(160) Then
            i_ssPos(li, idx) = ci
            i_ssChr(li, idx) = CStr(ch)
            idx += 1
          End If
        Next
        i_ssPos(li, idx) = 0

        idx = 0
        ' The minimum length is the last position holding something other than "_": "AB_#" needs 4
        ' characters but "AB__" needs only 2, since trailing underscores accept text that ends
        ' early.
        i_ssMinLen(li) = 0
        Do While i_ssPos(li, idx) <> 0
          If i_ssChr(li, idx) <> "_" Then i_ssMinLen(li) = i_ssPos(li, idx)
          idx += 1
        Loop
      End If
    End If
  End Sub

#Region " Type, Settings and Match Tables " ' ----------------------------------------------------------- '
  Public Enum MarkerTypeEnum
    Record
    Footer
    Header
    Discard
    StartRecord
  End Enum

  Friend m_Type As MarkerTypeEnum
  Friend m_MarkerStringLines() As String
  Friend m_ColumnNumber As Integer
  ''' <summary>
  ''' These public fields serialize directly as MarkerNo and LineOffset.
  ''' </summary>
  <System.Xml.Serialization.XmlElement("MarkerNo")> Public m_MarkerNo As Integer
  <System.Xml.Serialization.XmlElement("LineOffset")> Public m_Line As Integer
  ''' <summary>
  ''' True after MatchInit when at least one line compiled to a regex.
  ''' </summary>
  Friend RegExpUsed As Boolean
  Friend m_PropertyBag As PropertyBag

  ''' <summary>
  ''' Built by MatchInit, one row per marker line. Type: 0 pattern, 1 new line, 2 new page, 3 regex,
  ''' 4 line number. i_ssPos and i_ssChr list the pattern's positions and characters, ended by 0.
  ''' </summary>
  Friend i_ssType() As Integer
  Friend i_ssLineNo() As Integer
  Friend i_ssLineNoRepeat() As Integer
  Friend i_ssMinLen() As Integer
  Friend i_ssLineCount As Integer
  Friend i_ssPos(,) As Integer
  Friend i_ssChr(,) As String
  Friend i_ssRegExp() As System.Text.RegularExpressions.Regex

  Friend MustOverride Function DesignItem_Init() As Boolean Implements IiwDesignItem.Init
  Friend MustOverride Function DesignItem_TreeNodeCaption() As String Implements IiwDesignItem.TreeNodeCaption
  Friend MustOverride Function DesignItem_PropertiesCaption() As String Implements IiwDesignItem.PropertiesCaption
  Friend MustOverride ReadOnly Property DesignItem_PropertyBag As PropertyBag Implements IiwDesignItem.PropertyBag
#End Region '--------------------------------------------------------------------------------------------- '

End Class
