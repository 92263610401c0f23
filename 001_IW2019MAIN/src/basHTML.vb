Module basHTML

    ''' <summary>
    ''' Remove HTML or XML tags.
    ''' </summary>
    ''' <param name="s">The string to be processed</param>
    ''' <returns>The input paramter with any <x> strings removed, and 
    ''' whitespace compressed.</returns>
    Friend Function StripTags(ByRef s As String) As String
        Dim rtn As String = ""
        Dim fromstart As Integer = 1
        Dim lessthan, greaterthan As Integer
        Do
            lessthan = InStr(fromstart, s, "<")
            If lessthan > 0 Then
                greaterthan = InStr(lessthan + 1, s, ">")
                If greaterthan > 0 Then
                    rtn = rtn + Mid(s, fromstart, lessthan - fromstart)
                    fromstart = greaterthan + 1
                Else
                    rtn = rtn + Mid(s, fromstart)
                    lessthan = 0
                End If
            Else
                rtn = rtn + Mid(s, fromstart)
            End If
        Loop While lessthan > 0
        ' replace newlines with blanks
        Dim l As Integer = Len(rtn)
        ' The walk runs backwards so removing a character never shifts positions still to be
        ' visited. Control characters below 32 become blanks, and each doubled blank loses one, so
        ' runs collapse to one blank. Example: "a" & vbCrLf & " b" becomes "a b".
        fromstart = l
        Do While fromstart >= 1
            If Asc(Mid(rtn, fromstart, 1)) < 32 Then
                rtn = Left(rtn, fromstart - 1) & " " & Mid(rtn, fromstart + 1)
            End If
            If Mid(rtn, fromstart, 2) = "  " Then
                rtn = Left(rtn, fromstart - 1) & Mid(rtn, fromstart + 1)
            End If
            fromstart -= 1
        Loop
        ' that's it
        Return Trim(System.Web.HttpUtility.HtmlDecode(rtn))
    End Function

    ''' <summary>
    ''' Locate HTML tag at or before particular character in string.
    ''' </summary>
    ''' <param name="s">The string to be searched for tag</param>
    ''' <param name="pos">The position to start looking at</param>
    Friend Function get_htmltag(ByRef s As String, ByRef pos As Integer) As String
        Dim p, q As Integer
        p = pos
        Do While p >= 1
            If Mid(s, p, 1) = "<" Then
                ' we found the start tag - look for the close tag
                Exit Do
            End If
            p = p - 1
        Loop
        If p < 1 Then Return ""
        q = InStr(p, s, ">")
        ' The tag is returned only if its ">" lies at or after pos. Example: s = "x<b>y" and pos =
        ' 3 give "<b>".
        If q >= pos Then
            Return Mid(s, p, q - p + 1)
        Else
            Return ""
        End If
    End Function

End Module
