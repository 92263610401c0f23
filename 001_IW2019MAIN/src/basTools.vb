Imports System.Text.RegularExpressions
Imports System.Security.Cryptography

Module basTools
  'DESCRIPTION:   MD5Sum: Calculates the MD5 hash value of the given string (e.g. Password)
  '               https://www.codeproject.com/Articles/34685/Using-System-Security-Cryptography-for-MD-Hash-Com
  '               https://support.microsoft.com/en-us/help/321228/programmatically-calculating-an-md5-hash-value-for-a-file
  'in:            str as string
  'out:           string (hex code) 
  Friend Function md5sum(ByVal str As String) As String
    Dim hash As Byte()
    Dim plainbytes As Byte()
    Dim MD5 = New MD5CryptoServiceProvider
    plainbytes = System.Text.Encoding.ASCII.GetBytes(str)
    hash = MD5.ComputeHash(plainbytes)
    Return BitConverter.ToString(hash).Replace("-", "").ToLower
  End Function

  Friend Function md5sumb(ByVal FileOrText As Byte()) As String
    Dim hash As Byte()
    Dim MD5 = New MD5CryptoServiceProvider
    hash = MD5.ComputeHash(FileOrText)
    Return BitConverter.ToString(hash).Replace("-", "").ToLower
  End Function

  'DESCRIPTION:   AppPath: returns the absolute APPLICATION path
  '               Use AppPath instead of OpenDatabase(app.path & "\ascdb.mdb")
  'in:            RelativePath       relative application path (default: <no path>)
  'out:           string
  Friend Function AppPath(Optional ByVal RelativePath As String = "") As String
    On Error Resume Next
    Return AppDomain.CurrentDomain.BaseDirectory + "\" + RelativePath
  End Function

  'DESCRIPTION:   DataGrid_LoadDataTable: fills a DataGrid with the given DataTable contents
  '               assumption: DataGrid must be empty
  'in:            dg                 DataGrid
  '               dt                 DataTable
  'out:           -
  Friend Sub DataGrid_LoadDataTable(ByVal dg As System.Windows.Forms.DataGrid, ByVal dt As DataTable)
    Dim col As System.Data.DataColumn
    Dim cs As System.Windows.Forms.DataGridTableStyle
    Dim colw As Integer  'column width
    Dim ts As System.Windows.Forms.DataGridTextBoxColumn

    If dt Is Nothing Then
      dg.TableStyles.Clear()
      dg.DataSource = Nothing
    Else
      colw = 0
      If dt.Columns.Count > 0 Then colw = CInt((dg.Width - dg.RowHeaderWidth - 24) / dt.Columns.Count)
      If colw < 40 Then colw = 40
      cs = New System.Windows.Forms.DataGridTableStyle
      For Each col In dt.Columns
        ts = New System.Windows.Forms.DataGridTextBoxColumn
        With ts
          .MappingName = col.ColumnName
          .HeaderText = col.ColumnName
          .Width = colw
          .NullText = ""
        End With
        cs.GridColumnStyles.Add(ts)
      Next col
      cs.AllowSorting = dg.AllowSorting
      cs.ReadOnly = dg.ReadOnly
      dg.TableStyles.Clear()  'NOTE: only one table style allowed
      dg.TableStyles.Add(cs)
      dg.DataSource = dt
    End If
  End Sub

  'DESCRIPTION:   RegexFromFormula: returns a (compiled) regex type
  'in:            formula              regexp formula as string
  '               regexfieldno         field no (the outer-most definition "()" is zero).
  'out:           function             regex
  Friend Function RegexFromFormula(ByVal formula As String, ByRef regexfieldno As Integer, ByVal compiled As Boolean) As Regex
    If Len(formula) = 0 Or formula Is Nothing Then Return Nothing
    If Left(formula, 1) = "/" And InStr(2, formula, "/") > 0 Then
      ' "  /MAIN_AREA/m1  " --> m1 ... /---/ str: "Area"
      Dim i As Integer
      Dim delimptr As Integer
      Dim c As Char
      Dim regex_ As String
      Dim regex_fl As RegexOptions

      regexfieldno = 0

      delimptr = InStr(2, formula, "/")
      regex_ = Mid(formula, delimptr + 1)

      regex_fl = RegexOptions.None
      If compiled Then regex_fl = RegexOptions.Compiled

      For i = 2 To delimptr - 1
        c = UCase(Mid(formula, i, 1))
        If c = "I" Then regex_fl = regex_fl Or RegexOptions.IgnoreCase
        If c = "M" Then regex_fl = regex_fl Or RegexOptions.Multiline
        If c = "S" Then regex_fl = regex_fl Or RegexOptions.Singleline
        If c >= "0" And c <= "9" Then regexfieldno = regexfieldno * 10 + Val(c)
      Next i

      Return New Regex(regex_, regex_fl)
    End If
    Return Nothing
  End Function

  'DESCRIPTION:   RegexSubstring: returns a substring as a result of a regex match
  'in:            regex                regex as defined by RegexFromFormula() funct.
  '               fieldno              field no (the outer-most definition "()" is zero).
  'out:           function             substring
  Friend Function RegexSubstring(ByRef regex As Regex, ByVal fieldno As Integer, ByVal str As String) As Object
    Dim tck As System.Text.RegularExpressions.Match
    Try
      tck = regex.Match(str)
      Return tck.Groups(fieldno).Value
    Catch ex As Exception
      Return DBNull.Value
    End Try
  End Function

  'DESCRIPTION:   ComboBoxAssoc_Init: Initializes a combobox with key-value associations
  '               KEY:      key expression data type
  '               VALUE:    data type must be a string
  'in:            combo                combobox
  '               value                initial key value
  '               keys()               key vector
  '               values()             value vector
  'out:           -
  Friend Sub ComboBoxAssoc_Init(ByRef combo As ComboBox, ByVal value As Object, ByVal keys As Object(), ByVal values As String())
    Dim i As Integer

    combo.Tag = New ArrayList
    For i = 0 To UBound(keys)
      combo.Tag.Add(New System.Collections.DictionaryEntry(keys(i), values(i)))
    Next i
    With combo
      .DataSource = .Tag
      .DisplayMember = "Value"
      .ValueMember = "Key"
    End With
    ComboBoxAssoc_SetKey(combo, value)
  End Sub

  'DESCRIPTION:   ComboBoxAssoc_GetKey: Returns the current KEY value from a combobox
  '               It assumes a ComboBoxAssoc_Init() was performed.
  'in:            combo                combobox
  'out:           key value
  Friend Function ComboBoxAssoc_GetKey(ByRef combo As ComboBox) As Object
    Dim entry As System.Collections.DictionaryEntry
    entry = combo.SelectedItem
    Return entry.Key
  End Function

  'DESCRIPTION:   ComboBoxAssoc_SetKey: Finds k/v association with the given key,
  '               sets it as selected and returns True ('false if not found).
  'in:            combo                combobox
  '               value                key value
  'out:           boolean              True: success, False: failure
  Friend Function ComboBoxAssoc_SetKey(ByRef combo As ComboBox, ByVal value As Object) As Boolean
    Dim entry As System.Collections.DictionaryEntry

    For Each entry In combo.Tag
      If entry.Key = value Then
        combo.SelectedItem = entry
        Return True
      End If
    Next

    Return False
  End Function

  'DESCRIPTION:   ArrayIndex_Swap: Swaps the arr[i] element with arr[j]
  'in:            arri                 first array element in the arry passed by ref
  '               arrj                 second array element in the arry passed by ref
  'out:           function             True on OK, False on failure
  Friend Function ArrayIndex_Swap(ByRef arr() As Object, ByVal i As Integer, ByVal j As Integer) As Boolean
    Dim s As Object
    Try
      If arr Is Nothing Then Return False
      If i < 0 Or i >= arr.Length Or j < 0 Or j >= arr.Length Then Return False
      s = arr(i)
      arr(i) = arr(j)
      arr(j) = s
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function

  'DESCRIPTION:   ArrayItem_Swap: Swaps the arri value with arrj value  - EXPERIMENTAL -
  'in:            arri                 first array element in the arry passed by ref
  '               arrj                 second array element in the arry passed by ref
  'out:           function             True on OK, False on failure
  Friend Function ArrayItem_Swap(ByRef arr() As Object, ByRef arri As Object, ByRef arrj As Object) As Boolean
    Try
      Return ArrayIndex_Swap(arr, Array.IndexOf(arr, arri), Array.IndexOf(arr, arrj))
    Catch ex As Exception
      Return False
    End Try
  End Function

  'DESCRIPTION:   ArrayItem_DragDrop: Drag-and-drop values inside the array - EXPERIMENTAL -
  'in:            arri                 first array element in the arry passed by ref
  '               arrj                 second array element in the arry passed by ref
  '               deltaindex           offset position (e.g. -1 or +1)
  'out:           function             True on OK, False on failure
  Friend Function ArrayItem_DragDrop(ByRef arr() As Object, ByRef arri As Object, ByRef arrj As Object, ByVal deltaindex As Integer) As Boolean
    Dim idxi, idxj, i As Integer
    If arr Is Nothing Then Return False
    'Step 1. Set to empty: arri (deleting)
    idxi = Array.IndexOf(arr, arri)
    For i = idxi To arr.Length - 2
      arr(i) = arr(i + 1)
    Next i
    arr(arr.Length - 1) = Nothing
    'Step 2. Shift up deltaindex: arrj (inserting)
    idxj = Array.IndexOf(arr, arrj) + deltaindex
    If idxj < 0 Then idxj = 0
    If idxj >= arr.Length Then idxj = arr.Length - 1
    For i = arr.Length - 2 To idxj Step -1
      arr(i + 1) = arr(i)
    Next i
    'Step 3. Assign value
    arr(idxj) = arri
    Return True
  End Function

  'DESCRIPTION:   GetFilePart: returns a part of the filename P=path, F=name, E=extension
  'in:            filename             absFilename
  'out:           string (part)
  Friend Function GetFilePart(ByVal FileName As String, ByVal part As String) As String
    Dim fName, fPath As String
    Dim p As Integer
    p = Len(FileName)
    Do While p >= 1
      If Mid(FileName, p, 1) = "\" Then Exit Do
      p = p - 1
    Loop
    fPath = Left(FileName, p)
    fName = Mid(FileName, p + 1)

    Dim fExt As String
    p = Len(fName)
    Do While p >= 1
      If Mid(fName, p, 1) = "." Then Exit Do
      p = p - 1
    Loop
    If p > 0 Then
      fExt = Mid(fName, p)
      fName = Mid(fName, 1, p - 1)
    Else
      fExt = "."
    End If

    If UCase(Mid(part, 1, 1)) = "P" Then Return fPath
    If UCase(Mid(part, 1, 1)) = "F" Then Return fName
    If UCase(Mid(part, 1, 1)) = "E" Then Return fExt
    Return Nothing
  End Function

  'DESCRIPTION:   unfriendly_delim: translates the User friendly delimiters to a standard value
  '               EXAMPLES: "{SPACE} {TAB}" --> " ~t"
  'in:            delim
  'out:           string: corresponding unfriendly delimiters
  Friend Function unfriendly_Delim(ByRef Delim_FR As String) As String
    On Error Resume Next
    Dim delim_un, v, d As String
    delim_un = ""
    If Len(Delim_FR) > 0 And InStr(Delim_FR, "{") = 0 Then Return Delim_FR
    If Len(Delim_FR) = 0 Then Return ""

    v = Delim_FR
    Do While Len(v) <> 0
      Dim p As Integer
      If Left(v, 1) <> "{" Then  'normal string
        p = InStr(v, "{")
        If p > 0 Then
          delim_un += Left(v, p - 1)
          v = Mid(v, p)
        Else
          delim_un += v
          v = ""
        End If
      Else
        p = InStr(v, "}")
        If p Then
          d = UCase(Trim(Mid(v, 2, p - 2)))
          v = Mid(v, p + 1)
        Else
          d = UCase(Trim(Mid(v, 2)))
          v = ""
        End If
        Select Case d
          Case "TAB"
            delim_un += vbTab
          Case "SPACE"
            delim_un += " "
          Case "NULL"
            delim_un += Chr(0)
          Case "COMMA"
            delim_un += ","
          Case "NONE"
            delim_un &= ""
          Case "DBLQUOTE", "DQUOTE"
            delim_un += """"
          Case "SGLQUOTE", "SQUOTE"
            delim_un += "'"
          Case "COLON"
            delim_un += ":"
          Case "SEMICOLON"
            delim_un += ";"
          Case "NEWLINE"
            delim_un += vbCrLf
          Case "CR"
            delim_un += vbCr
          Case "LF"
            delim_un += vbLf
          Case Else  '{##} chr(##)
            delim_un += Chr(Val(d))
        End Select
      End If
    Loop
    Return delim_un
  End Function

  'DESCRIPTION:   IW_ExpandEnviron: similar to "Expand Environment Strings" but for I14 string values
  '               It supports the syntax: %%, %VAR% and I14 variables.
  'in:            s
  'out:           expanded s
  Friend Function IW_ExpandEnviron(ByRef s As String) As String
    Dim p, q As Integer
    Dim env As String

    p = 1
    Do
      p = InStr(p, s, "%")
      If p = 0 Then Exit Do
      p = p + 1

      If Mid(s, p, 1) = "%" Then     'special case '%%'
        s = Left(s, p - 1) + Mid(s, p + 1)
        p = p  'no change
        Continue Do
      End If

      q = InStr(p, s, "%")
      If q <= 0 Then
        p = p 'no change
        Continue Do
      End If

      env = Environ(Mid(s, p, q - p))
      s = Left(s, p - 2) + env + Mid(s, q + 1)
      p = p - 1 + Len(env)
    Loop

    Return s
  End Function

  'DESCRIPTION:   Gets the contents | text from a given url. (e.g. http://www.google.com)
  '               https://msdn.microsoft.com/en-us/library/system.net.webrequest(v=vs.110).aspx
  'in:            url
  'out:           "" | text
  Friend Function HttpRead(url As String) As String
    Dim res As String = ""

    Dim ResponseStream As System.IO.Stream = Nothing
    Dim objResponse As System.Net.WebResponse = Nothing
    Try
      Dim objRequest As System.Net.HttpWebRequest
      objRequest = System.Net.WebRequest.Create(url)
      objRequest.UserAgent = "I11"
      objRequest.Accept = "text/xml,application/xml,application/xhtml+xml,text/html;q=0.9,text/plain;q=0.8,image/png,*/*;q=0.5"
      objResponse = objRequest.GetResponse()
      ResponseStream = objResponse.GetResponseStream()
      Dim sr As System.IO.StreamReader = New System.IO.StreamReader(ResponseStream)
      res = sr.ReadToEnd()
    Catch ex As Exception
      res = ""
    Finally
      If ResponseStream IsNot Nothing Then ResponseStream.Close()
      If objResponse IsNot Nothing Then objResponse.Close()
    End Try

    Return res
  End Function

End Module
