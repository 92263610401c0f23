Imports System.Runtime.InteropServices
Imports System.Xml.Serialization

''' <summary>
''' Engine-specific implementation behind iwoAccess. Every member of iwoAccess forwards to one
''' instance of a subclass of this class.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend MustInherit Class iwoAccessBase

    Friend m_iwo As iwoAccess

    '''////////////////////////////////////////////////////////////////////////
    Friend MustOverride Function Capabilities() As iwoBase.CapabilitiesEnum
    Friend MustOverride Sub DatabaseClose()
    Friend MustOverride Function DatabaseOpen() As Boolean
    Friend MustOverride Sub Dialog_ViewTable()
    Friend MustOverride Sub PropertyBag_Init()
    Friend MustOverride Function RecordInsert() As Boolean
    Friend MustOverride Function RecordUpdate() As Boolean
    Friend MustOverride Sub SetDefaults(ByVal name As String)
    Friend MustOverride Function StatName() As String
    Friend MustOverride Sub TableClose()
    Friend MustOverride Function TableCreate() As Boolean
    Friend MustOverride Sub TableDrop()
    Friend MustOverride Function TableExists() As Boolean
    Friend MustOverride Function TableOpen() As Boolean
End Class

#Region "Specific Access Class"
''' <summary>
''' Access output that picks the engine wrapper once, in the constructor, and forwards every
''' operation to it.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class iwoAccess
    Inherits iwoBase

    '--------------------------------------------------------------------------
    Private m_acc As iwoAccessBase

    Public Sub New() ' constructor
        MyBase.New() ' base constructor
        Try
            Dim vers As String = ""
            ' Throws when the DAO 12.0 engine is not registered. The catch below then leaves m_acc
            ' unset.
            Dim dbe As Object = CreateObject("DAO.DBEngine.120")
            vers = (dbe.Version)
            ' A registered engine that reports an empty version is handled like a missing engine.
            If vers = "" Then
                m_acc = New iwoAccess2003(Me)
            Else
                m_acc = New iwoAccess2007(Me)
            End If
        Catch ex As Exception
            ' engine not available, the fallback below applies
        End Try
        ' Covers both the exception path and an empty version, so m_acc is always set when the
        ' constructor returns.
        If m_acc Is Nothing Then
            m_acc = New iwoAccess2003(Me)
        End If
        ' Defaults apply before any loaded settings are assigned, so saved values override them.
        Me.TableAction = iwTableActionEnum.ConfirmDrop
        Me.RecordAction = iwRecordActionEnum.Insert
    End Sub

    '''<display order="1" ControlType="FilePath" type="String" ReadOnly="No" FilterIndex="1" Filter="Access Database Files (*.accdb)|*.accdb|Legacy Access Database Files (*.mdb)|*.mdb" DefaultExt="accdb">access database file path</display>
    <XmlElement("DatabaseFile")> _
    Public m_DatabaseFile As String = ""

    '''<display order="2" ControlType="TextBox" ValidValues="*" type="String">Access table name</display>
    <XmlElement("TableName")> _
    Public m_TableName As String = ""

    '''<display order="3" ControlType="TextBox" hide="Yes" ValidValues="*" type="String">Connect string</display>
    <XmlElement("ConnectString")> _
    Public m_ConnectStringDao As String = "" ' not used - obsolete, kept for backwards compatibility

    '''<display order="4" ControlType="TextBox" hide="Yes" ValidValues="*" type="Integer">Access version</display>
    <XmlElement("AccessVersion")> _
    Public m_AccessVersion As Integer = 0 ' not used - obsolete, kept for backwards compatibility

    '''<display order="5" ControlType="TextBox" hide="Yes" ValidValues="*" type="String">Database username (optional)</display>
    <XmlElement("Username")> _
    Public m_Username As String = ""

    '''<display order="6" ControlType="TextBox" hide="Yes" ValidValues="*" type="String">Database user password (optional)</display>
    <XmlElement("Password")> _
    Public m_Password As String = ""

    '''<display order="7" ControlType="FilePath" hide="Yes" type="String" ReadOnly="No">workgroup file path</display>
    <XmlElement("WorkgroupFile")> _
    Public m_WorkgroupFile As String = ""

    '''<display order="8" ControlType="TextBox" hide="Yes" ValidValues="*" type="String">SQL to run once before data is fed to the table</display>
    <XmlElement("PreImportSQL")> _
    Public m_PreImportSQL As String = ""

    '''<display order="9" ControlType="TextBox" hide="Yes" ValidValues="*" type="String">SQL to run once after all data has been fed to the table</display>
    <XmlElement("PostImportSQL")> _
    Public m_PostImportSQL As String = ""

    ''' <summary>
    ''' Accepts the older SqlPre element when reading and stores it in m_PreImportSQL. The getter
    ''' returns Nothing, so XmlSerializer never writes this element back.
    ''' </summary>
    <XmlElement("SqlPre")> _
    Public Property m_obsolete_SqlPre As String
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
            m_PreImportSQL = value
        End Set
    End Property

    ''' <summary>
    ''' Same as SqlPre: old SqlPost values load into m_PostImportSQL and are not written again.
    ''' </summary>
    <XmlElement("SqlPost")> _
    Public Property m_obsolete_SqlPost As String
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
            m_PostImportSQL = value
        End Set
    End Property


    Public Overrides Function ToString() As String
        Return m_acc.ToString
    End Function


    Friend Overrides Function Capabilities() As iwoBase.CapabilitiesEnum
        ' Reports no capabilities when no engine wrapper is set.
        If m_acc Is Nothing Then Return 0
        Return m_acc.Capabilities
    End Function

    Friend Overrides Sub DatabaseClose()
        m_acc.DatabaseClose()
    End Sub

    Friend Overrides Function DatabaseOpen() As Boolean
        Return m_acc.DatabaseOpen
    End Function

    Friend Overrides Sub Dialog_ViewTable()
        m_acc.Dialog_ViewTable()
    End Sub

    Friend Overrides Sub PropertyBag_Init()
        m_acc.PropertyBag_Init()
    End Sub

    Friend Overrides Function RecordInsert() As Boolean
        Return m_acc.RecordInsert
    End Function

    Friend Overrides Function RecordUpdate() As Boolean
        Return m_acc.RecordUpdate
    End Function

    Friend Overrides Sub SetDefaults(ByVal name As String)
        m_acc.SetDefaults(name)
    End Sub

    Friend Overrides Function StatName() As String
        Return m_acc.StatName
    End Function

    Friend Overrides Sub TableClose()
        m_acc.TableClose()
    End Sub

    Friend Overrides Function TableCreate() As Boolean
        Return m_acc.TableCreate
    End Function

    Protected Overrides Sub TableDrop()
        m_acc.TableDrop()
    End Sub

    Protected Overrides Function TableExists() As Boolean
        Return m_acc.TableExists
    End Function

    Friend Overrides Function TableOpen() As Boolean
        Return m_acc.TableOpen
    End Function

End Class
#End Region
