' Stand-in for Excel's Worksheet and Range (Microsoft.Office.Interop.Excel); see ExcelApplication.vb.
' A worksheet keeps its cells in memory (value and number format per cell); a Range is a rectangle
' of cells on it, 1-based, on a sheet of 1,048,576 rows by 16,384 columns as in .xlsx.
Imports System.Text.RegularExpressions

Namespace Global.Microsoft.Office.Interop.Excel

    Friend Class XlCell
        Friend Value As Object
        Friend Format As String = ""
    End Class

    Public Class Worksheet
        Implements _Worksheet

        Friend Const MAX_ROWS As Integer = 1048576
        Friend Const MAX_COLS As Integer = 16384
        Friend m_Workbook As Workbook
        Private m_Name As String
        ''' <summary>Cells with a value or a format, keyed by row * 16384 + column - 1.</summary>
        Friend m_Cells As New Dictionary(Of Long, XlCell)

        Friend Sub New(ByVal wb As Workbook, ByVal sName As String)
            m_Workbook = wb
            m_Name = sName
        End Sub

        Public Property Name() As String Implements _Worksheet.Name
            Get
                Return m_Name
            End Get
            Set(ByVal Value As String)
                m_Name = Value
            End Set
        End Property

        Public ReadOnly Property Cells() As Range Implements _Worksheet.Cells
            Get
                Return New Range(Me, 1, 1, MAX_ROWS, MAX_COLS, 0)
            End Get
        End Property

        Public ReadOnly Property Columns() As Range Implements _Worksheet.Columns
            Get
                Return Cells.Columns
            End Get
        End Property

        Public ReadOnly Property Rows() As Range Implements _Worksheet.Rows
            Get
                Return Cells.Rows
            End Get
        End Property

        ''' <summary>
        ''' A cell, range or defined name ("B2", "$A$1:$C$5", "Sheet2!A1", "Data"), or a Range; with
        ''' Cell2, the rectangle spanning both.
        ''' </summary>
        Default Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range Implements _Worksheet.Range
            Get
                Dim rg As Range = ToRange(Cell1)
                If Cell2 Is Nothing Then Return rg
                Dim rg2 As Range = ToRange(Cell2)
                Return New Range(rg.Worksheet, Math.Min(rg.m_R1, rg2.m_R1), Math.Min(rg.m_C1, rg2.m_C1), Math.Max(rg.m_R2, rg2.m_R2), Math.Max(rg.m_C2, rg2.m_C2), 0)
            End Get
        End Property

        ''' <summary>The rectangle from the first to the last row and column holding a value or format; A1 on an empty sheet.</summary>
        Public ReadOnly Property UsedRange() As Range Implements _Worksheet.UsedRange
            Get
                If m_Cells.Count = 0 Then Return New Range(Me, 1, 1, 1, 1, 0)
                Dim r1 As Integer = MAX_ROWS, c1 As Integer = MAX_COLS, r2 As Integer = 1, c2 As Integer = 1
                For Each k As Long In m_Cells.Keys
                    r1 = Math.Min(r1, CInt(k >> 14)) : r2 = Math.Max(r2, CInt(k >> 14))
                    c1 = Math.Min(c1, CInt(k And 16383) + 1) : c2 = Math.Max(c2, CInt(k And 16383) + 1)
                Next
                Return New Range(Me, r1, c1, r2, c2, 0)
            End Get
        End Property

        Private Function ToRange(ByVal Cell As Object) As Range
            If TypeOf Cell Is Range Then Return CType(Cell, Range)
            Dim s As String = CStr(Cell).Trim().TrimStart("="c)
            Dim ws As Worksheet = Me
            Dim i As Integer = s.LastIndexOf("!"c)
            If i >= 0 Then
                Dim sSheet As String = s.Substring(0, i).Trim("'"c)
                ws = m_Workbook.m_Sheets.Find(Function(x) String.Equals(x.Name, sSheet, StringComparison.OrdinalIgnoreCase))
                s = s.Substring(i + 1)
            End If
            Dim parts() As String = s.Split(":"c)
            Dim r1, c1, r2, c2 As Integer
            If ws IsNot Nothing AndAlso parts.Length <= 2 AndAlso ParseCell(parts(0), r1, c1) AndAlso ParseCell(parts(parts.Length - 1), r2, c2) Then
                Return New Range(ws, Math.Min(r1, r2), Math.Min(c1, c2), Math.Max(r1, r2), Math.Max(c1, c2), 0)
            End If
            If i < 0 AndAlso m_Workbook.m_Names.ContainsKey(s) Then Return ToRange(m_Workbook.m_Names(s))
            Throw New ArgumentException("Not a cell, range or name: '" & CStr(Cell) & "'")
        End Function

        ''' <summary>Reads an A1-style cell name such as "B7" or "$AA$10" into row and column.</summary>
        Friend Shared Function ParseCell(ByVal s As String, ByRef r As Integer, ByRef c As Integer) As Boolean
            Dim m As Match = Regex.Match(s.Trim(), "^\$?([A-Za-z]{1,3})\$?([0-9]{1,7})$")
            If Not m.Success Then Return False
            c = 0
            For Each ch As Char In m.Groups(1).Value.ToUpperInvariant()
                c = c * 26 + (AscW(ch) - 64)
            Next
            r = CInt(m.Groups(2).Value)
            Return r >= 1 AndAlso r <= MAX_ROWS AndAlso c <= MAX_COLS
        End Function

        ''' <summary>The A1-style name of a cell, e.g. "AB12", or "$AB$12" when absolute.</summary>
        Friend Shared Function CellName(ByVal r As Integer, ByVal c As Integer, ByVal bAbsolute As Boolean) As String
            Dim s As String = ""
            Do While c > 0
                s = ChrW(65 + (c - 1) Mod 26) & s
                c = (c - 1) \ 26
            Loop
            If bAbsolute Then Return "$" & s & "$" & r
            Return s & r
        End Function

        Private Shared Function Key(ByVal r As Integer, ByVal c As Integer) As Long
            Return (CLng(r) << 14) Or (c - 1)
        End Function

        Friend Function HasValue(ByVal r As Integer, ByVal c As Integer) As Boolean
            Return GetValue(r, c) IsNot Nothing
        End Function

        Friend Function GetValue(ByVal r As Integer, ByVal c As Integer) As Object
            Dim x As XlCell = Nothing
            If m_Cells.TryGetValue(Key(r, c), x) Then Return x.Value
            Return Nothing
        End Function

        Friend Function GetFormat(ByVal r As Integer, ByVal c As Integer) As String
            Dim x As XlCell = Nothing
            If m_Cells.TryGetValue(Key(r, c), x) Then Return x.Format
            Return ""
        End Function

        ''' <summary>Nothing, DBNull and "" empty the cell, as assigning them in Excel does.</summary>
        Friend Sub SetValue(ByVal r As Integer, ByVal c As Integer, ByVal v As Object)
            If v Is DBNull.Value OrElse (TypeOf v Is String AndAlso CStr(v) = "") Then v = Nothing
            Dim x As XlCell = Cell(r, c, v IsNot Nothing)
            If x Is Nothing Then Return
            x.Value = v
            If v Is Nothing AndAlso x.Format = "" Then m_Cells.Remove(Key(r, c))
        End Sub

        Friend Sub SetFormat(ByVal r As Integer, ByVal c As Integer, ByVal sFmt As String)
            If sFmt Is Nothing OrElse sFmt = "General" Then sFmt = ""
            Dim x As XlCell = Cell(r, c, sFmt <> "")
            If x Is Nothing Then Return
            x.Format = sFmt
            If sFmt = "" AndAlso x.Value Is Nothing Then m_Cells.Remove(Key(r, c))
        End Sub

        Private Function Cell(ByVal r As Integer, ByVal c As Integer, ByVal bCreate As Boolean) As XlCell
            Dim x As XlCell = Nothing
            If Not m_Cells.TryGetValue(Key(r, c), x) AndAlso bCreate Then
                x = New XlCell
                m_Cells(Key(r, c)) = x
            End If
            Return x
        End Function
    End Class

    Public Class Range
        Private m_Ws As Worksheet
        Friend m_R1, m_C1, m_R2, m_C2 As Integer
        ' What Count counts: 0 cells, 1 rows, 2 columns.
        Private m_CountOf As Integer

        Friend Sub New(ByVal ws As Worksheet, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal countOf As Integer)
            If r1 < 1 OrElse c1 < 1 OrElse r2 > Worksheet.MAX_ROWS OrElse c2 > Worksheet.MAX_COLS Then Throw New ArgumentException("Range outside the sheet")
            m_Ws = ws : m_R1 = r1 : m_C1 = c1 : m_R2 = r2 : m_C2 = c2 : m_CountOf = countOf
        End Sub

        ''' <summary>The cell at RowIndex, ColumnIndex counted from this range's top left cell (1, 1).</summary>
        Default Public ReadOnly Property Item(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Range
            Get
                Return New Range(m_Ws, m_R1 + RowIndex - 1, m_C1 + ColumnIndex - 1, m_R1 + RowIndex - 1, m_C1 + ColumnIndex - 1, 0)
            End Get
        End Property

        Public ReadOnly Property Cells() As Range
            Get
                Return New Range(m_Ws, m_R1, m_C1, m_R2, m_C2, 0)
            End Get
        End Property

        Public ReadOnly Property Rows() As Range
            Get
                Return New Range(m_Ws, m_R1, m_C1, m_R2, m_C2, 1)
            End Get
        End Property

        Public ReadOnly Property Columns() As Range
            Get
                Return New Range(m_Ws, m_R1, m_C1, m_R2, m_C2, 2)
            End Get
        End Property

        Public ReadOnly Property Row() As Integer
            Get
                Return m_R1
            End Get
        End Property

        Public ReadOnly Property Column() As Integer
            Get
                Return m_C1
            End Get
        End Property

        ''' <summary>Cells, or rows of Rows, or columns of Columns.</summary>
        Public ReadOnly Property Count() As Integer
            Get
                Select Case m_CountOf
                    Case 1 : Return m_R2 - m_R1 + 1
                    Case 2 : Return m_C2 - m_C1 + 1
                    Case Else : Return CInt((m_R2 - m_R1 + 1L) * (m_C2 - m_C1 + 1L))
                End Select
            End Get
        End Property

        Public ReadOnly Property Worksheet() As Worksheet
            Get
                Return m_Ws
            End Get
        End Property

        ''' <summary>
        ''' Ctrl+arrow from the top left cell: to the end of the filled run when the next cell is
        ''' filled too, otherwise to the next filled cell, or to the sheet's edge.
        ''' </summary>
        Public ReadOnly Property [End](ByVal Direction As XlDirection) As Range
            Get
                Dim dr As Integer = If(Direction = XlDirection.xlUp, -1, 0)
                Dim dc As Integer = If(Direction = XlDirection.xlToRight, 1, 0)
                Dim r As Integer = m_R1, c As Integer = m_C1
                If m_Ws.HasValue(r, c) AndAlso m_Ws.HasValue(r + dr, c + dc) Then
                    Do While m_Ws.HasValue(r + dr, c + dc)
                        r += dr : c += dc
                    Loop
                Else
                    Do While r + dr >= 1 AndAlso c + dc <= Worksheet.MAX_COLS
                        r += dr : c += dc
                        If m_Ws.HasValue(r, c) Then Exit Do
                    Loop
                End If
                Return New Range(m_Ws, r, c, r, c, 0)
            End Get
        End Property

        Public ReadOnly Property Offset(Optional ByVal RowOffset As Integer = 0, Optional ByVal ColumnOffset As Integer = 0) As Range
            Get
                Return New Range(m_Ws, m_R1 + RowOffset, m_C1 + ColumnOffset, m_R2 + RowOffset, m_C2 + ColumnOffset, 0)
            End Get
        End Property

        ''' <summary>xlCellTypeLastCell: the cell at the sheet's last used row and last used column.</summary>
        Public Function SpecialCells(ByVal Type As XlCellType, Optional ByVal Value As Object = Nothing) As Range
            Dim u As Range = m_Ws.UsedRange
            Return New Range(m_Ws, u.m_R2, u.m_C2, u.m_R2, u.m_C2, 0)
        End Function

        ''' <summary>
        ''' One cell gives its value; more give a 2-D array counted from 1. Setting a 2-D array fills
        ''' the cells it covers from the top left; any other value goes into every cell. A string
        ''' set is taken as Excel takes typed text (see Typed).
        ''' </summary>
        Public Property Value() As Object
            Get
                If m_R1 = m_R2 AndAlso m_C1 = m_C2 Then Return m_Ws.GetValue(m_R1, m_C1)
                Dim a As Object(,) = CType(Array.CreateInstance(GetType(Object), New Integer() {m_R2 - m_R1 + 1, m_C2 - m_C1 + 1}, New Integer() {1, 1}), Object(,))
                For r As Integer = m_R1 To m_R2
                    For c As Integer = m_C1 To m_C2
                        a(r - m_R1 + 1, c - m_C1 + 1) = m_Ws.GetValue(r, c)
                    Next
                Next
                Return a
            End Get
            Set(ByVal v As Object)
                Dim arr As Array = TryCast(v, Array)
                For r As Integer = m_R1 To m_R2
                    For c As Integer = m_C1 To m_C2
                        If arr Is Nothing Then
                            m_Ws.SetValue(r, c, Typed(r, c, v))
                        ElseIf arr.Rank = 2 AndAlso r - m_R1 < arr.GetLength(0) AndAlso c - m_C1 < arr.GetLength(1) Then
                            m_Ws.SetValue(r, c, Typed(r, c, arr.GetValue(arr.GetLowerBound(0) + r - m_R1, arr.GetLowerBound(1) + c - m_C1)))
                        End If
                    Next
                Next
            End Set
        End Property

        ''' <summary>
        ''' A string that reads as a number or a date (in the current culture) becomes that number
        ''' or date, as when it is typed into Excel; in a cell formatted as text ("@") it stays text.
        ''' </summary>
        Private Function Typed(ByVal r As Integer, ByVal c As Integer, ByVal v As Object) As Object
            Dim s As String = TryCast(v, String)
            If s Is Nothing OrElse m_Ws.GetFormat(r, c) = "@" Then Return v
            Dim d As Double, t As Date
            If Double.TryParse(s, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.CurrentCulture, d) Then Return d
            If Date.TryParse(s, Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None, t) Then Return t
            Return v
        End Function

        ''' <summary>
        ''' As Value. Excel gives date cells here as serial numbers; this stand-in gives them as
        ''' Date, since the Excel input turns Date values, not serial numbers, into dates.
        ''' </summary>
        Public ReadOnly Property Value2() As Object
            Get
                Return Value
            End Get
        End Property

        ''' <summary>The number format code of the top left cell ("General" when none); setting applies it to every cell.</summary>
        Public Property NumberFormat() As Object
            Get
                Dim s As String = m_Ws.GetFormat(m_R1, m_C1)
                Return If(s = "", "General", s)
            End Get
            Set(ByVal v As Object)
                For r As Integer = m_R1 To m_R2
                    For c As Integer = m_C1 To m_C2
                        m_Ws.SetFormat(r, c, CStr(v))
                    Next
                Next
            End Set
        End Property

        ''' <summary>The A1 address with $ signs, e.g. "$A$1:$E$9", or "$B$2" for one cell.</summary>
        Public ReadOnly Property Address(Optional ByVal ReferenceStyle As XlReferenceStyle = XlReferenceStyle.xlA1) As String
            Get
                Dim s As String = Worksheet.CellName(m_R1, m_C1, True)
                If m_R1 = m_R2 AndAlso m_C1 = m_C2 Then Return s
                Return s & ":" & Worksheet.CellName(m_R2, m_C2, True)
            End Get
        End Property
    End Class

End Namespace
