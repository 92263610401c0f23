''' <summary>
''' Passed to a <see cref="FormatCellEventHandler"/> for each cell a
''' <see cref="FormattableTextBoxColumn"/> paints. Column and Row are 0-based; the handler sets
''' BackBrush to change the cell's background.
''' </summary>
Friend Class DataGridFormatCellEventArgs
    Inherits EventArgs

    Public Column As Integer
    Public Row As Integer
    Public BackBrush As Brush

    Sub New(ByVal column As Integer, ByVal row As Integer, ByVal backBrush As Brush)
        Me.Column = column
        Me.Row = row
        Me.BackBrush = backBrush
    End Sub
End Class

Friend Delegate Sub FormatCellEventHandler(ByVal sender As Object, ByVal e As DataGridFormatCellEventArgs)

''' <summary>
''' A DataGrid text column that asks a handler for each cell's background brush as it paints.
''' </summary>
Friend Class FormattableTextBoxColumn
    Inherits DataGridTextBoxColumn

    Private m_Column As Integer

    Public Event SetCellFormat As FormatCellEventHandler

    Sub New(ByVal column As Integer)
        m_Column = column
    End Sub

    ''' <summary>
    ''' Gives the grid one FormattableTextBoxColumn per column of the table, each raising
    ''' <paramref name="handler"/>, and binds the table. The table style replaces any earlier
    ''' one, so the grid can be loaded again with a new table.
    ''' </summary>
    Friend Shared Sub LoadDataGridWithDataTable(ByVal grid As DataGrid, ByVal table As DataTable, ByVal handler As FormatCellEventHandler)
        Dim ts As New DataGridTableStyle()
        Dim col As FormattableTextBoxColumn
        Dim i As Integer

        ' The style is matched to the bound list by the table's name, which may be empty.
        ts.MappingName = table.TableName
        ' A table style overrides the grid's own settings, so the designer's are carried over.
        ts.ReadOnly = grid.ReadOnly
        ts.AllowSorting = grid.AllowSorting
        ts.RowHeadersVisible = grid.RowHeadersVisible
        ts.RowHeaderWidth = grid.RowHeaderWidth
        For i = 0 To table.Columns.Count - 1
            col = New FormattableTextBoxColumn(i)
            col.MappingName = table.Columns(i).ColumnName
            col.HeaderText = table.Columns(i).ColumnName
            AddHandler col.SetCellFormat, handler
            ts.GridColumnStyles.Add(col)
        Next

        ' The grid stays bound while its style is replaced: unbinding first leaves Mono's grid empty.
        grid.TableStyles.Clear()
        grid.TableStyles.Add(ts)
        grid.DataSource = table
    End Sub

    Protected Overloads Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal alignToRight As Boolean)
        Dim e As New DataGridFormatCellEventArgs(m_Column, rowNum, backBrush)
        RaiseEvent SetCellFormat(Me, e)
        MyBase.Paint(g, bounds, source, rowNum, e.BackBrush, foreBrush, alignToRight)
    End Sub
End Class
