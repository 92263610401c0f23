Imports System.Net
Imports System.IO
Imports System.Text
Imports IW2019MAIN.basSW


Friend Class frmSWCheckTimeLicense
	Inherits System.Windows.Forms.Form

    Private Const SALT As String = "SALT_PLACEHOLDER"
	Private Const TIMEOUT As Integer = 30000
	Private Const URL_PREFIX As String = "http://license.vendor.example/com/tlic.php?b="
    ''' <summary>
    ''' m_regstr is set by _CheckTimeLicense before the worker starts. m_TimeLicSeconds is the
    ''' result: CheckTlic resets it to 0 on every attempt, and only an OK reply with a positive
    ''' second count sets it.
    ''' </summary>
    Dim m_regstr As String
	Dim m_TimeLicSeconds As Integer

    Friend Sub New()
        InitializeComponent()
    End Sub

	''' <summary>
	''' Every status message also stops the timer and hides the progress bar, so showing a result
	''' ends the progress animation.
	''' </summary>
	Private Sub ResultText(msg As String)
		txtResult.Text = msg
		Timer1.Enabled = False
		ProgressBar1.Visible = False
	End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub
	''' <summary>
	''' The Static instance means one form is reused by every call. The worker starts before
	''' ShowDialog blocks, and the seconds are read after the dialog closes. Closing comes from
	''' Cancel or from an OK reply in CheckTlic.
	''' </summary>
	Friend Shared Function _CheckTimeLicense(ByVal regstr As String) As Integer
        Static Dlg As New frmSWCheckTimeLicense
        Dlg.m_regstr = regstr
        Dlg.StartWorkerThread()
		Dlg.ShowDialog()
		Return Dlg.m_TimeLicSeconds
	End Function
	Private Sub StartWorkerThread()
		cmdRetry.Enabled = False
        ResultText("Validating time license online. Please wait, this might take a couple of minutes...." & vbCrLf & vbCrLf & "At this time an internet connection is established to validate your time limited license. Please make sure your firewall settings allow this. Import Wizard starts as soon as your license is validated. Press Cancel to skip online validation and continue unregistered.")
		m_ProgressCnt = 0
		ProgressBar1.Value = 0
		ProgressBar1.Visible = True
		Timer1.Interval = 500
		Timer1.Enabled = True
		Me.Refresh()
		' The check runs on a background thread so the modal dialog stays responsive. IsBackground
		' keeps the thread from holding the process open.
		Dim mThread As New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf Workerthread))
		mThread.IsBackground = True
		mThread.Start()
	End Sub
	''' <summary>
	''' The validation server is tried first. Only when no answer arrives at all (False) is general
	''' connectivity tested, followed by two more tries. Success and server-reported outcomes exit
	''' early and leave Retry disabled.
	''' </summary>
	Private Sub Workerthread()
		Dim utctime As String = Nothing
        If CheckTlic() Then Exit Sub
		If (CheckInternetConnection(utctime)) Then
			If (CheckTLic()) Then Exit Sub
			If (CheckTLic()) Then Exit Sub
			' The line pairs the Date header taken from the connectivity check with an MD5 of it
			' plus the salt, so the reported time can be checked later.
			ResultText("An internet connection is available but no connection could be established with the validation server. If you already activated your time license you can email this message (use copy and paste) to licensing@vendor.example and we will add the lost time to your account. Make sure to include the following line unmodified in your email:" + vbCrLf + ">>>" + utctime + ":" + md5sum(utctime & ":SALT_PLACEHOLDER") + "<<<")
		Else
			ResultText("No internet connection available to verify your time limited license. Click Cancel to continue unregistered, or click Retry to try connecting again.")
		End If
		cmdRetry.Enabled = True
		ProgressBar1.Value = 0
        Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' The buffer holds MaxNumBytes + 1 bytes. Reading continues at offset bytesRead until Read
    ''' returns 0, and the bytes are decoded as ASCII. Any exception yields "".
    ''' </summary>
    Private Function HttpWebResponse_GetString(wres As HttpWebResponse, MaxNumBytes As Integer) As String
		Try
			Dim bytesRead As Integer = 0
            Dim wreceive(MaxNumBytes) As Byte
            While (True)
                Dim Size As Integer = wres.GetResponseStream().Read(wreceive, bytesRead, 1024 - bytesRead)
                If (Size = 0) Then Exit While
                bytesRead = bytesRead + Size
            End While
			Return System.Text.Encoding.ASCII.GetString(wreceive, 0, bytesRead)
		Catch ex As Exception
			Return ""
		End Try
    End Function
    ''' <summary>
    ''' Any exception returns False. A reply whose body lacks "google" still counts as connected,
    ''' but UtcTime stays "". Otherwise the Date header must be non-empty.
    ''' </summary>
    Private Function CheckInternetConnection(ByRef UtcTime As String) As Boolean
        ' check internet connection
        Try
            UtcTime = ""
            Dim wreq As System.Net.HttpWebRequest
            wreq = DirectCast(System.Net.WebRequest.Create("http://www.google.com/"), System.Net.HttpWebRequest)
            wreq.Timeout = TIMEOUT
            Try
                Dim wres As System.Net.HttpWebResponse = DirectCast(wreq.GetResponse(), System.Net.HttpWebResponse)

                ' get UTC Time string (used to check for internet time adjustmments)
                Dim GResult As String
                GResult = HttpWebResponse_GetString(wres, 1024)
                ' CompareMethod.Text makes the search case-insensitive, and InStr returns 0 when
                ' the text is not found.
                If (InStr(GResult, "google", CompareMethod.Text) = 0) Then
                    Return True
                Else
                    UtcTime = wres.GetResponseHeader("Date")
                    If UtcTime <> "" Then Return True
                End If
            Catch ex As System.Exception
            End Try
        Catch ex As System.Exception
        End Try
        Return False
    End Function
	Private Function CheckTlic() As Boolean
		Dim i As Integer
        Dim Orderno As Integer = basSWReggen3.reggen3_Orderno(m_regstr)

		' generate random string to for TLIC request
		Dim tstring As String
		Randomize()
		tstring = ""
		' Rnd is in [0,1), so 65 + Int(Rnd*26) spans 65..90, the letters A to Z. For example, Rnd
		' 0.5 gives 65 + 13 = 78, the letter N. The server must echo these letters back.
		For i = 1 To 8
            tstring = tstring & Chr(CInt(65 + Int(Rnd() * 26)))
		Next i
        ' For example, order number 12 and letters QWERTYUI give "30012:QWERTYUI", and the MD5 is
        ' appended after another colon.
        Dim request As String = CStr(Orderno + 30000) + ":" + tstring

		' append MD5 checksum to TLIC request
		Dim md5chk As String = md5sum(request + SALT)
		request = request + ":" + md5chk
		m_TimeLicSeconds = 0

		' send request to server
		Try
			Dim wreq As System.Net.HttpWebRequest = DirectCast(WebRequest.Create(URL_PREFIX + request), HttpWebRequest)
			wreq.Timeout = TIMEOUT

			' Timeouts, DNS failures and HTTP errors raised here fall to the outer Catch, and the
			' function returns False.
			Dim wres As System.Net.HttpWebResponse = DirectCast(wreq.GetResponse(), HttpWebResponse)
			Try
				Dim GResult As String = HttpWebResponse_GetString(wres, 1024)

				' invalid response
				If GResult Is Nothing Then
					ResultText("Received invalid response 500 from validation server. Click Retry to try again, or Cancel to continue unregistered.")
					Return True
				End If

				' invalid format
				Dim lResult() As String
				' A valid reply has at least five colon-separated fields: status, a text shown on
				' expiry, seconds, the echoed letters, and a checksum.
				lResult = Split(GResult, ":")
				If lResult Is Nothing Then
					ResultText("Received invalid response 501 from validation server. Click Retry to try again, or Cancel to continue unregistered.")
					Return True
				End If

				If UBound(lResult) < 4 Then
					ResultText("Received invalid response 502 from validation server. Click Retry to try again, or Cancel to continue unregistered.")
					Return True
				End If


				' tlic does not match
				If lResult(3) <> tstring Then
					ResultText("Received invalid response 503 from validation server. Click Retry to try again, or Cancel to continue unregistered.")
					Return True
				End If

				' chk does not match
				If md5sum(lResult(0) & ":" & lResult(1) & ":" & lResult(2) & ":" & lResult(3) & SALT) <> lResult(4) Then
					ResultText("Received invalid response 504 from validation server. Click Retry to try again, or Cancel to continue unregistered.")
					Return True
				End If

				' handle error codes
				Select Case lResult(0)
					Case "OK"
						GoTo HandleOK
					Case "EXPIRED"
						GoTo HandleEXPIRED
					Case "NOTFOUND"
						GoTo HandleNOTFOUND
					Case Else
						GoTo HandleUnknown
				End Select

HandleOK:
				Try
					Dim SecLic As Integer
					' Val parses a leading number, so "3600" gives 3600 and non-numeric text gives
					' 0, which leads to message 505. A value too large for Integer throws and
					' leads to 506.
					SecLic = Val(lResult(2))
					If (SecLic > 0) Then
						m_TimeLicSeconds = SecLic
						' Closing the form ends ShowDialog, so _CheckTimeLicense returns the
						' seconds.
						Me.Close()
						Return True
					Else
						ResultText("Received invalid response 505 from validation server. Click Retry to try again, or Cancel to continue unregistered.")
						Return True
					End If
				Catch ex As System.Exception
					ResultText("Received invalid response 506 from validation server. Click Retry to try again, or Cancel to continue unregistered.")
					Return True
				End Try
HandleEXPIRED:
				ResultText("Your time license expired " + lResult(1) + " ago. Click Cancel to continue unregistered.")
				' Both EXPIRED and NOTFOUND remove the stored license and offer no retry.
				LIC_DeleteFromRegistry()
				Return True
HandleNOTFOUND:
				ResultText("The validation server could not find time license you entered. Contact licensing@vendor.example if you believe this is an error. Click Cancel to continue unregistered.")
				LIC_DeleteFromRegistry()
				Return True
HandleUnknown:
				ResultText("Received response '" + lResult(0) + ":" + lResult(1) + "' from validation server. Click Retry to try again.")
				Return True
			Catch ex5 As System.Exception
			End Try
		Catch ex6 As System.Exception
		End Try

        ' no connection to the validation server
        Return False
    End Function

    ''' <summary>
    ''' Retry reruns the whole sequence. The button is re-enabled only when a worker run ends in a
    ''' connection failure.
    ''' </summary>
    Private Sub cmdRetry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRetry.Click
        StartWorkerThread()
    End Sub


    ''' <summary>
    ''' Each tick adds 1% of the remaining distance to the maximum. For example, with Maximum 100, a
    ''' value of 0 adds 1 and a value of 50 adds 0.5, so the bar slows as it nears the end.
    ''' </summary>
    Dim m_ProgressCnt As Double
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Errors such as an out-of-range Value assignment are ignored so the timer keeps running.
        On Error Resume Next
        m_ProgressCnt += (ProgressBar1.Maximum - ProgressBar1.Value) / 100
        ProgressBar1.Value = m_ProgressCnt
        Me.Refresh()
        Application.DoEvents()
    End Sub
End Class
