''' <summary>
''' Holds an application's name, version and license flags, and passes activity logging to a
''' clsVTExternal instance that the constructor builds from the name and version.
''' </summary>
Class SWApplication
    Dim m_VTE As clsVTExternal
    Public m_appName As String
    Public m_appVersion As Version
    Public PrimaryForm As iForm
    Public LicenseRegistered As Boolean
    Public LicenseActivation As Boolean

    Public Sub New(ByVal appName As String, ByVal appVersion As System.Version)

        m_appName = appName
        m_appVersion = appVersion

        m_VTE = New clsVTExternal(m_appName + ":" + m_appVersion.ToString)

    End Sub

    Public Sub UserActivate()
    End Sub

    Public Sub UserLog(ByVal activity As String, ByVal comment As String)
        ' Each call goes straight to Track on the instance the constructor created.
        m_VTE.Track(activity, comment)
    End Sub

End Class 'SWApplication
