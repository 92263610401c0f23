''' <summary>
''' Loads the UI text table: first the built-in English defaults, then, if langs\language.txt exists
''' under the application folder, a language file chosen by the user's registry locale name. Text
''' formats a tag through the loaded cSWDic and returns the tag unchanged until Lang_Load has run.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Public Class clsSWLang


    Dim m_ProductName As String = "zenveto"
    Dim m_Lang As String = "eng"
    Dim m_Version As String = "0.0.0.0"

    Dim m_AppPath As String
    Dim m_Enabled As Boolean

    Dim m_uidic As cSWDic = Nothing

    Public Sub New(ByVal name As String)
        m_ProductName = name
        m_AppPath = Application.StartupPath

        m_Enabled = (System.IO.File.Exists(m_AppPath & "\langs\language.txt"))
    End Sub

    Public Sub New()

    End Sub

    Public Sub Lang_Load()

        If g_SWRegnum Is Nothing Then
            DebugMSG("Starting app object")
            ' The parameterless constructor leaves m_AppPath unset, so this branch is what gives
            ' it a value when g_SWRegnum is Nothing.
            m_AppPath = Application.StartupPath
        End If

        ' Without the language file, Text uses the English table of SW_LangLoadDefault.
        m_Enabled = (System.IO.File.Exists(m_AppPath & "\langs\language.txt"))
        m_uidic = New cSWDic() : SW_LangLoadDefault(m_uidic.hash)
        If Not m_Enabled Then Exit Sub


        Dim fname As String
        Dim localeName As String
        fname = m_AppPath & "\langs\language.txt"
        localeName = Trim(CStr(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Control Panel\International", "LocaleName", Nothing)))


        fname = m_AppPath & "\" & localeName & "\language.txt"
        ' If there is no folder for this locale, the langs file is used.
        If Not System.IO.File.Exists(fname) Then fname = m_AppPath & "\langs\language.txt"

        DebugMSG("Using language: " + fname)

        Dim langstr As String = System.IO.File.ReadAllText(fname, System.Text.Encoding.UTF8)
        ' A fresh dictionary replaces the defaults, so tags missing from the file come back as "#"
        ' plus the tag.
        m_uidic = New cSWDic()
        m_uidic.Load(langstr)
        Return

    End Sub

    Public Function Text(ByVal tag As String, ByVal ParamArray Args() As Object) As String

        If m_uidic Is Nothing Then Return tag

        Return m_uidic.Text(tag, Args)


    End Function



End Class
