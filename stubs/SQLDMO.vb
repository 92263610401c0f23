' Stands in for the COM SQLDMO.Application (SQL-DMO), which has no COM here. Only what iwoDbSql's
' GetServerNames calls: ListAvailableSQLServers, read through Count and a 1-based Item(i).

Namespace Global.SQLDMO

    Public Class Application

        ''' <summary>
        ''' The SQL Servers found, as a 1-based list: this machine's name when something accepts
        ''' a connection on 127.0.0.1:1433 (SQL Server's default port), else an empty list.
        ''' </summary>
        Public Function ListAvailableSQLServers() As Microsoft.VisualBasic.Collection
            Dim names As New Microsoft.VisualBasic.Collection
            Try
                Using tcp As New System.Net.Sockets.TcpClient
                    If tcp.ConnectAsync("127.0.0.1", 1433).Wait(1000) Then names.Add(Environment.MachineName)
                End Using
            Catch ex As Exception
                ' refused or unreachable: no server
            End Try
            Return names
        End Function

    End Class

End Namespace
