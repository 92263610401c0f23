Imports System.Windows.Forms

Imports Microsoft.VisualBasic.Compatibility

Imports ImportWizard2019
Imports ImportWizard2019.basSW
Imports ImportWizard2019.basSWLang
Imports ImportWizard2019.basIW
Imports ImportWizard2019.bas_Global

Imports System.CodeDom.Compiler
Imports Microsoft.VisualBasic
Imports ImportWizard2019.basTextAssay


''' <summary>
''' Wraps a host Office application object passed in by the caller and exposes entry points that
''' create the import wizard engine on first use. The host is late-bound, so its members (name,
''' Version, SysCmd, ActiveWorkbook, CurrentDb) are resolved at run time.
''' </summary>
Public Class iwAddIn
    ''' <summary>
    ''' Upper bound on the major version parsed by getVersionMajor; iw_init rejects any host whose
    ''' major version is above this or is zero.
    ''' </summary>
    Const MAX_OFFICE_VERSION = 16 'and for all minor version

    Const menuitemtitle = "&Import Wizard 2019"
    ''' <summary>
    ''' Late-bound host application; once Close sets it to Nothing, iw_init returns False.
    ''' </summary>
    Dim m_application As Object
    ''' <summary>
    ''' Created once by iw_init and reused by every entry point; Close drops it, so the next call
    ''' detects the host again.
    ''' </summary>
    Dim m_iw As ImportWizardSDK

    Private Const Access_AcSysCmdAction_acSysCmdAccessVer As Integer = 7

    Public Sub New(ByVal application As Object)
        m_application = application
    End Sub

    ''' <summary>
    ''' Clears the shared host globals as well as this instance's state, so other code reading
    ''' g_AddinAppExcel or g_AddinAppAccess sees no host afterwards.
    ''' </summary>
    Public Sub Close()
        On Error Resume Next
        g_AddinAppExcel = Nothing
        g_AddinAppAccess = Nothing
        m_application = Nothing
        m_iw = Nothing
    End Sub

    Public Function Title() As String
        Title = "Import Wizard 2019"
    End Function

    Public Sub StartAddIn()
        On Error Resume Next
        ' Shows nothing when host detection fails; with On Error Resume Next, any error raised by
        ' the dialog is also swallowed.
        If iw_init() = False Then Exit Sub

        m_iw.Dialog_MainAddIn()
    End Sub

    ''' <summary>
    ''' Returns 2 when the engine cannot start; otherwise it returns the main dialog's result. The
    ''' model is opened only when ModelFile is non-empty, and the Boolean result of that open is
    ''' ignored, so the dialog still opens if loading fails.
    ''' </summary>
    Public Function ImportWizardStart(Optional ByVal ModelFile As String = "", Optional ByVal SourceFile As String = "", Optional ByVal DestTable As String = "", Optional ByVal TableAction As String = "", Optional ByVal RecordAction As String = "") As Integer
        On Error Resume Next
        LIC_BlockStandardLicense("ImportWizardStart")
        If iw_init() = False Then Return 2

        If Len(ModelFile) > 0 Then
            IWADDIN.OpenModel(m_iw, ModelFile, SourceFile, DestTable, TableAction, RecordAction)
        End If
        Return m_iw.Dialog_MainAddIn()
    End Function

    ''' <summary>
    ''' Unlike ImportWizardStart, a model is required here: a failed open returns 2 before the
    ''' import dialog is shown.
    ''' </summary>
    Public Function ImportWizardGo(ByVal ModelFile As String, Optional ByVal SourceFile As String = "", Optional ByVal DestTable As String = "", Optional ByVal TableAction As String = "", Optional ByVal RecordAction As String = "") As Integer
        On Error Resume Next
        LIC_BlockStandardLicense("ImportWizardGo")
        If iw_init() = False Then Return 2
        If OpenModel(m_iw, ModelFile, SourceFile, DestTable, TableAction, RecordAction) = False Then Return 2
        Return m_iw.Import_ShowDialog(Nothing, True)
    End Function

    ''' <summary>
    ''' If ModelFile does not exist as given, it is resolved against the host's folder: the active
    ''' workbook's folder in Excel, or the database's folder in Access. For example, ModelFile
    ''' "orders" with workbook path C:\data becomes C:\data\orders. Returns False after a message
    ''' when that path is also missing, or when the engine cannot load the model.
    ''' </summary>
    Private Shared Function OpenModel(ByVal iw As ImportWizardSDK, ByVal ModelFile As String, ByVal SourceFile As String, ByVal DestTable As String, ByVal TableAction As String, ByVal RecordAction As String) As Boolean
        On Error Resume Next
        Dim mf As String = ModelFile
        If (FileExists(mf) = False) Then
            If (Not g_AddinAppExcel Is Nothing) Then
                mf = g_AddinAppExcel.ActiveWorkbook.Path
            Else
                If (Not g_AddinAppAccess Is Nothing) Then
                    mf = FilePathOnly(g_AddinAppAccess.CurrentDb.Name)
                End If
            End If

            ' Appends a backslash only when the folder lacks one, so a folder string that already
            ' ends in a separator does not get a doubled one.
            If (Right(mf, 1) <> "\") Then mf = mf & "\"
            mf = mf & ModelFile

            If (FileExists(mf) = False) Then
                IW_MsgBx(g_Text("CmdLineErrModelNotFound", ModelFile), 0, 0, "", -1)
                Return False
            End If
        End If
        If (iw.Model_Open(mf) = False) Then
            Return False
        End If
        ' Forces the model's output to match the host. A model saved with another output type gets
        ' a fresh output object, with defaults named after the model file without its extension.
        ' The optional destination table then overrides its table name.
        If (Not g_AddinAppExcel Is Nothing) Then
            If (TypeOf iw.m_model.Output Is iwoExcel) = False Then
                iw.m_model.Output = New iwoExcel()
                iw.m_model.Output.SetDefaults(System.IO.Path.GetFileNameWithoutExtension(iw.m_model.ModelFile))
            End If
            If (DestTable <> "") Then CType(iw.m_model.Output, iwoExcel).m_TableName = DestTable
        Else
            If (Not g_AddinAppAccess Is Nothing) Then
                If (TypeOf iw.m_model.Output Is iwoAccess) = False Then
                    iw.m_model.Output = New iwoAccess()
                    iw.m_model.Output.SetDefaults(System.IO.Path.GetFileNameWithoutExtension(iw.m_model.ModelFile))
                End If
                If (DestTable <> "") Then CType(iw.m_model.Output, iwoAccess).m_TableName = DestTable
            End If
        End If
        ' An empty string means the model's saved value is kept; only non-empty overrides are
        ' applied.
        If (TableAction <> "") Then iw.m_model.Output.TableAction_io = TableAction
        If (RecordAction <> "") Then iw.m_model.Output.RecordAction_io = RecordAction
        If (SourceFile <> "") Then iw.m_model.Input.m_SourceFile = SourceFile
        Return True
    End Function

    ''' <summary>
    ''' Reads the leading run of decimal digits and stops at the first other character. For
    ''' "16.0.4266" the value goes 1, then 16, then stops at "." and returns 16. Nothing, an empty
    ''' string, or a string that starts with a non-digit returns 0.
    ''' </summary>
    Private Shared Function getVersionMajor(ByVal version As String) As Integer
        Dim i = 0

        Dim k As Integer
        If version Is Nothing Then Return 0
        For k = 0 To version.Length - 1
            Dim j As Integer = Asc(version(k)) - Asc("0")
            If (j >= 0 And j <= 9) Then
                i = i * 10 + j
            Else
                Exit For
            End If
        Next
        Return i
    End Function

    ''' <summary>
    ''' Detects the host once and creates the engine; later calls return True at once while m_iw
    ''' exists. On success it sets g_SoftwareName, SW_ClientType and exactly one of the host
    ''' globals, which OpenModel relies on.
    ''' </summary>
    Private Function iw_init() As Boolean
        If m_iw Is Nothing = False Then
            Return True
        End If
        If m_application Is Nothing Then Return False
        ' Placed after the early returns; from here on, any late-bound failure continues with the
        ' next statement instead of throwing.
        On Error Resume Next
        g_AddinAppExcel = Nothing
        g_AddinAppAccess = Nothing

        Dim app As String = LCase(m_application.name)
        ' An empty name falls back to asking SysCmd for the Access version string; an "8.0" result
        ' is accepted here without the range check below.
        If (app = "") Then
            app = m_application.SysCmd(Access_AcSysCmdAction_acSysCmdAccessVer)
            If app = "8.0" Then
                g_SoftwareName = "Import Wizard 2019 Access Add-In"
                SW_ClientType = SW_ClientTypeEnum.Access
                g_AddinAppExcel = Nothing
                g_AddinAppAccess = m_application
                GoTo _configure
            End If
        End If

        ' The host kind is chosen by substring of the lower-cased name, with Excel checked before
        ' Access; a name containing neither falls through to the version error.
        If (InStr(1, app, "excel") > 0) Then
            g_AddinAppExcel = m_application
            Dim v = getVersionMajor(g_AddinAppExcel.Version)

            If (v <= 0 Or v > IWADDIN.MAX_OFFICE_VERSION) Then
                GoTo _incorrectVersion
            End If
            g_SoftwareName = "Import Wizard 2019 Excel Add-In"
            SW_ClientType = SW_ClientTypeEnum.Excel
            g_AddinAppExcel = m_application
            g_AddinAppAccess = Nothing
            GoTo _configure
        Else
            If (InStr(1, app, "access") > 0) Then
                g_AddinAppAccess = m_application
                ' Access reports its version through SysCmd rather than a Version property, so the
                ' same parser is applied to that string.
                Dim v = getVersionMajor(g_AddinAppAccess.SysCmd(Access_AcSysCmdAction_acSysCmdAccessVer))
                If (v <= 0 Or v > IWADDIN.MAX_OFFICE_VERSION) Then
                    GoTo _incorrectVersion
                End If
                g_SoftwareName = "Import Wizard 2019 Access Add-In"
                SW_ClientType = SW_ClientTypeEnum.Access
                g_AddinAppExcel = Nothing
                g_AddinAppAccess = m_application
                GoTo _configure
            End If
        End If
' Reached for an out-of-range version and for any host whose name matches neither Excel nor
' Access.
_incorrectVersion:
        MsgBox("Import Wizard 2019 Add-In works with Excel/Access 2000 to 2019 (MS Office versions 9 to 16)." & vbCrLf & vbCrLf & "See http://software-vendor.example for details.", MsgBoxStyle.Critical, "Import Wizard 2019 Add-In")
        Return False
' Reached only by GoTo; this is the only place the engine is created.
_configure:
        m_iw = New ImportWizardSDK
        Return True
    End Function

End Class
