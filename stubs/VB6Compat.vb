' Stands in for Microsoft.VisualBasic.Compatibility (namespace Microsoft.VisualBasic.Compatibility.VB6),
' which Mono does not have. Only what the program calls: Support.Format (also reached as VB6.Format),
' Support.GetPath and FixedLengthString.
Imports System.Globalization
Imports System.Text

Namespace Global.Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        ''' <summary>
        ''' The program's folder without a trailing separator, as VB6's App.Path.
        ''' </summary>
        Public Function GetPath() As String
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(System.IO.Path.DirectorySeparatorChar)
        End Function

        ''' <summary>
        ''' VB6's Format. Null and Nothing give "", an empty Style gives the value as text, the named
        ''' formats ("Short Date", "Standard", ...) go to Strings.Format. Otherwise a Style with the
        ''' date tokens d m y h n s or AM/PM formats a date (a number is taken as a date serial), any
        ''' other Style is a number format (# 0 , . % E and sections, as .NET has them). A string is
        ''' first read as a number or a date; one that is neither comes back as it is.
        ''' Example: #1/5/2024 3:04:05 PM# with "d-mmm-yyyy hh:nn" gives "5-Jan-2024 15:04",
        ''' 1234.5 with "#,##0.00" gives "1,234.50".
        ''' </summary>
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            If Expression Is Nothing OrElse IsDBNull(Expression) Then Return ""
            If Style = "" Then Return CStr(Expression)
            Select Case LCase(Style)
                Case "general number", "currency", "fixed", "standard", "percent", "scientific", _
                     "yes/no", "true/false", "on/off", "general date", "long date", "medium date", _
                     "short date", "long time", "medium time", "short time"
                    Return Strings.Format(Expression, Style)
            End Select
            Dim value As Object = Expression
            If TypeOf value Is String Then
                If IsNumeric(value) Then
                    value = CDbl(value)
                ElseIf IsDate(value) Then
                    value = CDate(value)
                Else
                    Return value
                End If
            End If
            If IsDateStyle(Style) Then
                If TypeOf value Is Date Then Return FormatDate(value, Style)
                Return FormatDate(Date.FromOADate(CDbl(value)), Style)
            End If
            If TypeOf value Is Date Then value = CDate(value).ToOADate()
            If TypeOf value Is Boolean Then value = CDbl(value)
            Return CType(value, IFormattable).ToString(Style, CultureInfo.CurrentCulture)
        End Function

        ''' <summary>
        ''' True when Style has a date or time token outside quotes and \ escapes.
        ''' </summary>
        Private Function IsDateStyle(ByVal Style As String) As Boolean
            Dim i As Integer = 0
            While i < Style.Length
                Select Case Char.ToLower(Style(i))
                    Case "\"c : i += 1
                    Case """"c
                        i = Style.IndexOf(""""c, i + 1)
                        If i < 0 Then Return False
                    Case "d"c, "m"c, "y"c, "h"c, "n"c, "s"c : Return True
                End Select
                i += 1
            End While
            Return False
        End Function

        ''' <summary>
        ''' Formats d with VB6's date tokens, each handed to .NET: d dd ddd dddd (ddddd short date,
        ''' dddddd long date), m mm mmm mmmm (minutes when they follow h), y (day of year), yy yyyy,
        ''' h hh (12-hour when the style has AM/PM or A/P), n nn, s ss, AM/PM and A/P (in the case
        ''' written), / and : (the culture's separators), \x and "text" literals.
        ''' </summary>
        Private Function FormatDate(ByVal d As Date, ByVal Style As String) As String
            Dim ci As CultureInfo = CultureInfo.CurrentCulture
            Dim sb As New StringBuilder
            Dim ampm As Boolean = Style.IndexOf("am/pm", StringComparison.OrdinalIgnoreCase) >= 0 OrElse _
                                  Style.IndexOf("a/p", StringComparison.OrdinalIgnoreCase) >= 0
            Dim afterHour As Boolean = False
            Dim i As Integer = 0
            While i < Style.Length
                Dim c As Char = Style(i)
                Dim lc As Char = Char.ToLower(c)
                Dim n As Integer = 1
                While i + n < Style.Length AndAlso Char.ToLower(Style(i + n)) = lc
                    n += 1
                End While
                Dim tok As String = Nothing
                Select Case lc
                    Case "d"c : tok = New String() {"%d", "dd", "ddd", "dddd", "d", "D"}(Math.Min(n, 6) - 1)
                    Case "m"c
                        If afterHour Then
                            tok = New String() {"%m", "mm"}(Math.Min(n, 2) - 1)
                        Else
                            tok = New String() {"%M", "MM", "MMM", "MMMM"}(Math.Min(n, 4) - 1)
                        End If
                    Case "y"c
                        If n = 1 Then
                            sb.Append(d.DayOfYear)
                        Else
                            tok = If(n = 2, "yy", "yyyy")
                        End If
                    Case "h"c : tok = If(ampm, If(n = 1, "%h", "hh"), If(n = 1, "%H", "HH"))
                    Case "n"c : tok = If(n = 1, "%m", "mm")
                    Case "s"c : tok = If(n = 1, "%s", "ss")
                    Case Else
                        n = 1
                        If String.Compare(Style, i, "am/pm", 0, 5, StringComparison.OrdinalIgnoreCase) = 0 Then
                            sb.Append(Style.Substring(If(d.Hour < 12, i, i + 3), 2))
                            n = 5
                        ElseIf String.Compare(Style, i, "a/p", 0, 3, StringComparison.OrdinalIgnoreCase) = 0 Then
                            sb.Append(Style(If(d.Hour < 12, i, i + 2)))
                            n = 3
                        ElseIf c = "\"c Then
                            If i + 1 < Style.Length Then sb.Append(Style(i + 1))
                            n = 2
                        ElseIf c = """"c Then
                            Dim j As Integer = Style.IndexOf(""""c, i + 1)
                            If j < 0 Then j = Style.Length
                            sb.Append(Style, i + 1, j - i - 1)
                            n = j - i + 1
                        ElseIf c = "/"c Then
                            sb.Append(ci.DateTimeFormat.DateSeparator)
                        ElseIf c = ":"c Then
                            sb.Append(ci.DateTimeFormat.TimeSeparator)
                        Else
                            sb.Append(c)
                        End If
                End Select
                If tok IsNot Nothing Then sb.Append(d.ToString(tok, ci))
                If "dmyhns".IndexOf(lc) >= 0 Then afterHour = (lc = "h"c)
                i += n
            End While
            Return sb.ToString()
        End Function

    End Module

    ''' <summary>
    ''' VB6's String * n: Value always holds MaxChars characters, cut or padded with spaces when
    ''' set; it starts as MaxChars null characters. Passed as Value to a Declare'd API, the
    ''' buffer the API fills comes back through the setter.
    ''' </summary>
    Public Class FixedLengthString
        Private m_MaxChars As Integer
        Private m_Value As String

        Public Sub New(ByVal MaxChars As Integer)
            m_MaxChars = MaxChars
            m_Value = New String(ChrW(0), MaxChars)
        End Sub

        Public Property Value() As String
            Get
                Return m_Value
            End Get
            Set(ByVal v As String)
                m_Value = Left(v, m_MaxChars).PadRight(m_MaxChars)
            End Set
        End Property
    End Class

End Namespace
