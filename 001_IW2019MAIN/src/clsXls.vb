''' <summary>
''' The Excel application the Excel input and output drive, and opening a file with the desktop's
''' own program.
''' </summary>
Friend Class clsXls
    Private m_App As Object

    ''' <summary>
    ''' The Excel application, late-bound: the host when running as an Excel add-in, otherwise one
    ''' made with CreateObject("Excel.Application") on first use. Nothing when Excel can't be had.
    ''' </summary>
    Friend Function App() As Object
        If g_AddinAppExcel IsNot Nothing Then Return g_AddinAppExcel
        If m_App Is Nothing Then
            Try
                m_App = CreateObject("Excel.Application")
            Catch ex As Exception
                m_App = Nothing
            End Try
        End If
        Return m_App
    End Function

    ''' <summary>
    ''' Opens the file with the program the desktop has for it (basURL.Url_Open); nothing happens
    ''' where there is none.
    ''' </summary>
    Friend Sub ShellExec(ByVal path As String)
        Try
            Url_Open(path)
        Catch ex As Exception
        End Try
    End Sub
End Class

Friend Module basXls
    Friend g_Xls As New clsXls
End Module
