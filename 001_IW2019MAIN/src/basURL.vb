''' <summary>
''' Opens web and mail addresses in the system handler and builds encoded query strings;
''' Url_OpenQuery encodes fixed product parameters and the language preference with Url_Encode and
''' hands the full address to Url_Open.
''' </summary>
Module basURL

  Friend Function Url_Open(ByVal url As String) As Integer
    Dim pSystem As System.Diagnostics.Process
    pSystem = New System.Diagnostics.Process
    pSystem.StartInfo.FileName = "rundll32.exe"
    pSystem.StartInfo.Arguments = "url.dll,FileProtocolHandler " & url
    pSystem.StartInfo.UseShellExecute = True
    ' On Unix the rundll32 setup is replaced entirely by xdg-open with the url in quotes, started
    ' without the shell.
    If Environment.OSVersion.Platform = PlatformID.Unix Then pSystem.StartInfo = New ProcessStartInfo("xdg-open", """" & url & """") With {.UseShellExecute = False}
    pSystem.Start()
  End Function

  Friend Function Url_Mailto(ByVal email As String)
    Return Url_Open("mailto:" & email)
  End Function

  Friend Function Url_Encode(ByVal url As String) As String
    On Error Resume Next
    Dim i As Integer
    Dim res As String
    Dim charcode As Integer
    res = ""
    For i = 1 To Len(url)
      charcode = Asc(Mid(url, i, 1))
      ' Letters, digits and underscore pass unchanged, and space becomes "+". Anything else
      ' becomes % plus the last two hex digits of its Asc code, e.g. "a b/" gives "a+b%2F".
      If charcode >= 65 And charcode <= 90 Or charcode >= 97 And charcode <= 122 Or charcode >= 48 And charcode <= 57 _
        Or charcode = 95 Then
        res += Chr(charcode)
      ElseIf charcode = 32 Then
        res += "+"
      Else
        res += "%" & Right("0" & Hex(charcode), 2)
      End If
    Next i
    Return res
  End Function

  Friend Function Url_OpenQuery(ByVal url As String) As Integer
    ' A "?" is always appended, so url must not already carry a query.
    Return Url_Open(url + "?p=" + Url_Encode("I14") + "&v=" + Url_Encode("14.1.0") + "&l=" + Url_Encode(SW_Prefs("Language")))
  End Function

End Module
