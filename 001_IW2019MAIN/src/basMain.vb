''' <summary>
''' The start of the program: "IW2019MAIN [model.iwm] [/go]". A model file name opens that model in
''' the main window; /go (or -go) shows the window, runs the import and ends with its result (0 OK,
''' 1 warnings, 2 failed or no model, 3 cancelled).
''' </summary>
Friend Module basMain

  <STAThread()> _
  Friend Sub Main(ByVal args() As String)
    Application.EnableVisualStyles()
    Environment.ExitCode = CmdLine_Run(args)
  End Sub

  Friend Function CmdLine_Run(ByVal args() As String) As Integer
    Dim fn As String = Nothing, go As Boolean
    Dim errstr As String = CmdLine_Parse(args, fn, go)
    If errstr IsNot Nothing Then
      IW_MsgBx(errstr)
      Return 2
    End If
    SW_ClientType = SW_ClientTypeEnum.Standalone
    Dim impwiz As New ImportWizardSDK
    If fn IsNot Nothing Then
      errstr = impwiz.Model_Open_errstr(fn)
      If errstr IsNot Nothing Then IW_MsgBx(errstr)
    End If
    If Not go Then
      impwiz.Dialog_Main()
      Return 0
    End If
    Dim frm As New frmMain
    frm.Init(impwiz)
    Return frm.ShowGo()
  End Function

  ''' <summary>
  ''' Splits the arguments into the model file and the run switch. A switch starts with "-", or with
  ''' "/" when no other "/" or "." follows (so "/home/u/m.iwm" is a file). Returns the message for an
  ''' unknown switch, else Nothing.
  ''' </summary>
  Friend Function CmdLine_Parse(ByVal args() As String, ByRef fn As String, ByRef go As Boolean) As String
    For Each a As String In args
      If Left(a, 1) = "-" Or (Left(a, 1) = "/" And InStr(2, a, "/") = 0 And InStr(a, ".") = 0) Then
        If UCase(Mid(a, 2)) <> "GO" Then Return g_Text("CmdLineErrSwitch", a)
        go = True
      Else
        fn = a
      End If
    Next
    Return Nothing
  End Function

End Module
