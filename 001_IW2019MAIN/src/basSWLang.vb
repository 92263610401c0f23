' Gives the program one shared language table, created and loaded on first use, plus helpers that
' look up text and build SQL hex literals from bytes or from a UTF-8 string.
Imports System.Runtime.InteropServices

Module basSWLang

    Function g_lang() As clsSWLang
        If g_lang_main Is Nothing Then
            g_lang_main = New clsSWLang()
            g_lang_main.Lang_Load()
        End If

        Return g_lang_main
    End Function

    Function g_Text(ByVal tag As String, ByVal ParamArray Args() As Object) As String
        Return g_lang().Text(tag, Args)
    End Function

    Function g_SQLBinaryLit(ByVal bytes As Byte(), Optional ByVal prefix As String = "x'") As String

        Dim L As Integer = bytes.Length

        Dim HexStr As String = ""

        For i As Integer = 0 To L - 1
            ' Hex drops a leading zero, so padding keeps two digits per byte: bytes {10, 255} give
            ' x'0AFF'.
            HexStr = HexStr & Hex(bytes(i)).PadLeft(2, "0"c)
        Next

        Return prefix & HexStr & "'"

    End Function

    Function g_SQLBinaryLit(ByVal datastr As String, Optional ByVal prefix As String = "x'") As String

        Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(datastr)
        Return g_SQLBinaryLit(bytes, prefix)

    End Function

End Module
