Option Strict Off
Option Explicit On
Imports System.Data.OleDb

''' <summary>
''' Read-only view of an output table: a grid with the table's rows and a Close button. The form is
''' laid out in code; it has no designer file.
''' </summary>
Friend Class frmTableViewer
    Inherits System.Windows.Forms.Form

    Private grdTable As DataGridView
    Private WithEvents cmdClose As Button

    Sub New()
        MyBase.New()
        grdTable = New DataGridView()
        cmdClose = New Button()
        Dim pnlButtons As New Panel()

        grdTable.Dock = DockStyle.Fill
        grdTable.ReadOnly = True
        grdTable.AllowUserToAddRows = False
        grdTable.AllowUserToDeleteRows = False

        pnlButtons.Dock = DockStyle.Bottom
        pnlButtons.Height = 34
        cmdClose.Text = g_Text("btnClose")
        cmdClose.Size = New Size(75, 23)
        cmdClose.Location = New Point(pnlButtons.Width - cmdClose.Width - 8, 6)
        cmdClose.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        pnlButtons.Controls.Add(cmdClose)

        ' The grid is added first so the docked panel keeps its height at the bottom.
        Me.Controls.Add(grdTable)
        Me.Controls.Add(pnlButtons)
        Me.CancelButton = cmdClose
        Me.ClientSize = New Size(640, 420)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.MinimizeBox = False
    End Sub

    ''' <summary>
    ''' The outputs fill the DataSet under a name of their own ("TableDS" or the adapter's
    ''' default), so <paramref name="table"/> is the name shown in the title; the DataSet's table
    ''' of that name is shown when there is one, else its first table.
    ''' </summary>
    Friend Shared Sub DialogViewDataSet(ByVal ds As DataSet, ByVal table As String)
        Dim dlg As New frmTableViewer()

        dlg.Text = g_Text("frmTableViewer_title") & " - " & table
        If ds.Tables.Contains(table) Then
            dlg.grdTable.DataSource = ds.Tables(table)
        ElseIf ds.Tables.Count > 0 Then
            dlg.grdTable.DataSource = ds.Tables(0)
        End If
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' Reads the whole table through OLE DB and shows it; a failure (no provider, no file, no
    ''' table) is shown in a message box instead.
    ''' </summary>
    Friend Shared Sub DialogOleDb(ByVal connectString As String, ByVal table As String)
        Dim ds As New DataSet
        Try
            ' Mono's OleDbConnection throws in its constructor and again when the half-built
            ' object is finalized, which ends the process, so OLE DB is not tried there.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then
                Throw New PlatformNotSupportedException("OLE DB is not available on this platform.")
            End If
            Using con As New OleDbConnection(connectString)
                Dim da As New OleDbDataAdapter("SELECT * FROM [" & table & "]", con)
                da.Fill(ds, table)
            End Using
        Catch ex As Exception
            g_MsgBx("View Table Failed: " & ex.Message, MsgBoxStyle.OkOnly)
            Exit Sub
        End Try
        DialogViewDataSet(ds, table)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
