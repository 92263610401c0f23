''' <summary>
''' Abstract source of field data. Subclasses open, check and close a file, list its field names,
''' report progress and return field values for buffer lines, with a buffer and an iwiBase reference
''' held in fields.
''' </summary>
Friend MustInherit Class iwiBase_Feeder

    Friend m_Buf As iwiBaseMrk_Buf
    Friend m_iwi As iwiBase

    Friend Delegate Sub iwiFeeder_ErrorMessageDelegate(ByVal msg As String)
    ''' <summary>
    ''' Starts pointing at an empty sink, so invoking it does nothing until another delegate is
    ''' assigned.
    ''' </summary>
    Friend m_ErrorMessageDelegate As New iwiFeeder_ErrorMessageDelegate(AddressOf ErrorMessageSink)
    Friend Shared Sub ErrorMessageSink(ByVal msg As String)

    End Sub

    Friend MustOverride Sub Init()
    Friend MustOverride Function Designer_OpenFile(ByVal filename As String, ByVal numfields As Integer, ByVal numlines As Integer) As Boolean
    Friend MustOverride Function OpenFile(ByVal filename As String) As Boolean
    Friend MustOverride Function IsFileOpen() As Boolean
    Friend MustOverride Sub CloseFile()
    Friend MustOverride Function Designer_FieldNames() As String()
    Friend MustOverride Function ProgressPercent() As Single

    ''' <summary>
    ''' The raw value of a field for the record whose marker matched at buffer line Line.
    ''' </summary>
    Friend Overridable Function GetFieldData(ByRef fld As iwiBase_Field, ByVal Line As Integer) As Object
        Return Nothing
    End Function

    Friend Function Clone() As iwiBase_Feeder
        ' MemberwiseClone copies fields shallowly, so a clone shares m_Buf, m_iwi and the error
        ' delegate with the original.
        Return Me.MemberwiseClone
    End Function

End Class
