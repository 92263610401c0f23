' Plain stand-in for the Access host application (Access.Application) that the add-in is given;
' no Access runs here. It holds one database file: CurrentDb opens it through the DAO stand-in,
' DoCmd and RefreshDatabaseWindow have nothing to show, SysCmd(7) gives the Access version.

Namespace Global.Microsoft.Office.Interop.Access

    Public Class Application
        Private m_DatabaseFile As String
        Private m_DoCmd As New DoCmd

        ''' <summary>The host with DatabaseFile as its open database (created empty if missing).</summary>
        Public Sub New(ByVal DatabaseFile As String)
            m_DatabaseFile = DatabaseFile
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return "Microsoft Access"
            End Get
        End Property

        ''' <summary>A new Database object on the open file on every call, as Access gives.</summary>
        Public Function CurrentDb() As Dao.Database
            Return New Dao.Database(m_DatabaseFile, Nothing)
        End Function

        Public ReadOnly Property DoCmd() As DoCmd
            Get
                Return m_DoCmd
            End Get
        End Property

        Public Sub RefreshDatabaseWindow()
        End Sub

        ''' <summary>Action 7 (acSysCmdAccessVer) returns the version string.</summary>
        Public Function SysCmd(ByVal Action As Integer, Optional ByVal Argument2 As Object = Nothing, Optional ByVal Argument3 As Object = Nothing) As Object
            If Action = 7 Then Return "16.0"
            Return Nothing
        End Function
    End Class

    ''' <summary>Opening and closing a table has nothing to show without the Access window.</summary>
    Public Class DoCmd
        Public Sub OpenTable(ByVal TableName As String, Optional ByVal View As Object = Nothing, Optional ByVal DataMode As Object = Nothing)
        End Sub

        Public Sub Close(Optional ByVal ObjectType As Object = Nothing, Optional ByVal ObjectName As Object = Nothing, Optional ByVal Save As Object = Nothing)
        End Sub
    End Class

End Namespace
