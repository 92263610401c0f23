''' <summary>
''' Program state, preferences, licence and UI language. Preferences and the registration string
''' are kept in the current user's registry under SW_REGPATH, through basREG.
''' </summary>
Friend Module basSW

    Friend Const SW_REGPATH As String = "SOFTWARE\lorsanex.com\Import Wizard 2019"

#Region "Program state"
    ''' <summary>
    ''' Who drives the program: SDK (0) is a COM client of ImportWizardSDK, which gets no prompt
    ''' for unsaved changes and no usage counters. The program's own start sets Standalone, the
    ''' Office add-in Access or Excel, before creating ImportWizardSDK.
    ''' </summary>
    Friend Enum SW_ClientTypeEnum
        SDK
        Standalone
        Access
        Excel
    End Enum

    Friend SW_ClientType As SW_ClientTypeEnum
    Friend g_SoftwareName As String = "Import Wizard 2019"
    Friend g_InhibitVercheckAndUsage As Boolean
    Friend g_AddinAppExcel As Object
    Friend g_AddinAppAccess As Object

    ''' <summary>
    ''' Reads the preferences (defaults, then what SW_PrefsSave stored) and the registration string
    ''' kept by LIC_SaveToRegistry, which registers only if it passes the check.
    ''' </summary>
    Friend Sub SW_Init()
        On Error Resume Next
        SW_Prefs.Clear()
        If Environment.OSVersion.Platform = PlatformID.Unix Then SW_Prefs("Editor") = "xdg-open ""%1""" Else SW_Prefs("Editor") = "notepad.exe ""%1"""
        SW_Prefs("Language") = "eng"
        SW_Prefs("FontName") = FontFamily.GenericMonospace.Name
        SW_Prefs("FontSize") = "10"
        For Each n As String In New String() {"AutoUpdate", "AutoError", "AutoUsage", "frmImport_OnCompleteClose", "frmImport_OnCompleteViewTable"}
            SW_PrefBoolSet(n, False)
        Next
        Dim ht As Hashtable = REG_GetHashTable(HKey.CURRENT_USER, SW_REGPATH & "\Preferences")
        For Each k As String In ht.Keys
            If SW_Prefs.Contains(k) Then SW_Prefs(k) = ht(k)
        Next

        LIC_Set(REG_GetString(HKey.CURRENT_USER, SW_REGPATH, LIC_REGVALUE))
    End Sub

    ''' <summary>
    ''' Registers with RegStr for this session, without storing it; True if it is in force.
    ''' </summary>
    Friend Function SW_InitSDK(ByVal RegStr As String) As Boolean
        Return LIC_Set(RegStr)
    End Function

    ''' <summary>
    ''' Main and import window caption, which shows whether the copy is registered.
    ''' </summary>
    Friend Function SW_FormCaption() As String
        If LIC_Reg = LIC_RegEnum.NotReg Then Return g_SoftwareName & " (unregistered)"
        Return g_SoftwareName
    End Function
#End Region

#Region "Preferences"
    ''' <summary>
    ''' The preferences by name, as text; SW_Init fills in every name the program uses.
    ''' </summary>
    Friend SW_Prefs As New clsSWPrefs

    Friend Function SW_PrefBool(ByVal name As String) As Boolean
        Return Val(SW_Prefs(name)) <> 0
    End Function

    Friend Sub SW_PrefBoolSet(ByVal name As String, ByVal b As Boolean)
        SW_Prefs(name) = IIf(b, "1", "0")
    End Sub

    Friend Sub SW_PrefsSave()
        For Each k As String In SW_Prefs.Keys
            REG_SetString(HKey.CURRENT_USER, SW_REGPATH & "\Preferences", k, SW_Prefs(k))
        Next
    End Sub
#End Region

#Region "Licence"
    ''' <summary>
    ''' NotReg (0) is unregistered; any other value is a licence in force.
    ''' </summary>
    Friend Enum LIC_RegEnum
        NotReg
        Standard
        Enterprise
        Time
    End Enum

    Friend Enum eRegistered
        [FALSE]
        [TRUE]
    End Enum

    Friend LIC_Reg As LIC_RegEnum
    ''' <summary>
    ''' The registration string in force, "" while unregistered.
    ''' </summary>
    Friend LIC_RegStr As String = ""

    Private Const LIC_REGVALUE As String = "RegStr"
    Private m_LicBlockStandard As Boolean

    ''' <summary>
    ''' The modifier letter of a registration string that passes reggen3_Check ("E" enterprise,
    ''' "T" time licence, others standard), or Nothing for one that does not.
    ''' </summary>
    Private Function LIC_Mods(ByVal s As String) As String
        Dim prefix As String = Nothing, mods As String = Nothing, liccnt As Integer
        If reggen3_Check(s, prefix, mods, liccnt) Then Return mods
        Return Nothing
    End Function

    ''' <summary>
    ''' Puts s in force if it passes the check; otherwise the program is unregistered. A time
    ''' licence counts only when its online check (frmSWCheckTimeLicense) grants time, and only an
    ''' enterprise licence counts after LIC_BlockStandardLicense.
    ''' </summary>
    Private Function LIC_Set(ByVal s As String) As Boolean
        Dim mods As String = LIC_Mods(s)
        LIC_Reg = LIC_RegEnum.NotReg
        LIC_RegStr = ""
        If mods Is Nothing Then Return False
        If m_LicBlockStandard And mods <> "E" Then Return False
        If mods = "T" AndAlso frmSWCheckTimeLicense._CheckTimeLicense(s) <= 0 Then Return False
        LIC_Reg = IIf(mods = "E", LIC_RegEnum.Enterprise, IIf(mods = "T", LIC_RegEnum.Time, LIC_RegEnum.Standard))
        LIC_RegStr = s
        Return True
    End Function

    ''' <summary>
    ''' Stores s and puts it in force if it passes the check, telling the user the outcome. A string
    ''' that fails is neither stored nor in force. True when the licence is in force.
    ''' </summary>
    Friend Function LIC_SaveToRegistry(ByVal s As String) As Boolean
        If LIC_Mods(s) Is Nothing OrElse Not REG_SetString(HKey.CURRENT_USER, SW_REGPATH, LIC_REGVALUE, s) Then
            g_MsgBx(g_Text("frmRegister_RegFailed"), MsgBoxStyle.Exclamation)
            Return False
        End If
        If Not LIC_Set(s) Then Return False
        g_MsgBx(g_Text("frmRegister_RegOk"), MsgBoxStyle.Information)
        Return True
    End Function

    ''' <summary>
    ''' After the user confirms, removes the stored registration string and unregisters.
    ''' </summary>
    Friend Function LIC_DeleteFromRegistry() As Boolean
        If g_MsgBx(g_Text("frmRegister_ConfirmRem"), MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Return False
        REG_DeleteValue(HKey.CURRENT_USER, SW_REGPATH, LIC_REGVALUE)
        LIC_Set(Nothing)
        g_MsgBx(g_Text("frmRegister_Removed"))
        Return True
    End Function

    Friend Function LIC_IsTimeRegString(ByVal s As String) As Boolean
        Return LIC_Mods(s) = "T"
    End Function

    Friend Function LIC_IsEnterpriseLicense() As Boolean
        Return LIC_Reg = LIC_RegEnum.Enterprise
    End Function

    ''' <summary>
    ''' Entry points for enterprise licences call this: from then on a standard or time licence
    ''' is not in force for this session. tag names the entry point.
    ''' </summary>
    Friend Sub LIC_BlockStandardLicense(ByVal tag As String)
        DebugMSG("Standard license blocked: " & tag)
        m_LicBlockStandard = True
        If LIC_Reg <> LIC_RegEnum.Enterprise Then LIC_Set(Nothing)
    End Sub
#End Region

#Region "Language"
    Friend g_lang_main As clsSWLang
    ''' <summary>
    ''' Stays Nothing, so clsSWLang.Lang_Load takes the language files from the program folder.
    ''' </summary>
    Friend g_SWRegnum As String

    ''' <summary>
    ''' Loads the UI text anew: the language file when one is installed, else the English table of
    ''' SW_LangLoadDefault.
    ''' </summary>
    Friend Sub SW_LangLoad()
        g_lang_main = Nothing
        g_lang()
    End Sub

    Friend Sub DebugMSG(ByVal s As String)
        Debug.WriteLine(s)
    End Sub
#End Region

End Module

''' <summary>
''' Hashtable whose default property reads and writes text, as SW_Prefs needs.
''' </summary>
Friend Class clsSWPrefs
    Inherits Hashtable

    Default Public Shadows Property Item(ByVal name As String) As String
        Get
            Return MyBase.Item(name)
        End Get
        Set(ByVal value As String)
            MyBase.Item(name) = value
        End Set
    End Property
End Class

''' <summary>
''' Usage tracking for SWApplication. The maker's tracking server cannot be reached, so nothing is
''' sent; Track only writes to the debug output.
''' </summary>
Friend Class clsVTExternal
    Public Sub New(ByVal appNameVersion As String)
    End Sub

    Public Sub Track(ByVal activity As String, ByVal comment As String)
        DebugMSG("Track: " & activity & " " & comment)
    End Sub
End Class

''' <summary>
''' The main window of an SWApplication.
''' </summary>
Friend Interface iForm
End Interface
