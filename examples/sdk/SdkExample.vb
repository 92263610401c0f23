' Uses ImportWizardSDK as another program would: opens a saved model, reads its source rows with
' Import_Init / Import_FetchRow, runs the import into the model's output and prints the messages.
' Usage: SdkExample.exe model.iwm [output file to print]
Imports System.IO

Module SdkExample

    <STAThread>
    Function Main(ByVal args() As String) As Integer
        ' Opening the model changes the current folder to the model's, so names are made full first.
        Dim outFile As String = If(args.Length > 1, Path.GetFullPath(args(1)), Nothing)
        Dim iw As New IW2019MAIN.ImportWizardSDK
        iw.App_Quiet = True ' errors go to the messages, not to message boxes
        If Not iw.Model_Open(Path.GetFullPath(args(0))) Then
            Console.WriteLine("Cannot open model " & args(0))
            Return 2
        End If
        Console.WriteLine("Model " & iw.Prop_ModelFileName & " (" & iw.App_Version & ", registered: " & iw.App_IsRegistered & ")")

        ' The source rows, without writing anything.
        If iw.Import_Init() Then
            Dim row As Integer = 0
            Do While iw.Import_FetchRow()
                row += 1
                Dim s As String = "Row " & row & ":"
                For i As Integer = 0 To iw.Import_FieldCount() - 1
                    s &= " " & iw.Import_FieldName(i) & "(" & iw.Import_FieldType(i) & ")=" & CStr(If(IsDBNull(iw.Import_FieldData(i)), "", iw.Import_FieldData(i)))
                Next
                Console.WriteLine(s)
            Loop
        End If

        ' The import into the model's output.
        Dim rc As Integer = iw.Import_Run()
        Console.WriteLine("Import_Run returned " & rc & " (0 OK, 1 warnings, 2 failed); records written: " & iw.Import_Progress()(6))
        Console.WriteLine("Messages:")
        For Each r As DataRow In iw.Import_Messages().Rows
            Console.WriteLine("  " & CStr(r("Type")) & " " & CStr(r("Message")))
        Next
        If outFile IsNot Nothing Then
            Console.WriteLine("Output " & outFile & ":")
            For Each l As String In File.ReadAllLines(outFile)
                Console.WriteLine("  " & l)
            Next
        End If
        Return rc
    End Function

End Module
