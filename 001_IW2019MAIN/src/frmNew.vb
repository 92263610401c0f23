' Lets the user pick an import format for a file and returns a matching importer object.
' SelectImportType reads the start of the file, masks control characters, shows the text as a
' preview, preselects a format from the extension or the content, then opens the form modally. The
' Next button creates the importer for the checked option and stores it in m_Import. Cancel sets
' m_Import to Nothing. SelectImportType returns m_Import after the form closes, so the caller gets
' Nothing when the user cancels.
Option Strict Off
Option Explicit On
Partial Friend Class frmNew
    Inherits System.Windows.Forms.Form
    Friend m_Import As iwiBase

    ''' <summary>
    ''' Only this many characters are read for the preview. Shorter files are read whole.
    ''' </summary>
    Private Const FILELOADBYTES As Integer = 8000

    Private Sub ErrMessage(ByRef proc As Object)
    End Sub

    Private Sub frmNew_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Help_ProviderSetup(Me, HelpProvider1)
        Me.Text = g_Text("frmNew_Caption")
        StartBottom_fra.Text = g_Text("frmNew_Select")
        txtFixed.Text = g_Text("frmNew_SelectFixed")
        txtDelim.Text = g_Text("frmNew_SelectDelim")
        txtHtml.Text = g_Text("frmNew_SelectHtmlTable")
        txtPdf.Text = g_Text("frmNew_txtPdf")
        txtWhole.Text = g_Text("frmNew_txtWhole")
        Label1.Text = g_Text("frmNew_Label1")
        StartBottom_cmdHelp.Text = g_Text("btnHelp")
        StartBottom_cmdCancel.Text = g_Text("btnCancel")
        StartBottom_cmdNext.Text = g_Text("btnNext")
    End Sub
    Friend Function SelectImportType(ByRef fn As String) As iwiBase
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim iChan As Integer = FreeFile()
        FileOpen(iChan, fn, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        Dim a As String
        If LOF(iChan) < FILELOADBYTES Then
            a = InputString(iChan, LOF(iChan))
        Else
            a = InputString(iChan, FILELOADBYTES)
        End If
        FileClose(iChan)
        ' Collapsing CRLF to LF first means the next step turns both CRLF and a lone LF into
        ' exactly one CRLF, instead of producing CR CR LF.
        a = Replace(a, vbCrLf, vbLf)
        a = Replace(a, vbLf, vbCrLf)
        Dim I, nullsLen As Integer
        Dim b As Integer
        Dim ext As String
        nullsLen = Len(a)
        ' Any character below 32 other than CR and LF is replaced by "~", so a tab (9) shows as
        ' "~". The replacement keeps the string length unchanged.
        For I = nullsLen To 1 Step -1
            b = AscW(Mid(a, I, 1))
            If b < 32 And b <> 10 And b <> 13 Then
                a = Strings.Left(a, I - 1) & "~" & Mid(a, I + 1)
            End If
        Next I
        txtFile.Text = a
        ext = New System.IO.FileInfo(fn).Extension.ToLower
        ' Fixed is the default. The branches are tested in order, so ".xlsx" selects Excel before
        ' any content check runs. Text comparison makes "<?xml" and "<html" match regardless of
        ' case.
        txtFixed.Checked = True
        If ext Like ".xls*" Then
            txtExcel.Checked = True
        ElseIf ext = ".pdf" Or Strings.Left(txtFile.Text, 4) = "%PDF" Then
            txtPdf.Checked = True
        ElseIf (ext = ".csv") Or (ext = ".tsv") Then
            txtDelim.Checked = True
        ElseIf (ext = ".xml") Or InStr(1, txtFile.Text, "<?XML", CompareMethod.Text) Then
            txtXml.Checked = True
        ElseIf (ext = ".htm") Or (ext = ".html") Or InStr(1, txtFile.Text, "<HTML", CompareMethod.Text) Then
            txtHtml.Checked = True
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' Blocks until a button handler closes the form.
        Me.ShowDialog()
        Return m_Import
    End Function


    Private Sub StartBottom_cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StartBottom_cmdCancel.Click
        On Error Resume Next
        ' Nothing tells the caller of SelectImportType that the import was cancelled.
        m_Import = Nothing
        Me.Close()
    End Sub
    Private Sub StartBottom_cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StartBottom_cmdNext.Click
        ' Each option is tested in turn and a later match overwrites m_Import. PDF reuses the
        ' fixed-width importer with its PDF flag set.
        If txtFixed.Checked Then
            m_Import = New iwiFixed
        End If
        If txtPdf.Checked Then
            m_Import = New iwiFixed
            CType(m_Import, iwiFixed).m_PdfEnabled = True
        End If
        If txtDelim.Checked Then
            m_Import = New iwiDelim
        End If
        If txtHtml.Checked Then
            m_Import = New iwiHtml
        End If
        If txtExcel.Checked Then
            m_Import = New iwiExcel
        End If
        If txtXml.Checked Then
            m_Import = New iwiXml
        End If
        If txtWhole.Checked Then
            m_Import = New iwiWhole
        End If

        Me.Close()
    End Sub

    Private Sub StartBottom_cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StartBottom_cmdHelp.Click
        On Error Resume Next
        Help_ShowForForm(Me)
        ' A non-zero error number means the help could not be shown.
        If Err().Number Then
            IW_MsgBx(Err().Description, 0, 0, "", -1)
        End If
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub
End Class
