' Holds tag-to-text pairs in a hashtable, filled from tab-separated lines and read back with
' positional placeholders replaced. The hashtable is Friend so other code can fill it directly, as
' the language class does with its default table.
Imports System
Imports System.Text

Class cSWDic
    Dim params(9) As Object
    Friend hash As System.Collections.Hashtable
    Dim arr_size As Integer = 0

    Public Sub New()
        arr_size = 0
        hash = New System.Collections.Hashtable()
    End Sub


    Public Sub Load(ByVal data As String, Optional override As Boolean = False)

        Dim BytBuf() As Byte = System.Text.Encoding.UTF8.GetBytes(data)
        Dim StrBuf As String = System.Text.Encoding.UTF8.GetString(BytBuf)

        ' Splitting tries CR before CRLF, so a CRLF ending leaves an empty piece; empty lines and
        ' lines without a tab give one column and are skipped.
        Dim sr As String() = StrBuf.Split(New String() {vbCr, vbCrLf, vbLf}, StringSplitOptions.None)

        For Each Str As String In sr

            If (Microsoft.VisualBasic.Left(Str, 2) <> "//") Then

                Dim arr As String() = Str.Split(New String() {vbTab}, StringSplitOptions.None)

                If (arr.Length > 1) Then
                    ' The first column is the tag and the last is the text, so in "title", tab,
                    ' "note", tab, "Hello" the middle column is ignored and "title" maps to
                    ' "Hello".
                    Dim a_tag As String = arr(0)
                    Dim a_val As String = arr(arr.Length - 1)

                    ' A repeated tag keeps its first text unless override is True, in which case
                    ' the later line wins.
                    If hash.Contains(a_tag) Then
                        If override Then
                            hash(a_tag) = a_val
                        End If
                    Else
                        hash.Add(a_tag, a_val)
                    End If

                End If

            End If
        Next

    End Sub


    Public Function TextWParams(ByVal tag As String) As String
        If hash.ContainsKey(tag) Then
            Return hash(tag)
        Else
            Return "#" + tag
        End If

    End Function

    Public Function Text(ByVal tag As String, params As Object()) As String

        Dim str As String = ""

        If hash.ContainsKey(tag) Then
            str = hash(tag)
        Else
            Return "#" & tag
        End If

        If params Is Nothing Then Return str

        Dim i As Integer = 0
        For Each param As String In params
            ' Placeholders are replaced by argument position. For example, "Row {0}" with args {5}
            ' gives "Row 5". The text table's "%1%" is the first argument too: "Row %1%" gives the same.
            str = str.Replace("{" & i & "}", params(i))
            str = str.Replace("%" & (i + 1) & "%", param)
            i = i + 1
        Next

        Return str

    End Function


End Class
