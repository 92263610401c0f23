' Pulls text out of a PDF one line at a time through the native pdftotext library, calling the
' 32-bit or 64-bit DLL to match the process. pdf_OpenFile opens the document and loads page 1.
' Each pdf_LoadFieldOfNextLine call then returns the next line, moves to the next page when a page
' runs out, and marks page breaks and the end of the document. Page text is written into pdf_Buf
' and read back through a MemoryStream and BinaryReader over that same array. Failures are
' reported through the caller's error delegate.
Imports System.Runtime.InteropServices
Imports System.Text

Friend Class pdfClass

    ''' <summary>
    ''' Holds 1,000,001 bytes (indexes 0 to 1000000). Every page's text lands here and replaces the
    ''' previous page.
    ''' </summary>
    Friend pdf_Buf(1000000) As Byte

    ' PDF file attributes    
    Private Declare Function xpdfOpen32 Lib "pdftotext32.dll" Alias "xpdfOpen" (ByVal pdf As String) As Integer
    Private Declare Function xpdfGetInfo32 Lib "pdftotext32.dll" Alias "xpdfGetInfo" (ByVal buf As Byte(), ByVal bufSize As Integer) As Integer
    Private Declare Function xpdfGetPageCount32 Lib "pdftotext32.dll" Alias "xpdfGetPageCount" () As Integer
    Private Declare Function xpdfGetPageText32 Lib "pdftotext32.dll" Alias "xpdfGetPageText" (ByVal pageno As Integer, ByVal fixedPitch As Integer, ByVal buf As Byte(), ByVal bufSize As Integer) As Integer
    Private Declare Function xpdfClose32 Lib "pdftotext32.dll" Alias "xpdfClose" () As Integer

    Private Declare Function xpdfOpen64 Lib "pdftotext64.dll" Alias "xpdfOpen" (ByVal pdf As String) As Integer
    Private Declare Function xpdfGetInfo64 Lib "pdftotext64.dll" Alias "xpdfGetInfo" (ByVal buf As Byte(), ByVal bufSize As Integer) As Integer
    Private Declare Function xpdfGetPageCount64 Lib "pdftotext64.dll" Alias "xpdfGetPageCount" () As Integer
    Private Declare Function xpdfGetPageText64 Lib "pdftotext64.dll" Alias "xpdfGetPageText" (ByVal pageno As Integer, ByVal fixedPitch As Integer, ByVal buf As Byte(), ByVal bufSize As Integer) As Integer
    Private Declare Function xpdfClose64 Lib "pdftotext64.dll" Alias "xpdfClose" () As Integer

    ''' <summary>
    ''' IntPtr.Size is 8 only in a 64-bit process, so this picks the DLL whose bitness matches.
    ''' </summary>
    Private Shared ReadOnly Is64 As Boolean = (IntPtr.Size = 8)


    Private m_ErrorMessageDelegate As iwiBase_Feeder.iwiFeeder_ErrorMessageDelegate
    Private pdf_FileName As String = Nothing
    Private pdf_FixedPitch As Integer
    Private pdf_PageNo As Integer
    Private pdf_PageCount As Integer
    Private pdf_PageLines() As String
    Private pdf_PageLineNo As Integer
    Private pdf_PageLineCount As Integer
    Private pdf_ms As IO.MemoryStream
    Private pdf_br As IO.BinaryReader

    Friend Function pdf_OpenFile(ByVal filename As String, ByVal PdfCharSpacing As Single, ByVal ErrorMessageDelegate As iwiBase_Feeder.iwiFeeder_ErrorMessageDelegate) As Boolean
        ' Open PDF file
        Dim result As Integer
        ' Ends any earlier native session before a new open; pdf_CloseFile does nothing when no
        ' file is open.
        pdf_CloseFile()
        pdf_FileName = filename
        m_ErrorMessageDelegate = ErrorMessageDelegate
        ' The stream wraps pdf_Buf itself, so it sees whatever each later page-text call writes
        ' there.
        pdf_ms = New IO.MemoryStream(pdf_Buf)
        pdf_br = New IO.BinaryReader(pdf_ms, System.Text.Encoding.GetEncoding(1252))
        pdf_PageNo = 0
        ' Spacing is scaled by ten. Zero or negative gives -1, values from 1 to 9 are raised to
        ' 10, and 1.25 gives CInt(12.5), which is 12 because CInt rounds halves to even.
        pdf_FixedPitch = CInt(PdfCharSpacing * 10)
        If pdf_FixedPitch <= 0 Then pdf_FixedPitch = -1
        If pdf_FixedPitch > 0 And pdf_FixedPitch < 10 Then pdf_FixedPitch = 10
        If Is64 Then
            result = xpdfOpen64(filename)
        Else
            result = xpdfOpen32(filename)
        End If
        If result <> 0 Then
            m_ErrorMessageDelegate.Invoke(g_Text("warnFileOpen", {filename}) & " pdfOpen exit code=" & result)
            Return False
        End If

        If Is64 Then
            result = xpdfGetPageCount64()
        Else
            result = xpdfGetPageCount32()
        End If
        ' A document that reports zero pages is treated as an open failure and closed again.
        If result <= 0 Then
            m_ErrorMessageDelegate.Invoke(g_Text("warnFileOpen", {filename}) & " pdfPageCount exit code=" & result)
            pdf_CloseFile()
            Return False
        End If
        pdf_PageCount = result
        Return pdf_LoadNextPage()
    End Function


    Private Function pdf_LoadNextPage() As Boolean
        Dim result As Integer
        ' Page numbers start at 1; pdf_OpenFile resets the counter to 0, so the first call loads
        ' page 1.
        pdf_PageNo += 1
        ' Running past the last page closes the file, and the False result tells the caller the
        ' document is finished.
        If pdf_PageNo > pdf_PageCount Then
            pdf_CloseFile()
            Return False
        End If
        If Is64 Then
            result = xpdfGetPageText64(pdf_PageNo, pdf_FixedPitch, pdf_Buf, pdf_Buf.Length)
        Else
            result = xpdfGetPageText32(pdf_PageNo, pdf_FixedPitch, pdf_Buf, pdf_Buf.Length)
        End If
        ' A page that fails is reported but left empty, and True is still returned so reading goes
        ' on with the next page.
        If result <> 0 Then
            m_ErrorMessageDelegate.Invoke(g_Text("warnFileOpen", {pdf_FileName}) & " pdfGetPageText page number=" & pdf_PageNo & " exit code=" & result)
            pdf_PageLines = Nothing
            pdf_PageLineNo = 0
            pdf_PageLineCount = 0
            Return True
        End If
        pdf_ms.Seek(0, IO.SeekOrigin.Begin)
        ' ReadString reads a length-prefixed string from the start of the buffer. Splitting on CR
        ' yields the page lines.
        pdf_PageLines = pdf_br.ReadString().Split(vbCr)
        pdf_PageLineNo = 0
        pdf_PageLineCount = pdf_PageLines.Length
        Return True
    End Function

    Friend Function pdf_LoadFieldOfNextLine(ByVal MaxFields As Integer) As Object()
        Dim ss(0) As String
        If pdf_PageLineNo >= pdf_PageLineCount Then
            ' no more lines in page, try next page
            If pdf_LoadNextPage() Then
                ' Form feed marks the page break; the new page's first line comes back on the next
                ' call.
                ss(0) = Chr(12)
            Else
                ' Nothing means the document is exhausted.
                ss(0) = Nothing
            End If
        Else
            ' return line
            Try
                ' Only trailing line feeds are removed.
                ss(0) = pdf_PageLines(pdf_PageLineNo).TrimEnd(vbLf)
            Catch ex As Exception
                ss(0) = ""
            End Try
            pdf_PageLineNo += 1
        End If
        Return ss
    End Function

    Private Sub pdf_CloseFile()
        ' Clearing pdf_FileName on close makes repeated closes harmless.
        If pdf_FileName Is Nothing Then Exit Sub
        If Is64 Then
            xpdfClose64()
        Else
            xpdfClose32()
        End If
        pdf_br = Nothing
        pdf_ms = Nothing
        pdf_FileName = Nothing
    End Sub


End Class
