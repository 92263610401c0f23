''' <summary>
''' Wraps the .NET Microsoft.Win32 registry API so callers can name a root hive with the HKey enum
''' and a subkey path. Each public helper picks the base key through REG_GetKeyParent, opens or
''' creates the subkey, does one read, write or delete, and closes that subkey again. No state is
''' kept between calls. Errors never reach the caller: the readers return an empty table or the
''' supplied default, REG_SetString and REG_CreateKey return False, and REG_DeleteValue does
''' nothing.
''' </summary>
Module basREG
    ''' <summary>
    ''' These values are only used to choose one of the Registry shared base keys in
    ''' REG_GetKeyParent. They are never passed to the Win32 API directly.
    ''' </summary>
    Friend Enum HKey As Integer
        CLASSES_ROOT = &H80000000
        CURRENT_USER = &H80000001
        LOCAL_MACHINE = &H80000002
        USERS = &H80000003
        PERFORMANCE_DATA = &H80000004
        CURRENT_CONFIG = &H80000005
        DYN_DATA = &H80000006
    End Enum

    ''' <summary>
    ''' Returns one of the process-wide Registry base keys, which the callers open subkeys from but
    ''' never close. Any other value returns Nothing, so the caller's OpenSubKey throws and its own
    ''' Try turns that into the failure result.
    ''' </summary>
    Private Function REG_GetKeyParent(ByRef hRoot As HKey) As Microsoft.Win32.RegistryKey
        Dim RegKey As Microsoft.Win32.RegistryKey

        REG_GetKeyParent = Nothing
        Select Case hRoot
            Case HKey.CLASSES_ROOT
                RegKey = Microsoft.Win32.Registry.ClassesRoot
            Case HKey.CURRENT_CONFIG
                RegKey = Microsoft.Win32.Registry.CurrentConfig
            Case HKey.CURRENT_USER
                RegKey = Microsoft.Win32.Registry.CurrentUser
            Case HKey.DYN_DATA
                RegKey = Microsoft.Win32.Registry.DynData
            Case HKey.LOCAL_MACHINE
                RegKey = Microsoft.Win32.Registry.LocalMachine
            Case HKey.PERFORMANCE_DATA
                RegKey = Microsoft.Win32.Registry.PerformanceData
            Case HKey.USERS
                RegKey = Microsoft.Win32.Registry.Users
            Case Else
                Return Nothing
        End Select
        REG_GetKeyParent = RegKey
    End Function
    Friend Function REG_GetHashTable(ByVal hRoot As HKey, ByVal strPath As String) As Object
        Dim REGKEY As Microsoft.Win32.RegistryKey
        Dim strValName As String
        Dim strValue() As String
        Dim ht As Hashtable

        ht = New Hashtable
        Try
            REGKEY = REG_GetKeyParent(hRoot)
            ' Opens the subkey read-only and gives Nothing when the path does not exist, which
            ' leaves the table empty.
            REGKEY = REGKEY.OpenSubKey(strPath)
            If Not REGKEY Is Nothing Then
                strValue = REGKEY.GetValueNames()
                For Each strValName In strValue
                    ' GetValue returns each value with its registry type, so a DWORD arrives as an
                    ' Integer, not as text.
                    ht.Add(strValName, REGKEY.GetValue(strValName))
                Next
                REGKEY.Close()
            End If
        Catch ex As System.Exception
        End Try
        REG_GetHashTable = ht
    End Function
    ''' <summary>
    ''' The result is typed Object but always holds a String or Nothing. DefaultValue is returned
    ''' when the hive, key or value is missing, or on any exception. CStr turns a DWORD into decimal
    ''' text.
    ''' </summary>
    Friend Function REG_GetString(ByVal hRoot As HKey, ByVal strPath As String, ByVal strValue As String, Optional ByVal DefaultValue As String = Nothing) As Object
        Dim REGKEY As Microsoft.Win32.RegistryKey
        Dim strReturnValue As String

        strReturnValue = DefaultValue
        Try
            REGKEY = REG_GetKeyParent(hRoot)
            REGKEY = REGKEY.OpenSubKey(strPath)
            If Not REGKEY Is Nothing Then
                Try
                    strReturnValue = CStr(REGKEY.GetValue(strValue, DefaultValue))
                Finally
                    REGKEY.Close()
                End Try
            End If
        Catch ex As System.Exception
        End Try

        REG_GetString = strReturnValue
    End Function
    Friend Function REG_SetString(ByVal hRoot As HKey, ByVal strPath As String, ByVal strValue As String, ByVal strdata As String) As Boolean
        Dim REGKEY As Microsoft.Win32.RegistryKey = Nothing
        Dim REGBASE As Microsoft.Win32.RegistryKey
        Try
            REGBASE = REG_GetKeyParent(hRoot)
            ' Opens the subkey writable first. Only when it is absent does CreateSubKey make it,
            ' including any missing intermediate keys in the path.
            REGKEY = REGBASE.OpenSubKey(strPath, True)

            If REGKEY Is Nothing Then
                REGKEY = REGBASE.CreateSubKey(strPath)
            End If

            ' A String argument is stored as a plain string value, and any existing value of that
            ' name is replaced.
            REGKEY.SetValue(strValue, strdata)

            REG_SetString = True
        Catch ex As System.Exception
            REG_SetString = False
        Finally
            ' Only the subkey is closed. The base key from REG_GetKeyParent is shared and stays
            ' open.
            If REGKEY IsNot Nothing Then REGKEY.Close()
        End Try
    End Function
    ''' <summary>
    ''' True means the key already existed or was just created. Access denied or a bad root raises
    ''' an exception, which is reported as False.
    ''' </summary>
    Friend Function REG_CreateKey(ByVal hRoot As HKey, ByVal strPath As String) As Boolean
        Dim REGKEY As Microsoft.Win32.RegistryKey
        Dim REGBASE As Microsoft.Win32.RegistryKey
        Try
            REGBASE = REG_GetKeyParent(hRoot)
            REGKEY = REGBASE.OpenSubKey(strPath, True)

            If REGKEY Is Nothing Then
                REGKEY = REGBASE.CreateSubKey(strPath)
            End If
            REG_CreateKey = REGKEY IsNot Nothing
            If REGKEY IsNot Nothing Then REGKEY.Close()
        Catch ex As System.Exception
            REG_CreateKey = False
        End Try
    End Function
    Friend Sub REG_DeleteValue(ByVal hRoot As HKey, ByVal strPath As String, ByVal strValue As String)
        Dim REGKEY As Microsoft.Win32.RegistryKey
        Dim REGBASE As Microsoft.Win32.RegistryKey

        Try
            REGBASE = REG_GetKeyParent(hRoot)
            REGKEY = REGBASE.OpenSubKey(strPath, True)
            If Not REGKEY Is Nothing Then
                ' The single-argument DeleteValue throws when the value does not exist. The empty
                ' Catch below swallows that, so deleting a missing value is silently ignored.
                REGKEY.DeleteValue(strValue)
                REGKEY.Close()
            End If
        Catch ex As System.Exception
        End Try
    End Sub

End Module
