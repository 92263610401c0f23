''' <summary>
''' Builds and verifies registration keys tied to a user name and a software string. A key is a "3"
''' marker, a three-symbol base-32 order number, a 14-symbol MD5-derived digest of the cleaned
''' software and name, seven symbols copied from the digest, and then the cleaned software text.
''' reggen3_Check splits "key:name", rebuilds the digest with reggen3_CreateCode and compares it,
''' then reads prefix, mods and licence count from the software tail. reggen3_Orderno decodes the
''' order number. Every input passes through reggen3_CleanCode first, so case and punctuation never
''' change a result.
''' </summary>
Module basSWreggen3

  Private reggen3_CodeArr() As String = {"P", "4", "0", "1", "S", "T", "W", "9", "F", "N", "E", "Q", "Z", "C", "R", "L", "D", "J", "2", "G", "8", "X", "6", "A", "7", "Y", "H", "K", "3", "U", "5", "V", "B", "M", "O", "I"}
  Private Function reggen3_CreateCode(ByVal regname As String, ByVal software As String, ByVal ordernumber As Integer) As String
    '' Range of the ordernumber: 0 .. 32767
    Dim i As Integer = ordernumber
    ' Values outside 0..32767 fall back to 0; 32767 is the largest number three 5-bit symbols can
    ' hold.
    If i < 0 Then i = 0
    If i > 32767 Then i = 0
    Dim res As String
    res = "3" + reggen3_Int2Code(i, 3)
    res += reggen3_Encode(reggen3_CleanCode(software) + ":" + reggen3_CleanCode(regname))
    ' Indexes 18..24 repeat digest symbols 4, 5, 12, 10, 8, 6 and 2, so the software text always
    ' starts at index 25.
    res += res(4) + res(5)
    res += res(12) + res(10) + res(8) + res(6) + res(2)
    res += reggen3_CleanCode(software)
    Return res
  End Function

  Friend Function reggen3_Check(ByVal regstr As String, ByRef prefix As String, ByRef mods As String, ByRef liccnt As Integer) As Boolean
    Dim res(-1) As String
    Dim regcode As String
    Dim regcheck As String
    Dim regname As String
    Dim software As String
    prefix = ""
    mods = ""
    liccnt = 0
    If regstr Is Nothing Then Return False
    res = Split(regstr, ":", 2)
    If res.Length < 2 Then Return False
    regcheck = reggen3_CleanCode(res(0))
    regname = reggen3_CleanCode(res(1))
    ' 25 fixed symbols plus at least three software characters, which the prefix needs.
    If regcheck.Length < 28 Then Return False  ' reject
    software = regcheck.Substring(25)
    If regcheck(0) <> "3" Then Return False
    ' Only the 14-symbol digest is compared; the order number never enters the digest, so 0 is
    ' passed.
    If regcheck.Substring(4, 14) <> reggen3_CreateCode(regname, software, 0).Substring(4, 14) Then Return False
    regcode = regcheck.Substring(25)
    prefix = Left(regcode, 3)
    mods = Mid(regcode, 4, 1)
    ' Example: software tail "ABCX25" gives prefix "ABC", mods "X" and liccnt 25; Val yields 0
    ' when nothing follows.
    liccnt = Val(Mid(regcode, 5))
    Return True  'OK!
  End Function

  Friend Function reggen3_Orderno(ByVal regstr As String) As Integer
    Dim regcheck As String
    regcheck = reggen3_CleanCode(regstr)
    ' Cleaned symbols 2..4 hold the order number written by reggen3_Int2Code.
    Return reggen3_Code2Int(Mid(regcheck, 2, 3))
  End Function

  Private Function reggen3_Code2Int(ByVal code As String) As Integer
    Dim i As Integer
    Dim val As Integer = 0
    For i = 1 To Len(code)
      ' Example: 40 is written as "P4F" and decodes as (0*32+1)*32+8 = 40.
      val = val * 32 + reggen3_ValueCd(Mid(code, i, 1))
    Next i
    Return val
  End Function

  Private Function reggen3_Int2Code(ByVal value As Integer, ByVal digits As Integer) As String
    Dim i As Integer
    Dim res As String = ""
    For i = 1 To digits
      ' Each new digit is prepended, so the most significant ends up leftmost; bits beyond
      ' 5*digits are dropped.
      res = reggen3_CodeArr(value Mod 32) + res
      value = value \ 32
    Next i
    Return res
  End Function

  Private Function reggen3_CleanCode(ByVal code As String) As String
    Dim i As Integer
    Dim res As String
    Dim ucode As String
    res = ""
    ucode = UCase(code)
    Dim c As Char
    For i = 1 To Len(ucode)
      c = Mid(ucode, i, 1)
      If (c >= "A" And c <= "Z") Or (c >= "0" And c <= "9") Then
        res += Mid(ucode, i, 1)
      End If
    Next i
    Return res
  End Function

  Private Function reggen3_ValueCd(ByVal codechar As String) As Integer
    ' For codechar = "A() to "9"
    Dim i As Integer

    ' The table holds 36 distinct symbols, and the last four map to 0..3 via Mod 32. A symbol that
    ' is not found leaves i at 0 after the loop, giving 0, the same as "P" at index 0.
    For i = 35 To 1 Step -1
      If codechar = reggen3_CodeArr(i) Then Exit For
    Next i

    Return (i) Mod 32
  End Function

  Private Function reggen3_Code(ByVal value As Integer) As String
    Return reggen3_CodeArr(value Mod 32)
  End Function

  Private Function reggen3_Encode(ByVal regstr As String) As String
    Dim saltword As String = "9dh2085h"
    Dim hashstr As String = "llk2" + saltword + "ak8f" + regstr

    ' Hashfunktion MD5 von CryptoService ist installiert (ab Windows 2000)
    Dim res As String = ""

    Dim byteEncoding As System.Text.Encoding = System.Text.Encoding.ASCII
    ' The MD5 hash of the ASCII bytes becomes 32 lowercase hex digits.
    Dim msgbytes() As Byte = byteEncoding.GetBytes(hashstr.ToCharArray)
    Dim Md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
    Dim Hash() As Byte = Md5.ComputeHash(msgbytes)
    Dim hashbyte As Byte
    For Each hashbyte In Hash
      res += hashbyte.ToString("x2")
    Next hashbyte
    res = res.ToLower()

    Dim resbitcnt As Integer = 0
    Dim val2 As Integer = 0
    Dim regcode As String = ""
    While res <> ""
      Do While resbitcnt < 5 And res <> ""
        ' val: "0".."9","a".."f" --> 0..15
        Dim val As Integer = Asc(res(0))
        If val >= Asc("a") Then
          val = val - Asc("a") + 10
        Else
          val = val - Asc("0")
        End If
        ' Hex digits are packed low-first into val2 at bit offset resbitcnt until at least 5 bits
        ' are pending. Each pass consumes one or two digits, so at least 16 symbols come out
        ' before the result is cut to 14.
        val2 = val2 + (val << resbitcnt)
        resbitcnt = resbitcnt + 4
        res = res.Substring(1)
      Loop
      regcode += reggen3_Code(val2 Mod 32)
      resbitcnt = resbitcnt - 5
      val2 = val2 >> 4
    End While
    regcode = regcode.Substring(0, 14)
    Return regcode
  End Function

End Module
