''' <summary>
''' Program-wide helpers for message boxes, file names and the import stopwatch.
''' </summary>
Friend Module bas_Global

    ''' <summary>
    ''' True while a client runs without dialogs (ImportWizardSDK.App_Quiet): IW_MsgBx and g_MsgBx
    ''' then show nothing and return their default answer.
    ''' </summary>
    Friend IW_Quiet As Boolean

    ''' <summary>
    ''' MsgBox with the software name as title when Title is "". HelpContext is accepted for the
    ''' callers' sake and not used. In quiet mode no box is shown and DefaultResult comes back.
    ''' </summary>
    Friend Function IW_MsgBx(ByVal Prompt As String, Optional ByVal Style As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal HelpContext As Integer = 0, Optional ByVal Title As String = "", Optional ByVal DefaultResult As MsgBoxResult = MsgBoxResult.Ok) As MsgBoxResult
        If IW_Quiet Then Return DefaultResult
        If Title = "" Then Title = g_SoftwareName
        Return MsgBox(Prompt, Style, Title)
    End Function

    Friend Function g_MsgBx(ByVal Prompt As String, Optional ByVal Style As MsgBoxStyle = MsgBoxStyle.OkOnly) As MsgBoxResult
        Return IW_MsgBx(Prompt, Style)
    End Function

    Friend Function FileExists(ByVal fn As String) As Boolean
        Return System.IO.File.Exists(fn)
    End Function

    ''' <summary>
    ''' The folder part of a file name with its trailing separator ("" when there is none), like
    ''' GetFilePart(fn, "P") but accepting "/" as well as "\".
    ''' </summary>
    Friend Function FilePathOnly(ByVal fn As String) As String
        Return Left(fn, InStrRev(Replace(fn, "/", "\"), "\"))
    End Function

    ''' <summary>
    ''' Makes path the current folder (drive included). "" and any error leave it unchanged.
    ''' </summary>
    Friend Sub ChPath(ByVal path As String)
        On Error Resume Next
        If path <> "" Then ChDir(path)
    End Sub

    ''' <summary>
    ''' CStr that gives "" for Nothing and DBNull.
    ''' </summary>
    Friend Function cstr1(ByVal o As Object) As String
        If o Is Nothing OrElse IsDBNull(o) Then Return ""
        Return CStr(o)
    End Function

#Region "StopWatch"
    Private m_StopWatch As New Stopwatch

    ''' <summary>
    ''' Starts timing from zero.
    ''' </summary>
    Friend Sub StopWatch_ResetStart()
        m_StopWatch.Restart()
    End Sub

    ''' <summary>
    ''' Starts or resumes timing without clearing the time already counted.
    ''' </summary>
    Friend Sub StopWatch_Start()
        m_StopWatch.Start()
    End Sub

    ''' <summary>
    ''' Pauses timing and returns the seconds counted, at least 1, as callers divide by it (also
    ''' with \, which rounds the divisor to a whole number).
    ''' </summary>
    Friend Function StopWatch_Stop() As Double
        m_StopWatch.Stop()
        Return Math.Max(m_StopWatch.Elapsed.TotalSeconds, 1)
    End Function

    ''' <summary>
    ''' The seconds counted so far, at least 1, as text; timing goes on.
    ''' </summary>
    Friend Function StopWatch_Lap() As String
        Return CStr(Math.Max(m_StopWatch.Elapsed.TotalSeconds, 1))
    End Function
#End Region

End Module
