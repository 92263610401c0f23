' Reads the registered system data sources and the installed ODBC drivers, and adds or removes
' system data sources through the ODBC installer library. The data source lists come from the
' local-machine ODBC registry key; the driver list and the add and remove calls go to
' ODBCCP32.DLL.
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Runtime.InteropServices
Module basODBC

#Region "ODBC API Declarations"

    Private Declare Function SQLGetInstalledDrivers Lib "ODBCCP32.DLL" Alias "SQLGetInstalledDrivers" (ByVal s As String, ByVal len_s As Short, ByRef len_s_out As Short) As Integer

    Private Declare Function SQLConfigDataSource Lib "ODBCCP32.DLL" _
       Alias "SQLConfigDataSource" ( _
       ByVal hwndParent As Integer, ByVal fRequest As Integer, _
       ByVal lpszDriver As String, ByVal lpszAttributes As String) As Integer

    Private Const ODBC_ADD_DSN As Integer = 1
    Private Const ODBC_CONFIG_DSN As Integer = 2
    Private Const ODBC_REMOVE_DSN As Integer = 3
    Private Const ODBC_ADD_SYS_DSN As Integer = 4
    Private Const ODBC_CONFIG_SYS_DSN As Integer = 5
    Private Const ODBC_REMOVE_SYS_DSN As Integer = 6
    Private Const ODBC_REMOVE_DEFAULT_DSN As Integer = 7


#End Region

#Region "Get list of installed data sources"

    ''' <summary>
    ''' Return list of System DSNs.
    ''' </summary>
    ''' <returns>List of System DSN names, as string array.</returns>
    Friend Function GetDsnList() As String()
        ' Value names under this key are the system DSN names, and each value holds the driver
        ' description.
        Dim RegSoftKey As String = "SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources"
        Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(RegSoftKey)
            ' A missing key returns Nothing rather than an empty array.
            If key Is Nothing Then Return Nothing
            Return key.GetValueNames
        End Using
    End Function

    ''' <summary>
    ''' Each entry is a two-element string array of DSN name and driver. A missing key gives an
    ''' empty list, not Nothing.
    ''' </summary>
    Friend Function GetDsnArrayList() As ArrayList
        GetDsnArrayList = New ArrayList
        Dim RegSoftKey As String = "SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources"
        Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(RegSoftKey)
            If key Is Nothing Then Return GetDsnArrayList
            Dim datasource As String
            For Each datasource In key.GetValueNames
                Dim s(1) As String
                s(0) = datasource
                s(1) = key.GetValue(datasource)
                GetDsnArrayList.Add(s)
            Next
        End Using

    End Function

    ''' <summary>
    ''' Return the list of installed drivers, as array of strings.
    ''' </summary>
    ''' <returns>List of installed drivers</returns>
    Friend Function GetInstalledDrivers() As String()
        ' The buffer size passed to the call must match the 32000 characters allocated here.
        Dim s As New FixedLengthString(32000)
        Dim len_out As Short
        SQLGetInstalledDrivers(s.Value, 32000, len_out)
        ' Keeps the first len_out characters without the closing nulls and splits on null; unixODBC
        ' counts no closing null. Example: len_out 4 or 5 over "A" & vbNullChar & "B" & vbNullChar &
        ' vbNullChar gives {"A", "B"}.
        Return Split(Left(s.Value, len_out).TrimEnd(vbNullChar), vbNullChar)
    End Function

#End Region

    ''' <summary>
    ''' Splits the connection string on semicolons. The DRIVER= part, matched in any case, names the
    ''' driver, and every other part is appended with a null after it. Example: "Driver=SQL
    ''' Server;DSN=X;Server=Y" gives driver "SQL Server" and attributes "DSN=X", null, "Server=Y",
    ''' null. Returns 0 when the system DSN is added and 1 when the call fails.
    ''' </summary>
    Friend Function CreateDSN(ByRef constr As String, Optional ByRef hWnd As Integer = 0) As Integer
        Dim driver As String = ""
        Dim attrstr As String = ""
        Dim s() As String = Split(constr, ";")
        For Each ss As String In s

            If UCase(Left(ss, 7)) = "DRIVER=" Then
                driver = Mid(ss, 8)
            Else
                attrstr = attrstr & ss & vbNullChar
            End If
        Next
        ' A zero window handle asks the driver to add the data source without showing its setup
        ' dialog.
        Dim r As Integer = SQLConfigDataSource(hWnd, _
                        ODBC_ADD_SYS_DSN, driver, _
                        attrstr)
        If r Then
            Return 0
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Removes the system data source DSN_TEMP registered with the SQL Server driver, returning 0
    ''' on success and 1 on failure, the same way CreateDSN does.
    ''' </summary>
    Friend Function DeleteDSN() As Integer
        Dim r As Integer
        Dim driver As String = "SQL Server"
        Dim attrstr As String = "DSN=DSN_TEMP" & vbNullChar
        r = SQLConfigDataSource(0, ODBC_REMOVE_SYS_DSN, driver, attrstr)
        If r Then
            Return 0
        End If
        Return 1
    End Function

End Module
