' Does the Office host's part for the add-in, and no more: hands iwAddIn the host's application
' object (the Excel stand-in with a new workbook, then the Access host stand-in on a new database)
' and calls StartAddIn, ImportWizardStart and ImportWizardGo; then reads back the records the go
' run left in the host's output. Usage: AddInExample.exe model.iwm
Imports System.IO

Module AddInExample

    <STAThread>
    Function Main(ByVal args() As String) As Integer
        Dim model As String = Path.GetFullPath(args(0))

        ' Excel: the output goes to the active workbook from cell A1.
        Dim xl As New Microsoft.Office.Interop.Excel.Application
        xl.Workbooks.Add()
        Dim rc As Integer = Go(New IW2019MAIN.iwAddIn(xl), model, "A1")
        Console.WriteLine("Excel go run returned " & rc & "; sheet " & xl.ActiveWorkbook.Worksheets(1).Name & ":")
        Dim used = xl.ActiveWorkbook.Worksheets(1).UsedRange
        For r As Integer = 1 To used.Rows.Count
            Dim s As String = " "
            For c As Integer = 1 To used.Columns.Count
                s &= " " & CStr(used.Cells(r, c).Value)
            Next
            Console.WriteLine(s)
        Next

        ' Access: the output goes to a table of the host's current database.
        Dim db As String = Path.Combine(Path.GetTempPath(), "AddInExample.accdb")
        File.Delete(db)
        Dim acc As New Microsoft.Office.Interop.Access.Application(db)
        rc = Go(New IW2019MAIN.iwAddIn(acc), model, "Imported")
        Console.WriteLine("Access go run returned " & rc & "; table Imported in " & db & ":")
        ' The DAO stand-in keeps the database file as an SQLite file.
        Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & db)
            cn.Open()
            Using rdr = New Mono.Data.Sqlite.SqliteCommand("SELECT * FROM Imported", cn).ExecuteReader()
                Do While rdr.Read()
                    Dim s As String = " "
                    For i As Integer = 0 To rdr.FieldCount - 1
                        s &= " " & rdr.GetName(i) & "=" & CStr(rdr(i))
                    Next
                    Console.WriteLine(s)
                Loop
            End Using
        End Using
        Return rc
    End Function

    ''' <summary>What the host's menu and macros call: the main window, the model in it, the go run.</summary>
    Private Function Go(ByVal addin As IW2019MAIN.iwAddIn, ByVal model As String, ByVal dest As String) As Integer
        Console.WriteLine(addin.Title())
        addin.StartAddIn()
        addin.ImportWizardStart(model)
        Dim rc As Integer = addin.ImportWizardGo(model, DestTable:=dest)
        addin.Close()
        Return rc
    End Function

End Module
