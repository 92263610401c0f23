' Keeps up to eight recently used file names, most recent first, in a 1-based Collection mirrored
' to values mru1 to mru8 under a per-user registry key. Each public call loads the list once on
' first use, and MRU_SetFile writes the whole list back after every change.
Imports Microsoft.VisualBasic.Compatibility

Module basMRU

    '************************************************************************
    '* Manage the MRU
    '************************************************************************

    Const MRU_COUNT As Integer = 8
    Dim MRU_Files As Collection

    Private Const MRU_regkey As Integer = &H80000001
    Private Const MRU_regpath As String = "SOFTWARE\lorsanex.com\Import Wizard 2019\MRU"
    Dim MRU_Initialized As Boolean

    Private Sub MRU_Init()
        On Error Resume Next
        MRU_Files = New Collection
        Dim i As Integer
        For i = 1 To MRU_COUNT
            Dim fn As String = REG_GetString(HKey.CURRENT_USER, MRU_regpath, "mru" & i, Nothing)
            If Len(fn) > 0 Then MRU_Files.Add(fn)
        Next
        MRU_Initialized = True
    End Sub

    Friend Function MRU_GetFile(ByVal idx As Integer) As String
        On Error Resume Next
        If Not MRU_Initialized Then MRU_Init()
        ' An index outside 1 to the count makes Item fail; On Error Resume Next then skips the
        ' Return, so the caller gets Nothing.
        Return MRU_Files.Item(idx)
    End Function

    Friend Function MRU_GetFileCount() As Integer
        On Error Resume Next
        If Not MRU_Initialized Then MRU_Init()
        Return MRU_Files.Count
    End Function

    Friend Function MRU_GetList() As Collection
        On Error Resume Next
        If Not MRU_Initialized Then MRU_Init()
        Return MRU_Files
    End Function

    ''' <summary>
    ''' Example: with eight names stored and a new fname, the new name goes to position 1 and the
    ''' ninth is dropped. If fname matched entry 3 in any letter case, that entry moves to the front
    ''' and the count stays eight.
    ''' </summary>
    Friend Sub MRU_SetFile(ByVal fname As String)
        On Error Resume Next
        If Not MRU_Initialized Then MRU_Init()
        Dim i As Integer
        For i = 1 To MRU_COUNT
            If i > MRU_Files.Count Then Exit For
            If LCase(MRU_Files.Item(i)) = LCase(fname) Then
                MRU_Files.Remove(i)
                Exit For
            End If
        Next
        If MRU_Files.Count > 0 Then
            ' Inserting before position 1 needs an existing item, which is why an empty list uses
            ' a plain Add.
            MRU_Files.Add(fname, , 1)
        Else
            MRU_Files.Add(fname)
        End If
        If MRU_Files.Count > MRU_COUNT Then MRU_Files.Remove(MRU_COUNT + 1)
        ' All eight slots are written, with empty strings past the end, so no stale name remains
        ' in the registry.
        For i = 1 To MRU_COUNT
            If i > MRU_Files.Count Then
                fname = ""
            Else
                fname = MRU_Files.Item(i)
            End If
            REG_SetString(HKey.CURRENT_USER, MRU_regpath, "mru" & VB6.Format(i), fname)
        Next
    End Sub

End Module
