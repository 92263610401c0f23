''' <summary>
''' Base for every output target of an import. Each subclass reports its allowed table and record
''' actions as a Capabilities bitmask, and the TableAction and RecordAction setters fold any
''' requested action onto an allowed one. The same choices are offered as strings for XML and as
''' combo entries in a property bag. Init must run first, since it stores the import and its fields
''' and derives the Action flags; ExportFieldsInit then maps fields to output columns, ConfirmDrop
''' decides whether a drop may go ahead, and RecordProcess sends each record to RecordInsert or
''' RecordUpdate and counts the result.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Public MustInherit Class iwoBase
    'use for sub objects
    Friend m_impwiz As ImportWizardSDK

    ''' <summary>
    ''' Reset by Init and raised by RecordProcess; each processed record adds one to exactly one of
    ''' the three counts, with failures going to the drop count.
    ''' </summary>
    Friend m_ImportInsertCount As Integer
    Friend m_ImportUpdateCount As Integer
    Friend m_ImportDropCount As Integer

    ''' <summary>
    ''' Written through the TableAction and RecordAction properties, which keep them to actions the
    ''' subclass allows, or 0 when none is allowed.
    ''' </summary>
    Friend m_TableAction As iwTableActionEnum
    Friend m_RecordAction As iwRecordActionEnum
    Friend m_PropertyBag As PropertyBag

    ''' <summary>
    ''' Derived from the two action enums by SetActions; they stay as they were if an action changes
    ''' after Init, until SetActions runs again.
    ''' </summary>
    Friend ActionDrop As Boolean
    Friend ActionEmpty As Boolean
    Friend ActionAppend As Boolean
    Friend ActionUpdate As Boolean
    Friend ActionInsert As Boolean

    Friend m_import As iwiBase_Import

    ''' <summary>
    ''' m_Fields comes from the import; m_ExportFields holds only the matched fields,
    ''' m_ExportFieldCount long, and m_UpdFields the exported fields marked as update keys.
    ''' </summary>
    Friend m_Fields() As iwoBase_Field
    Friend m_ExportFields() As iwoBase_Field
    Friend m_ExportFieldCount As Integer

    Friend m_UpdFields() As iwoBase_Field
    Friend m_UpdFieldCount As Integer

    ''' <summary>
    ''' Bit flags combined with Or; All is 31, and each allowed-check tests one bit with And.
    ''' </summary>
    Friend Enum CapabilitiesEnum
        TableAppend = 1
        TableEmpty = 2
        TableDrop = 4
        RecordInsert = 8
        RecordUpdate = 16
        ''' <summary>
        ''' Every table and record action.
        ''' </summary>
        All = TableAppend Or TableEmpty Or TableDrop Or RecordInsert Or RecordUpdate

    End Enum

    ''' <summary>
    ''' The value 0 is not a member and stands for no allowed action.
    ''' </summary>
    Friend Enum iwTableActionEnum
        Append = 1
        Empty = 2
        Drop = 3
        ConfirmDrop = 4
    End Enum
    Friend Enum iwRecordActionEnum
        Insert = 1
        Update = 2
        FirstUpdateThenInsert = 3
    End Enum

    Friend MustOverride Function Capabilities() As CapabilitiesEnum
    Friend MustOverride Sub SetDefaults(ByVal name As String)
    Friend MustOverride Function DatabaseOpen() As Boolean

    'Open or create or empty table
    Friend MustOverride Function TableOpen() As Boolean
    'Create table (make sure it does not exist first)
    Friend MustOverride Function TableCreate() As Boolean

    Protected MustOverride Function TableExists() As Boolean
    Protected MustOverride Sub TableDrop()

    Friend MustOverride Function RecordInsert() As Boolean
    Friend MustOverride Function RecordUpdate() As Boolean
    Friend MustOverride Sub TableClose()
    Friend MustOverride Sub DatabaseClose()
    Friend MustOverride Sub Dialog_ViewTable()
    Friend MustOverride Function StatName() As String

    Friend MustOverride Sub PropertyBag_Init()


    ''' <summary>
    ''' Each call builds new instances, so the caller gets objects with default actions rather than
    ''' shared ones.
    ''' </summary>
    Friend Shared Function GetOutputs() As iwoBase()

        Dim array As iwoBase() = {New iwoExcel2007(), New iwoAccess(), New iwoFileDelim(), New iwoFileHtml(), New iwoFileSql(), New iwoFileXml(), New iwoFileDbase(), New iwoDbOdbc(), New iwoDbSql(), New iwoDbOracle(), New iwoDbMysql(), New iwoDbPostgres(), New iwoExcel()}
        Return array

    End Function

    Sub New()
        ' These calls run the overridden Capabilities before the subclass constructor body, so
        ' Capabilities must not rely on state that constructor sets; if ConfirmDrop or Insert is
        ' not allowed, the setters pick a fallback.
        TableAction = iwTableActionEnum.ConfirmDrop
        RecordAction = iwRecordActionEnum.Insert
    End Sub

    ''' <summary>
    ''' The getter writes 0 as "ConfirmDrop". The setter reads only the first letter, ignoring case:
    ''' "drop" gives Drop, "confirm" gives ConfirmDrop, and an unknown or empty value gives
    ''' ConfirmDrop, which the TableAction setter may still replace.
    ''' </summary>
    <Xml.Serialization.XmlElement("TableAction")> Public Property TableAction_io() As String
        Get
            Select Case m_TableAction
                Case iwTableActionEnum.Append : Return "Append"
                Case iwTableActionEnum.Drop : Return "Drop"
                Case iwTableActionEnum.ConfirmDrop : Return "ConfirmDrop"
                Case iwTableActionEnum.Empty : Return "Empty"
            End Select
            Return "ConfirmDrop"
        End Get
        Set(ByVal Value As String)
            Select Case UCase(Microsoft.VisualBasic.Left(Value, 1))
                Case "A" : TableAction = iwTableActionEnum.Append
                Case "D" : TableAction = iwTableActionEnum.Drop
                Case "C" : TableAction = iwTableActionEnum.ConfirmDrop
                Case "E" : TableAction = iwTableActionEnum.Empty
                Case Else : TableAction = iwTableActionEnum.ConfirmDrop
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Same scheme as TableAction_io: "f..." gives FirstUpdateThenInsert, "u..." Update, anything
    ''' else Insert, and 0 is written out as "Insert".
    ''' </summary>
    <Xml.Serialization.XmlElement("RecordAction")> Public Property RecordAction_io() As String
        Get
            Select Case m_RecordAction
                Case iwRecordActionEnum.FirstUpdateThenInsert : Return "FirstUpdateThenInsert"
                Case iwRecordActionEnum.Insert : Return "Insert"
                Case iwRecordActionEnum.Update : Return "Update"

            End Select
            Return "Insert"
        End Get
        Set(ByVal Value As String)
            Select Case UCase(Microsoft.VisualBasic.Left(Value, 1))
                Case "F" : RecordAction = iwRecordActionEnum.FirstUpdateThenInsert
                Case "I" : RecordAction = iwRecordActionEnum.Insert
                Case "U" : RecordAction = iwRecordActionEnum.Update
                Case Else : RecordAction = iwRecordActionEnum.Insert
            End Select
        End Set
    End Property


    Friend Function TableActionAllowed(ByVal act As iwTableActionEnum) As Boolean
        Select Case act
            Case iwTableActionEnum.Append : Return ((Capabilities() And CapabilitiesEnum.TableAppend) <> 0)
            Case iwTableActionEnum.Drop : Return ((Capabilities() And CapabilitiesEnum.TableDrop) <> 0)
            ' ConfirmDrop needs the same TableDrop bit as Drop; only the prompt differs.
            Case iwTableActionEnum.ConfirmDrop : Return ((Capabilities() And CapabilitiesEnum.TableDrop) <> 0)
            Case iwTableActionEnum.Empty : Return ((Capabilities() And CapabilitiesEnum.TableEmpty) <> 0)
            Case Else : Return False
        End Select
    End Function

    Friend Property TableAction() As iwTableActionEnum
        Get
            Return m_TableAction
        End Get
        Set(ByVal Value As iwTableActionEnum)
            On Error Resume Next
            ' A refused request falls back in the order Append, Empty, ConfirmDrop, Drop. For
            ' example, asking for Drop on a target allowing TableAppend and TableEmpty stores
            ' Append; with no table bit at all the value becomes 0.
            If TableActionAllowed(Value) Then
                m_TableAction = Value
            ElseIf TableActionAllowed(iwTableActionEnum.Append) Then
                m_TableAction = iwTableActionEnum.Append
            ElseIf TableActionAllowed(iwTableActionEnum.Empty) Then
                m_TableAction = iwTableActionEnum.Empty
            ElseIf TableActionAllowed(iwTableActionEnum.ConfirmDrop) Then
                m_TableAction = iwTableActionEnum.ConfirmDrop
            ElseIf TableActionAllowed(iwTableActionEnum.Drop) Then
                m_TableAction = iwTableActionEnum.Drop
            Else
                m_TableAction = CType(0, iwTableActionEnum)
            End If
        End Set
    End Property

    Friend Function RecordActionAllowed(ByVal act As iwRecordActionEnum) As Boolean
        Select Case act
            Case iwRecordActionEnum.Insert : Return ((Capabilities() And CapabilitiesEnum.RecordInsert) <> 0)
            Case iwRecordActionEnum.Update : Return ((Capabilities() And CapabilitiesEnum.RecordUpdate) <> 0)
            ' Needs both the insert and the update bit.
            Case iwRecordActionEnum.FirstUpdateThenInsert : Return ((Capabilities() And CapabilitiesEnum.RecordInsert) <> 0) And ((Capabilities() And CapabilitiesEnum.RecordUpdate) <> 0)
            Case Else : Return False
        End Select
    End Function

    Friend Property RecordAction() As iwRecordActionEnum
        Get
            Return m_RecordAction
        End Get
        Set(ByVal Value As iwRecordActionEnum)
            On Error Resume Next
            ' The fallback order is Insert, then FirstUpdateThenInsert, then Update; if none is
            ' allowed the value becomes 0, and RecordProcess then counts every record as dropped.
            If RecordActionAllowed(Value) Then
                m_RecordAction = Value
            ElseIf RecordActionAllowed(iwRecordActionEnum.Insert) Then
                m_RecordAction = iwRecordActionEnum.Insert
            ElseIf RecordActionAllowed(iwRecordActionEnum.FirstUpdateThenInsert) Then
                m_RecordAction = iwRecordActionEnum.FirstUpdateThenInsert
            ElseIf RecordActionAllowed(iwRecordActionEnum.Update) Then
                m_RecordAction = iwRecordActionEnum.Update
            Else
                m_RecordAction = CType(0, iwRecordActionEnum)
            End If
        End Set
    End Property


    Friend ReadOnly Property PropertyBag() As PropertyBag
        Get
            ' PropertyBag_Init in the subclass must set m_PropertyBag, because
            ' PropertyBag_Init_BASE adds to m_PropertyBag.Properties and this getter returns the
            ' field as it stands.
            If m_PropertyBag Is Nothing Then Call PropertyBag_Init()
            Return m_PropertyBag
        End Get
    End Property
    ''' <summary>
    ''' Adds the two action combos under the given category. Keys are enum values and labels come
    ''' from the text table; only allowed actions are listed, and the Tag strings are what the
    ''' GetValue and SetValue handlers match on.
    ''' </summary>
    Friend Sub PropertyBag_Init_BASE(ByVal category As String)

        Dim hash As Hashtable

        Dim CurSpec As PropertySpec
        CurSpec = New PropertySpec(g_Text("propTableAction"), GetType(String), category, g_Text("propTableAction_ToolTip"), "ConfirmDrop")
        CurSpec.Tag = "TableAction"
        hash = New Hashtable
        If TableActionAllowed(iwTableActionEnum.ConfirmDrop) Then hash.Add(iwTableActionEnum.ConfirmDrop, g_Text("propTableAction_ActionConfirmDrop"))
        If TableActionAllowed(iwTableActionEnum.Drop) Then hash.Add(iwTableActionEnum.Drop, g_Text("propTableAction_ActionDrop"))
        If TableActionAllowed(iwTableActionEnum.Empty) Then hash.Add(iwTableActionEnum.Empty, g_Text("propTableAction_ActionEmpty"))
        If TableActionAllowed(iwTableActionEnum.Append) Then hash.Add(iwTableActionEnum.Append, g_Text("propTableAction_ActionAppend"))
        m_PropertyBag.Properties.Add(CurSpec.ComboList_Setup(hash))

        CurSpec = New PropertySpec(g_Text("propRecordAction"), GetType(String), category, g_Text("propRecordAction_ToolTip"), "Insert")
        CurSpec.Tag = "RecordAction"
        hash = New Hashtable
        If RecordActionAllowed(iwRecordActionEnum.Insert) Then hash.Add(iwRecordActionEnum.Insert, g_Text("propRecordAction_ActionInsert"))
        If RecordActionAllowed(iwRecordActionEnum.Update) Then hash.Add(iwRecordActionEnum.Update, g_Text("propRecordAction_ActionUpdate"))
        If RecordActionAllowed(iwRecordActionEnum.FirstUpdateThenInsert) Then hash.Add(iwRecordActionEnum.FirstUpdateThenInsert, g_Text("propRecordAction_ActionUpdateInsert"))
        m_PropertyBag.Properties.Add(CurSpec.ComboList_Setup(hash))

    End Sub

    ''' <summary>
    ''' Returns True when the tag is one of the two action properties, and False so the caller can
    ''' handle its own properties.
    ''' </summary>
    Friend Function PropertyBag_GetValue_BASE(ByVal sender As Object, ByVal e As PropertySpecEventArgs) As Boolean

        Select Case e.Property.Tag
            Case "TableAction"
                e.Value = e.Property.Combo_Value(TableAction)
                Return True

            Case "RecordAction"
                e.Value = e.Property.Combo_Value(RecordAction)
                Return True
        End Select

        Return False

    End Function

    Friend Function PropertyBag_SetValue_BASE(ByVal sender As Object, ByVal e As PropertySpecEventArgs) As Boolean

        ' Any set marks the model dirty, including tags this method does not handle.
        If Not m_impwiz Is Nothing Then m_impwiz.Model_IsDirty = True

        Select Case e.Property.Tag
            Case "TableAction"
                ' The chosen key goes through the TableAction setter, so the capability fallback
                ' still applies.
                TableAction = CType(e.Property.Combo_Key(e.Value), iwTableActionEnum)
                Return True

            Case "RecordAction"
                RecordAction = CType(e.Property.Combo_Key(e.Value), iwRecordActionEnum)
                Return True

        End Select


        Return False
    End Function

    Friend Function Init(ByVal import As iwiBase_Import) As Boolean

        m_import = import
        SetActions()
        'Get fields from import
        m_Fields = m_import.DataFields

        m_ImportInsertCount = 0
        m_ImportUpdateCount = 0
        m_ImportDropCount = 0

        ' An import without fields is logged and refused; the counters are already zeroed.
        If m_Fields Is Nothing Then
            m_import.Log_Message(g_Text("errNoFields"))
            Return False
        End If

        'Defaults
        Dim fld As iwoBase_Field
        For Each fld In m_Fields
            ' -1 marks a field as not mapped to any output column until ExportFieldsInit sets its
            ' index.
            fld.TblColumn = -1
        Next

        Return True

    End Function

    ''' <summary>
    ''' A quiet import returns False for ConfirmDrop, so without a user to ask the table is not dropped. Only
    ''' ConfirmDrop prompts; every other action returns True.
    ''' </summary>
    Friend Function ConfirmDrop() As Boolean
        If Not m_import Is Nothing Then
            If m_import.m_ImportQuiet AndAlso m_TableAction = iwTableActionEnum.ConfirmDrop Then Return False
        End If

        If m_TableAction = iwTableActionEnum.ConfirmDrop Then

            ' The stopwatch is stopped while the message box waits and is restarted on both
            ' answers.
            StopWatch_Stop()
            If IW_MsgBx("The output table exists, do you want to delete it and create a new table?", MsgBoxStyle.YesNo, 0, "", -1) = MsgBoxResult.Yes Then
                StopWatch_Start()
                Return True
            Else
                m_import.Log_Message(g_Text("errConfirmDel"))
                StopWatch_Start()
                Return False
            End If
        Else
            Return True
        End If
    End Function

    Friend Sub SetActions()
        ' ConfirmDrop sets ActionDrop too; the prompt itself is handled by ConfirmDrop().
        ActionDrop = ((m_TableAction = iwTableActionEnum.Drop) Or (m_TableAction = iwTableActionEnum.ConfirmDrop))
        ActionEmpty = (m_TableAction = iwTableActionEnum.Empty)
        ActionAppend = (m_TableAction = iwTableActionEnum.Append)

        ActionInsert = ((m_RecordAction = iwRecordActionEnum.Insert) Or (m_RecordAction = iwRecordActionEnum.FirstUpdateThenInsert))
        ActionUpdate = ((m_RecordAction = iwRecordActionEnum.Update) Or (m_RecordAction = iwRecordActionEnum.FirstUpdateThenInsert))

        ' ActionInsert is forced True when neither flag is set, as when m_RecordAction is 0.
        If Not (ActionInsert Or ActionUpdate) Then ActionInsert = True
    End Sub

    Friend Sub RecordProcess()

        ' Uses the enum, not the Action flags. With FirstUpdateThenInsert, RecordInsert runs only
        ' when RecordUpdate returns False; for example, 10 records with 3 updated, 6 inserted and
        ' 1 failing both give counts 3, 6 and 1.
        Select Case m_RecordAction
            Case iwRecordActionEnum.FirstUpdateThenInsert

                If RecordUpdate() Then
                    m_ImportUpdateCount += 1
                ElseIf RecordInsert() Then
                    m_ImportInsertCount += 1
                Else
                    m_ImportDropCount += 1
                End If

            Case iwRecordActionEnum.Insert
                If RecordInsert() Then
                    m_ImportInsertCount += 1
                Else
                    m_ImportDropCount += 1
                End If

            Case iwRecordActionEnum.Update
                If RecordUpdate() Then
                    m_ImportUpdateCount += 1
                Else
                    m_ImportDropCount += 1
                End If

            Case Else
                m_ImportDropCount += 1

        End Select

    End Sub

    ''' <summary>
    ''' Matches field names to the output column names, ignoring case, and gives each matched field
    ''' the index of its column. For example, names {"ID", "Name"} with fields name, id, age give
    ''' name column 1 and id column 0, skip age, and leave m_ExportFields as name, id in m_Fields
    ''' order. Needs m_Fields from Init.
    ''' </summary>
    Friend Function ExportFieldsInit(ByVal fldnames() As String) As Boolean

        Dim i As Integer
        Dim fld As iwoBase_Field
        Dim name_count As Integer
        If fldnames Is Nothing Then
            ' With no names the inner loop runs zero times, every field is skipped, and the
            ' function returns False.
            name_count = -1
        Else
            name_count = fldnames.Length - 1
        End If

        m_ExportFieldCount = 0

        'convert field array to list
        ReDim Preserve m_ExportFields(m_Fields.Length)
        For Each fld In m_Fields
            fld.Skip = True
            If Not fld.Name Is Nothing Then
                For i = 0 To name_count
                    If Not fldnames(i) Is Nothing Then
                        ' Exit For keeps the first matching column, so if fldnames repeats a name
                        ' the later index is never used.
                        If fld.Name.ToLower = fldnames(i).ToLower Then
                            fld.TblColumn = i
                            fld.Skip = False
                            m_ExportFields(m_ExportFieldCount) = fld
                            'PERF: Faster than preserve all with large arr 
                            'it is much faster to incement here and just do one at the end
                            m_ExportFieldCount += 1
                            Exit For
                        End If
                    End If
                Next
            End If
        Next

        If m_ExportFieldCount = 0 Then
            m_import.Log_Message(g_Text("errNoOutputFields"))
            Return False
        End If

        'Fix array to actual field count
        ReDim Preserve m_ExportFields(m_ExportFieldCount - 1)

        ' Every update key must be among the exported fields; the err flag lets the loop log each
        ' missing one before returning False.
        If ActionUpdate Then
            'Find update fields
            Dim err As Boolean = False
            m_UpdFieldCount = 0
            For Each fld In m_Fields
                If fld.UpdateKey Then
                    If fld.Skip Then
                        m_import.Log_Message(g_Text("errUpdFieldMissing", fld.Name))
                        err = True
                    Else
                        ReDim Preserve m_UpdFields(m_UpdFieldCount)                       'Not m_UpdFieldCount - 1!!
                        m_UpdFields(m_UpdFieldCount) = fld
                        m_UpdFieldCount += 1
                    End If
                End If
            Next

            If err Then Return False

            If m_UpdFieldCount = 0 Then
                m_import.Log_Message(g_Text("errNoUpdFields"))
                Return False
            End If
        End If

        Return True

    End Function


End Class
