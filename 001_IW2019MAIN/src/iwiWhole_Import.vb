Friend Class iwiWhole_Import
    Inherits IW2019MAIN.iwiBase_Import
    Private m_iwiWhole As iwiWhole

#Region " Whole File - Import methods "
    ''' <summary>
    ''' Returning False with a logged message reports that no source pattern was set or that setup
    ''' threw.
    ''' </summary>
    Protected Overrides Function ImportInit_Local() As Boolean
        Try
            ' this sub is called before import, good for getting database open, and other one-time setup
            ' base class will take care of the opening of the text file.
            m_iwiWhole = m_model.Input

            ' NOTE:  don't open the text file here, do it in ImportFetchRow_NextFile, once per row.

            If (m_model.Input.SourceFile_exp = "") Or IsDBNull(m_model.Input.SourceFile_exp) Then
                Log_Message(g_Text("errNoSourceFile"))
                Return False
            Else
                StopWatch_ResetStart()
                Return True
            End If
        Catch e As Exception
            Log_Message(g_Text("warnFileOpen") & " " & e.Message)
            Return False
        End Try
    End Function

    Protected Overrides Sub ImportClose_Local()
        ' called after import completed... base class will close the text file.
        On Error Resume Next
    End Sub

    Protected Overrides Function ImportFetchRow_Local() As Boolean
        Try
            ' Each file yields at most one record; when appending fails or is skipped, the loop
            ' moves on to the next file instead of ending the import.
            While (m_ImportRunning)
                If Not ImportFetchRow_NextFile() Then Exit While            ' no more files to import.
                ' The file's variables are the fields' loaded values, converted before the append.
                For Each fld As iwiBase_Field In m_iwiWhole.Fields
                    ImportFetchRow_FieldConvert_BASE(fld, False)
                Next
                If ImportFetchRow_Append_BASE() Then                        ' Create a new record based on the data just read in.
                    Return True                                             ' Returns true if the iwb_file record was successfully created.
                End If                                                      ' If error (or user-defined constraint [skip]), then try next row... or EXIT (eof read).
            End While

        Catch e As Exception
            Log_Message(g_Text("warnOther") & " iwiWhole_Import.ImportFetchRow_local: " & e.Message)
            Return False
        End Try

        ' Reached when files run out or m_ImportRunning turns False; the import is closed before
        ' reporting no more rows.
        ImportClose()
        Return False                                            ' EXIT (eof read).
    End Function
#End Region

#Region "Properties (Total # Irecs):"
    Friend Overrides Function ImportProgress_FilePercent() As Single
        ' Fixed value; it does not track how many files have been read.
        Return 50.0#            ' we'll return 50% always until it's actually done
    End Function
#End Region
End Class
