' Stands in for the COM ADODB.Connection (ADO), which has no COM here. Only what
' frmOdbcConnectString's Test Connection calls: Open(connect string), State, OpenSchema and Close,
' and the Recordset's EOF, MoveNext and Close. The ODBC connect string is opened with
' System.Data.Odbc.
Imports System.Data.Odbc

Namespace Global.ADODB

    <System.Runtime.InteropServices.ProgId("ADODB.Connection")> _
    Public Class Connection
        Private m_Connection As OdbcConnection

        ''' <summary>
        ''' Opens the ODBC connect string (for example "DRIVER={PostgreSQL Unicode};Server=...");
        ''' throws the driver's error when it can't connect.
        ''' </summary>
        Public Sub Open(ByVal ConnectionString As String)
            m_Connection = New OdbcConnection(ConnectionString)
            m_Connection.Open()
        End Sub

        ''' <summary>
        ''' ObjectStateEnum: 1 (adStateOpen) while open, else 0 (adStateClosed).
        ''' </summary>
        Public ReadOnly Property State() As Integer
            Get
                If m_Connection IsNot Nothing AndAlso m_Connection.State = ConnectionState.Open Then Return 1
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Only the tables schema. The restrictions are catalog, schema, name and type, as in ADO;
        ''' Nothing matches any value. The rows come from INFORMATION_SCHEMA.TABLES (MariaDB,
        ''' PostgreSQL), where ADO's type TABLE is named BASE TABLE, without the system schemas.
        ''' </summary>
        Public Function OpenSchema(ByVal Schema As SchemaEnum, ByVal Restrictions As Object) As Recordset
            Dim cmd As OdbcCommand = m_Connection.CreateCommand()
            cmd.CommandText = "SELECT TABLE_CATALOG, TABLE_SCHEMA, TABLE_NAME, CASE TABLE_TYPE WHEN 'BASE TABLE' THEN 'TABLE' ELSE TABLE_TYPE END" _
                & " FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA NOT IN ('information_schema', 'pg_catalog', 'mysql', 'performance_schema', 'sys')"
            Dim rs As New Recordset
            Using rdr As OdbcDataReader = cmd.ExecuteReader()
                Do While rdr.Read()
                    Dim keep As Boolean = True
                    For i As Integer = 0 To UBound(Restrictions)
                        If Restrictions(i) IsNot Nothing AndAlso CStr(Restrictions(i)) <> CStr(rdr(i)) Then keep = False
                    Next
                    If keep Then rs.m_Count += 1
                Loop
            End Using
            Return rs
        End Function

        Public Sub Close()
            If m_Connection IsNot Nothing Then m_Connection.Close()
        End Sub
    End Class

    Public Enum SchemaEnum
        adSchemaTables = 20
    End Enum

    ''' <summary>
    ''' The rows of OpenSchema, walked by MoveNext until EOF; only their number is kept.
    ''' </summary>
    Public Class Recordset
        Friend m_Count As Integer
        Private m_Position As Integer

        Public ReadOnly Property EOF() As Boolean
            Get
                Return m_Position >= m_Count
            End Get
        End Property

        Public Sub MoveNext()
            m_Position += 1
        End Sub

        Public Sub Close()
        End Sub
    End Class

End Namespace
