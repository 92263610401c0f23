' Models an Excel import spec. It holds typed field and marker arrays, header-row settings and a
' cell range, and it builds the importer and design form for this source. The base class reaches
' the arrays through the Fields and Markers overrides, which hand out the typed arrays as base
' arrays. The add and delete methods grow and shrink those arrays one slot at a time with ReDim
' Preserve. CreateImportClass pairs the spec with an iwiExcel_Feeder inside the shared
' marker-based importer.
Imports System.Xml.Serialization

<System.Runtime.InteropServices.ComVisible(False)> Public Class iwiExcel
    Inherits iwiBase

    Public m_ExcelRange As String

    Friend Overrides Function DesignItem_Init() As Boolean
        Dim tpProp As String
        PropertyBag_Specs_Init()

        ' The category label is a fixed literal, not a translated string.
        tpProp = "File Properties"
        PropertyBag_AddTag("SkipNumLines", tpProp)
        PropertyBag_AddTag("Year2000Cutoff", tpProp)
    End Function

    <System.Xml.Serialization.XmlElement("FieldNameLine")> Public Property FieldNameLine_io() As Integer
        Get
            FieldNameLine_io = m_FieldNameLine
        End Get
        Set(ByVal Value As Integer)
            m_FieldNameLine = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("FieldNameChars")> Public Property FieldNameChars_io() As FieldNameCharsEnum
        Get
            FieldNameChars_io = m_FieldNameChars
        End Get
        Set(ByVal Value As FieldNameCharsEnum)
            m_FieldNameChars = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("FieldNameCase")> Public Property FieldNameCase_io() As FieldNameCaseEnum
        Get
            FieldNameCase_io = m_FieldNameCase
        End Get
        Set(ByVal Value As FieldNameCaseEnum)
            m_FieldNameCase = Value
        End Set
    End Property

    Friend Overrides Function StatName() As String
        StatName = "IE"
    End Function

    Friend Overrides Function CreateImportClass() As iwiBase_Import
        Return New iwiBaseMrk_Import(Me, New iwiExcel_Feeder)
    End Function

    Friend Shadows m_Fields() As iwiExcel_Field
    ''' <summary>
    ''' The getter hands out the typed array through array covariance, so storing a non-Excel field
    ''' into it through the base type throws ArrayTypeMismatchException. The setter's CType succeeds
    ''' only when the incoming array really is an iwiExcel_Field array.
    ''' </summary>
    Friend Overrides Property Fields() As iwiBase_Field()
        Get
            Fields = m_Fields
        End Get
        Set(ByVal Value As iwiBase_Field())
            m_Fields = CType(Value, iwiExcel_Field())
        End Set
    End Property

    Friend Overrides Sub Field_Delete(ByRef fld As iwiBase_Field)
        Dim index As Integer
        Dim i As Integer
        Dim a_len As Integer

        If m_Fields Is Nothing Then Exit Sub

        ' IndexOf matches by Equals. A field that is not in the list leaves the array untouched.
        index = Array.IndexOf(m_Fields, fld)
        If index < 0 Then Exit Sub

        a_len = m_Fields.Length
        For i = index To a_len - 2
            m_Fields(i) = m_Fields(i + 1)
        Next i
        ' Drops the last slot, which is now a duplicate after the left shift. Deleting the only
        ' field gives ReDim Preserve m_Fields(-1), which is a zero-length array, not Nothing.
        ReDim Preserve m_Fields(a_len - 2)
    End Sub

    Friend Overrides Function Field_Add(ByRef fld As iwiBase_Field) As iwiBase_Field
        Dim a_len As Integer

        If m_Fields Is Nothing Then a_len = 0 Else a_len = m_Fields.Length()

        ReDim Preserve m_Fields(a_len)
        ' Because fld is ByRef, a field created here is also handed back in the caller's variable.
        If fld Is Nothing Then fld = New iwiExcel_Field
        If fld.Name = "" Then fld.Name = NextFieldName("Field")
        m_Fields(a_len) = CType(fld, iwiExcel_Field)
        Return fld
    End Function

    Friend Shadows m_Markers() As iwiDelim_Marker
    Friend Overrides Property Markers() As iwiBase_Marker()
        Get
            Markers = m_Markers
        End Get
        Set(ByVal Value As iwiBase_Marker())
            m_Markers = CType(Value, iwiDelim_Marker())
        End Set
    End Property

    Friend Overrides Sub Marker_Delete(ByRef arri As iwiBase_Marker)
        Dim index As Integer
        Dim i As Integer
        Dim a_len As Integer

        If m_Markers Is Nothing Then Exit Sub

        index = Array.IndexOf(m_Markers, arri)
        If index < 0 Or index >= m_Markers.Length Then Exit Sub

        a_len = m_Markers.Length
        For i = index To a_len - 2
            m_Markers(i) = m_Markers(i + 1)
        Next i
        ReDim Preserve m_Markers(a_len - 2)
    End Sub

    Friend Overrides Function Marker_Add(ByRef arri As iwiBase_Marker) As Integer
        Dim i As Integer

        If m_Markers Is Nothing Then i = 0 Else i = m_Markers.Length
        ReDim Preserve m_Markers(i)
        If arri Is Nothing Then arri = New iwiDelim_Marker
        m_Markers(i) = CType(arri, iwiDelim_Marker)
        ' Returns the zero-based slot of the new marker, which equals the old length.
        Marker_Add = i
    End Function

    Friend Overrides Sub ShowDesignDialog(ByVal impwiz As ImportWizardSDK)
        Try
            Dim tform As New iwiExcel_frmDesign
            tform.ShowForm(impwiz)
        Catch excp As System.Exception
            ' Any failure while opening the form is shown with its full text and stack trace, and
            ' is not rethrown.
            bas_Global.g_MsgBx(excp.ToString, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Public Sub New()
        MyBase.New()

        ' Gives the range a non-Nothing starting value. The public parameterless constructor also
        ' lets XmlSerializer create the object.
        m_ExcelRange = ""
    End Sub
End Class
