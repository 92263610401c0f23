' Stands in for the COM ADODB.Connection (ADO), which has no COM here. Only what
' frmOdbcConnectString's Test Connection calls: Open(connect string), State and Close. The ODBC
' connect string is opened with System.Data.Odbc.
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

        Public Sub Close()
            If m_Connection IsNot Nothing Then m_Connection.Close()
        End Sub
    End Class

End Namespace
