' Reads import rows from XML source files, returning after each record is appended.
' ImportInit_Local groups the model's fields by XML path. The fetch loop streams each file with a
' forward-only reader and keeps the current element path as a backslash-joined string. It copies
' matching text and attribute values into fields, and appends a row when the configured record
' element closes. The reader and path persist between calls, so each call resumes after the
' previous record, and later files are opened as earlier ones run out.
Imports System.Xml
Partial Friend Class iwiXml_Import
    Inherits iwiBase_Import

    Private m_iwiXml As iwiXml
    Private m_XmlReader As XmlTextReader
    Private m_path As String
    ''' <summary>
    ''' Maps a path such as "\root\item\name", or "\root\item\#id" for an attribute, to an ArrayList
    ''' of every field fed from that path.
    ''' </summary>
    Private m_XmlPathHash As Hashtable

    Protected Overrides Function ImportInit_Local() As Boolean

        Try
            m_iwiXml = m_model.Input

            If m_model.input.SourceFile_exp = "" Or IsDBNull(m_model.input.SourceFile_exp) Then
                Log_Message(g_Text("errNoSourceFile"))
                Return False
            End If

            ' Each key holds a list because several fields may share one path; fields without a
            ' path are left out and never receive data.
            m_XmlPathHash = New Hashtable

            Dim fld As iwiXml_Field
            For Each fld In m_iwiXml.m_Fields
                If fld.m_XmlPath Is Nothing Then
                Else
                    If m_XmlPathHash.Contains(fld.m_XmlPath) Then
                        CType(m_XmlPathHash(fld.m_XmlPath), ArrayList).Add(fld)
                    Else
                        Dim newlist As New ArrayList
                        newlist.Add(fld)
                        m_XmlPathHash.Add(fld.m_XmlPath, newlist)
                    End If
                End If
            Next

            m_path = ""
            ' With no reader open, the first fetch starts by opening the first file.
            m_XmlReader = Nothing
            StopWatch_ResetStart()
            Return True

        Catch ex As Exception
            Log_Message(g_Text("warnFileOpen") & " " & ex.Message)
            Return False
        End Try

    End Function

    Protected Overrides Sub ImportClose_Local()

        ' Errors are ignored so closing also works when no reader is open.
        On Error Resume Next
        m_XmlReader.Close()
    End Sub
    Protected Overrides Function ImportFetchRow_Local() As Boolean
        Try

            Do

                ' A file that fails to open is logged and skipped. When no file remains or the
                ' import stops, Exit Try reaches ImportClose and returns False.
                Do While m_XmlReader Is Nothing
                    If Not m_ImportRunning Then Exit Try
                    If Not ImportFetchRow_NextFile() Then Exit Try
                    Try
                        m_XmlReader = New XmlTextReader(impvar_File)
                        ' External resources referenced by the file, such as DTDs, are not
                        ' resolved.
                        m_XmlReader.XmlResolver = Nothing
                    Catch ex As Exception
                        Log_Message(g_Text("warnFileOpen") & " " & ex.Message)
                        m_XmlReader = Nothing
                    End Try
                Loop

                While m_XmlReader.Read()

                    If Not m_ImportRunning Then Return False

                    Select Case m_XmlReader.NodeType
                        Case XmlNodeType.Element
                            Dim IsEmpty As Boolean = m_XmlReader.IsEmptyElement

                            ' Pushes the element name, so "\root" becomes "\root\item"; attribute
                            ' keys are this path plus "\#" and the attribute name.
                            m_path &= "\" & m_XmlReader.Name
                            While m_XmlReader.MoveToNextAttribute()
                                If m_XmlPathHash.Contains(m_path & "\#" & m_XmlReader.Name) Then
                                    Dim fld As iwiBase_Field
                                    For Each fld In CType(m_XmlPathHash(m_path & "\#" & m_XmlReader.Name), ArrayList)
                                        fld.DataField.Data = m_XmlReader.Value
                                        ImportFetchRow_FieldConvert_BASE(fld, False)
                                    Next
                                End If
                            End While

                            ' An empty element yields no EndElement, so it drops straight to the
                            ' pop below; otherwise its name stays on the path until its end tag.
                            If Not IsEmpty Then Continue While

                        Case XmlNodeType.Text, XmlNodeType.CDATA
                            If m_XmlPathHash.Contains(m_path) Then
                                Dim fld As iwiBase_Field
                                For Each fld In CType(m_XmlPathHash(m_path), ArrayList)
                                    fld.DataField.Data = m_XmlReader.Value
                                    ImportFetchRow_FieldConvert_BASE(fld, False)
                                Next
                            End If
                            Continue While

                        Case XmlNodeType.EndElement

                        Case Else
                            Continue While
                    End Select

                    ' Example with record path "\root\item": in <root><item
                    ' id="1"><name>A</name></item>, id fills "\root\item\#id" and A fills
                    ' "\root\item\name". The name end tag pops back to "\root\item", and the item
                    ' end tag matches, pops to "\root" and appends the row.
                    If m_path = m_iwiXml.m_RecordXmlPath Then
                        m_path = m_path.Substring(0, m_path.LastIndexOf("\"))
                        ' If the append is refused, reading goes on to the next record instead of
                        ' returning.
                        If ImportFetchRow_Append_BASE() Then
                            Return True
                        End If
                    Else
                        m_path = m_path.Substring(0, m_path.LastIndexOf("\"))
                    End If

                End While
                ' At end of file the reader is dropped so the outer loop opens the next file.
                m_XmlReader.Close()
                m_XmlReader = Nothing

            Loop

        Catch ex As Exception
            Log_Message(g_Text("warnOther") & " iwiXml_Import.ImportFetchRow_local: " & ex.Message)
            If m_XmlReader IsNot Nothing Then m_XmlReader.Close()
            Return False
        End Try

        Call ImportClose()
        Return False

    End Function

    Friend Overrides Function ImportProgress_FilePercent() As Single

        ' A fixed value is reported for the file's progress; the reader position is not measured.
        Return 50

    End Function


End Class
