Partial Friend Class iwiBaseMrk_Import
	
	Inherits iwiBase_Import
	
	Friend m_iwi As iwiBase
	Private m_ImportMarkers() As ImpMarker_Type
	Private m_Feeder As iwiBase_Feeder
	Private export_RecordChanged As Boolean
	
	Friend Sub New(ByVal m_iwi As iwiBase, ByVal m_Feeder As IW2019MAIN.iwiBase_Feeder)
		MyBase.New()
		'*
		Me.m_iwi = m_iwi
		Me.m_Feeder = m_Feeder
		'*
		Me.m_Feeder.m_iwi = m_iwi
		Me.m_Feeder.m_ErrorMessageDelegate = AddressOf Log_Message
		'*
	End Sub
	
	Protected Overloads Overrides Function ImportInit_Local() As Boolean
        Try
            '*
            m_iwi = m_model.Input()
            '*
            If m_iwi.SourceFile_exp = "" Or IsDBNull(m_iwi.SourceFile_exp) Then
                Log_Message(g_Text("errNoSourceFile"))
                Return False
            End If
            '*
            ImportInit_LoadModel()
            '*
            m_Feeder.m_iwi = m_iwi
            m_Feeder.Init()
            '*
            FooterMarkerInit()
            '*
            StopWatch_ResetStart()
            '*
            m_FetchRow_State = 0
            Return True
            '*
        Catch excpt As System.Exception
            Log_Message(g_Text("warnOther") & " iwBaseMrk_Import.ImportInit_local: " & excpt.Message)
            Return False
        End Try
    End Function
    Private m_ImportMarkerCount As Integer
    Private Sub ImportInit_LoadModel()
        Dim fld As iwiBase_Field
        Dim mark As iwiBase_Marker
        '*
        ReDim m_ImportMarkers(0)
        m_ImportMarkers(0).FieldCount = 0
        m_ImportMarkerCount = 0
        '*
        For Each fld In m_iwi.Fields
            fld.i_MarkerFound = False
        Next
        '*
        For Each mark In m_iwi.Markers
            ImportInit_AddMarker(mark)
        Next mark
        '*
        For Each fld In m_iwi.Fields
            If (fld.i_MarkerFound = False) And (fld.m_ConvType <> iwiBase_Field.ConvTypeEnum.Variable) And (fld.m_ConvType <> iwiBase_Field.ConvTypeEnum.Formula) Then
                '* Log details
                Log_Message(g_Text("warnUndefMarker", fld.m_MarkerNo, fld.Name))
            End If
        Next fld
    End Sub
    Private Sub ImportInit_AddMarker(ByRef mrk As iwiBase_Marker)
        Dim I As Integer
        '*
        On Error Resume Next
        mrk.MatchInit()
        '*
        If (mrk.RegExpUsed = True) Then
            i_RegexpUsed = True
        End If
        '*
        If (mrk.m_Type = iwiBase_Marker.MarkerTypeEnum.Discard) Then
            Exit Sub
        End If
        '*
        If (mrk.m_Type <> iwiBase_Marker.MarkerTypeEnum.Footer) Then
            For I = 0 To m_iwi.Fields.Length - 1
                If (m_iwi.Fields(I).m_MarkerNo = mrk.m_MarkerNo) Then
                    Exit For
                End If
            Next
            If I >= m_iwi.Fields.Length Then
                Exit Sub
            End If
        End If
        '*
        ReDim Preserve m_ImportMarkers(m_ImportMarkerCount)
        With m_ImportMarkers(m_ImportMarkerCount)
            .Marker = mrk
            .FieldCount = 0
            '*
            For I = 0 To m_iwi.Fields.Length - 1
                If (m_iwi.Fields(I).m_MarkerNo = mrk.m_MarkerNo) Then
                    ReDim Preserve .Fields(.FieldCount)
                    m_iwi.Fields(I).i_MarkerFound = True
                    .Fields(.FieldCount) = m_iwi.Fields(I)
                    .FieldCount = .FieldCount + 1
                End If
            Next
            '*
            If (.FieldCount = 0) Then
                Log_Message(g_Text("warnMarkerWoFields", mrk.m_MarkerNo))
            End If
            '*
        End With
        '*
        m_ImportMarkerCount = m_ImportMarkerCount + 1
        '*
    End Sub
    '*
    Private m_FetchRow_State As Integer
    Protected Overloads Overrides Function ImportFetchRow_Local() As Boolean
        Static m_FeederLineNo As Integer
        Static m_ImportMarkerNo As Integer
        Static mark As iwiBase_Marker
        Dim I As Integer
        '*
        Select Case m_FetchRow_State
            Case 0
            Case 1 : GoTo FetchRow_State_1
            Case 2 : GoTo FetchRow_State_2
            Case 3 : GoTo FetchRow_State_3
        End Select
        '*
        While m_ImportRunning
            '*
            Do
                If Not ImportFetchRow_NextFile() Then
                    Exit While
                End If
                '* inport_File
                If m_Feeder.OpenFile(impvar_File) Then
                    Exit Do
                End If
            Loop
            '*
            For I = 0 To m_ImportMarkerCount - 1
                m_ImportMarkers(I).StartRecordActive = False
            Next
            '*
            FooterMarkerOpenFile(impvar_File)
            export_RecordChanged = False
            '*
            m_FeederLineNo = 0
            Do While Not m_Feeder.m_Buf.GetField_LoadNewData(m_FeederLineNo, 0) Is Nothing
                ' Messages are pumped only on a foreground thread: from the preview's background
                ' worker, DoEvents can deadlock with the window's own thread and hang the preview.
                If Not System.Threading.Thread.CurrentThread.IsBackground Then System.Windows.Forms.Application.DoEvents()
                If Not m_ImportRunning Then Exit While
                impvar_Line = m_Feeder.m_Buf(m_FeederLineNo)
                '*
                m_ImportMarkerNo = 0
                Do While m_ImportMarkerNo < m_ImportMarkerCount
                    '*
                    mark = m_ImportMarkers(m_ImportMarkerNo).Marker
                    If (mark.m_Type = iwiBase_Marker.MarkerTypeEnum.Footer) Then
                        FooterMarkerImport(m_ImportMarkerNo, m_FeederLineNo)
                        GoTo NextMarker
                    End If
                    '*
                    If (mark.Match(m_Feeder.m_Buf, m_FeederLineNo) = False) Then
                        GoTo NextMarker
                    End If
                    '*
                    If (mark.m_Type = iwiBase_Marker.MarkerTypeEnum.StartRecord) Then
                        If m_ImportMarkers(m_ImportMarkerNo).StartRecordActive Then
                            export_RecordChanged = False
                            If ImportFetchRow_Append_BASE() Then
                                '** output record
                                m_FetchRow_State = 3
                                Return True
                            End If
                        Else
                            m_ImportMarkers(m_ImportMarkerNo).StartRecordActive = True
                        End If
                    End If
                    '*
FetchRow_State_3:
                    '*
                    ImportFetchRow_ExportMarkerFields(m_ImportMarkers(m_ImportMarkerNo), m_Feeder, m_FeederLineNo)
                    '*
                    If (mark.m_Type = iwiBase_Marker.MarkerTypeEnum.Record) Then
                        export_RecordChanged = False
                        If ImportFetchRow_Append_BASE() Then
                            '** output record
                            m_FetchRow_State = 1
                            Return True
                        End If
                    End If
FetchRow_State_1:
NextMarker:
                    m_ImportMarkerNo += 1
                Loop
                '*
                m_FeederLineNo += 1
            Loop
            '*
            If export_RecordChanged Then
                '* Remaining record
                export_RecordChanged = False
                If ImportFetchRow_Append_BASE() Then
                    '** output record
                    m_FetchRow_State = 2
                    Return True
                End If
FetchRow_State_2:
            End If
            '*
            FooterMarkerClose()
            m_Feeder.CloseFile()
            '*
        End While
        '*
        ImportClose()
        '*
        ImportFetchRow_Local = False
    End Function
    Private Sub ImportFetchRow_ExportMarkerFields(ByRef impmrk As ImpMarker_Type, ByRef feeder As iwiBase_Feeder, ByRef Line As Integer)
        Dim fld As iwiBase_Field
        '*
        '* Move Data to Marker fields
        If impmrk.Fields Is Nothing Then Exit Sub
        '*
        export_RecordChanged = True
        For Each fld In impmrk.Fields
            fld.DataField.Data = feeder.GetFieldData(fld, Line)
            '*
            Try
                ImportFetchRow_FieldConvert_BASE(fld, False)
            Catch excpt As System.Exception
                Log_Message(g_Text("warnRecordAppend", excpt.Message, fld.Name, fld.DataField.Data))
            End Try
            '*
        Next
    End Sub
    '*
    Protected Overloads Overrides Sub ImportClose_Local()
        '*
        On Error Resume Next
        m_Feeder.CloseFile()
        '*
    End Sub
    Private Sub FooterMarkerInit()
        Dim uu As Integer
        For uu = 0 To m_ImportMarkerCount - 1
            If m_ImportMarkers(uu).Marker.m_Type = iwiBase_Marker.MarkerTypeEnum.Footer Then
                With m_ImportMarkers(uu)
                    .FooterFeeder = m_Feeder.Clone
                    .FooterFeeder.m_iwi = m_iwi
                    .FooterFeeder.Init()
                End With
            End If
        Next
    End Sub
    Private Sub FooterMarkerOpenFile(ByRef fname As Object)
        Dim uu As Integer
        For uu = 0 To m_ImportMarkerCount - 1
            If m_ImportMarkers(uu).Marker.m_Type = iwiBase_Marker.MarkerTypeEnum.Footer Then
                With m_ImportMarkers(uu)
                    .FooterFeeder.OpenFile(impvar_File)
                    .FooterLineNo = -1
                End With
            End If
        Next
    End Sub
    Private Sub FooterMarkerImport(ByVal markerno As Integer, ByVal LineNo As Integer)
        Dim uu As Integer
        '*
        With m_ImportMarkers(markerno)
            If .FooterLineNo < LineNo Then
NextLine:
                .FooterLineNo = .FooterLineNo + 1
                If .FooterFeeder.m_Buf.GetField_LoadNewData(.FooterLineNo, 0) Is Nothing Then
                    .FooterLineNo = 2000000000
                    For uu = 0 To .FieldCount - 1
                        .Fields(uu).DataField.Data = System.DBNull.Value
                        ImportFetchRow_FieldConvert_BASE(.Fields(uu), False)
                    Next uu
                    Exit Sub
                End If
                If .Marker.Match(.FooterFeeder.m_Buf, .FooterLineNo) = False Then GoTo NextLine
                '*
                '* Move Data to Marker fields
                ImportFetchRow_ExportMarkerFields(m_ImportMarkers(markerno), .FooterFeeder, .FooterLineNo)
                '*
            End If
        End With
        '*
    End Sub
    Private Sub FooterMarkerClose()
        Dim uu As Integer
        For uu = 0 To m_ImportMarkerCount - 1
            If m_ImportMarkers(uu).Marker.m_Type = iwiBase_Marker.MarkerTypeEnum.Footer Then
                m_ImportMarkers(uu).FooterFeeder.CloseFile()
            End If
        Next
    End Sub
    '*
    Friend Overloads Overrides Function ImportProgress_FilePercent() As Single
        If m_Feeder Is Nothing Then
            Return 0
        Else
            Return m_Feeder.ProgressPercent
        End If
    End Function
    '*
End Class

''' <summary>
''' A marker of the model during an import, with the fields it fills and, for a footer marker, the
''' second reader that looks ahead for it.
''' </summary>
Friend Structure ImpMarker_Type
	Dim Marker As iwiBase_Marker
	Dim Fields() As iwiBase_Field
	Dim FieldCount As Integer
	Dim FooterFeeder As iwiBase_Feeder
	Dim FooterLineNo As Integer
	Dim StartRecordActive As Boolean
End Structure
