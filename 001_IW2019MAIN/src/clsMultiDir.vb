Imports System.IO

''' <summary>
''' Walks the source files of a model. The source may be one file, a folder mask such as
''' "C:\in\*.txt", or several of these separated by line breaks (as Dialog_SourceFile returns a
''' multiple pick).
''' </summary>
Friend Class clsMultiDir

  Private m_Files As New List(Of String)
  Private m_Index As Integer = 0

  ''' <summary>
  ''' With a source it lists the files and returns the first; with "" it returns the next. Returns
  ''' "" when there are no more. A mask lists the matching files of its folder in name order, and
  ''' with "-r " in front (as the whole-file dialog's help says) those of its subfolders too; a
  ''' plain name is listed as it is, so a missing file is still reported by the import.
  ''' </summary>
  Friend Function MultiDir(ByVal source As String) As String
    If source <> "" Then
      m_Files.Clear()
      m_Index = 0
      For Each item As String In Split(Replace(source, vbCrLf, vbLf), vbLf)
        item = Trim(item)
        If item = "" Then Continue For
        Dim recurse As Boolean = LCase(Left(item, 3)) = "-r "
        If recurse Then item = Trim(Mid(item, 4))
        If item.IndexOfAny(New Char() {"*"c, "?"c}) >= 0 Then
          Dim p As Integer = Math.Max(item.LastIndexOf("\"c), item.LastIndexOf("/"c))
          Dim dir As String = IIf(p >= 0, item.Substring(0, p + 1), "")
          Dim found As New List(Of String)
          Try
            Dim root As String = IIf(dir = "", "." & Path.DirectorySeparatorChar, dir)
            For Each f As String In Directory.GetFiles(root, item.Substring(p + 1), IIf(recurse, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly))
              found.Add(dir & IIf(recurse, f.Substring(root.Length), Path.GetFileName(f)))
            Next
          Catch ex As Exception
          End Try
          found.Sort(StringComparer.OrdinalIgnoreCase)
          m_Files.AddRange(found)
        Else
          m_Files.Add(item)
        End If
      Next
    End If
    If m_Index >= m_Files.Count Then Return ""
    m_Index += 1
    Return m_Files(m_Index - 1)
  End Function

  Friend ReadOnly Property FileCount() As Integer
    Get
      Return m_Files.Count
    End Get
  End Property

  ''' <summary>
  ''' 1-based number of the file last returned.
  ''' </summary>
  Friend ReadOnly Property FileIndex() As Integer
    Get
      Return m_Index
    End Get
  End Property

End Class
