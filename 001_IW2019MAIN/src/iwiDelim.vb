' Holds the settings of a delimited-text import format: its fields and markers, the delimiter and
' text qualifier in friendly form, and an AllowMultiline flag. The designer edits it through a
' property bag whose extra tags go under File Properties. CreateImportClass pairs the format with
' a delimited feeder for the import itself. Fields and markers live in plain arrays that the add
' and delete methods grow and shrink in place, keeping their order.
Option Strict On
Option Explicit On


<System.Runtime.InteropServices.ComVisible(False)>
Public Class iwiDelim
  Inherits iwiBase

  Friend m_Fields() As iwiDelim_Field
  Friend m_Markers() As iwiDelim_Marker

  ''' <summary>
  ''' Kept in friendly form such as "{COMMA}". Delimiter and TextQualifier return it converted by
  ''' unfriendly_Delim.
  ''' </summary>
  <System.Xml.Serialization.XmlElement("Delimiter")> Public m_Delimiter_FR As String = "{COMMA}"
  <System.Xml.Serialization.XmlElement("TextQualifier")> Public m_TextQualifier_FR As String = """"
  <System.Xml.Serialization.XmlElement("AllowMultiline")> Public m_AllowMultiline As Boolean = True

#Region " Design Item Implementation " ' ------------------------------------------------------------------ '
  Friend Overrides Function DesignItem_Init() As Boolean
    PropertyBag_Specs_Init()

    PropertyBag_AddTag("SkipNumLines", "File Properties")
    PropertyBag_AddTag("Year2000Cutoff", "File Properties")
    PropertyBag_AddTag("FirstByteOffset", "File Properties")
    PropertyBag_AddTag("LineLength", "File Properties")
    PropertyBag_AddTag("CodePage", "File Properties")
    PropertyBag_AddTag("NewLineDelimiter", "File Properties")

    Return False
  End Function

  Friend Overrides Sub PropertyBag_GetValue(sender As Object, e As PropertySpecEventArgs)
    ' Every tag falls through to the base class.
    Select Case e.Property.Tag
      Case Else : MyBase.PropertyBag_GetValue(sender, e)
    End Select
  End Sub

  Friend Overrides Sub PropertyBag_SetValue(sender As Object, e As PropertySpecEventArgs)
    Select Case e.Property.Tag
      Case Else : MyBase.PropertyBag_SetValue(sender, e)
    End Select
  End Sub
#End Region

#Region " Friend Properties - Format FR " ' --------------------------------------------------------------------- '
  ''' <summary>
  ''' These wrappers let XML serialization store field-name settings that are not declared in this
  ''' class under their own element names.
  ''' </summary>
  <System.Xml.Serialization.XmlElement("FieldNameLine")>
  Public Property FieldNameLine_io As Integer
    Get
      Return m_FieldNameLine
    End Get
    Set(value As Integer)
      m_FieldNameLine = value
    End Set
  End Property

  <System.Xml.Serialization.XmlElement("FieldNameChars")>
  Public Property FieldNameChars_io As FieldNameCharsEnum
    Get
      Return m_FieldNameChars
    End Get
    Set(value As FieldNameCharsEnum)
      m_FieldNameChars = value
    End Set
  End Property

  <System.Xml.Serialization.XmlElement("FieldNameCase")>
  Public Property FieldNameCase_io As FieldNameCaseEnum
    Get
      Return m_FieldNameCase
    End Get
    Set(value As FieldNameCaseEnum)
      m_FieldNameCase = value
    End Set
  End Property
#End Region '--------------------------------------------------------------------------------------------- '

#Region " Friend Implementation " ' ----------------------------------------------------------------------- '
  Friend Overrides Function StatName() As String
    Return "ID"
  End Function

  Friend Overrides Function CreateImportClass() As iwiBase_Import
    ' Importing uses the shared marker-based importer with a delimited feeder.
    Return New iwiBaseMrk_Import(Me, New iwiDelim_Feeder)
  End Function

  Friend Overrides Sub ShowDesignDialog(impwiz As ImportWizardSDK)
    ' An error while opening the designer is shown in a message box rather than thrown to the
    ' caller.
    Try
      Dim demo = New iwiDelim_frmDesign : demo.ShowForm(impwiz)
    Catch ex As Exception : g_MsgBx(ex.ToString, MsgBoxStyle.OkOnly)
    End Try
  End Sub

  Friend Overrides Property Fields As iwiBase_Field()
    Get
      Return m_Fields
    End Get
    Set(value As iwiBase_Field())
      ' The incoming array must really be an iwiDelim_Field array, or the cast throws
      ' InvalidCastException.
      m_Fields = CType(value, iwiDelim_Field())
    End Set
  End Property

  Friend Overrides Sub Field_Delete(ByRef fld As iwiBase_Field)
    If m_Fields Is Nothing Then Exit Sub

    'Look up fld
    Dim index As Integer = Array.IndexOf(m_Fields, fld)
    If index < 0 Then Exit Sub

    'Remove item from list:
    Dim i As Integer
    Dim count As Integer = m_Fields.Length - 1
    For i = index To count - 1
      m_Fields(i) = m_Fields(i + 1)
    Next

    'Clean up array
    ReDim Preserve m_Fields(count - 1)
  End Sub

  Friend Overrides Function Field_Add(ByRef fld As iwiBase_Field) As iwiBase_Field
    'Determine array size and redim preserve
    Dim upperBound As Integer
    ' The new slot is at the old length (0 when Nothing), so the array grows by one.
    If m_Fields Is Nothing Then upperBound = 0 Else upperBound = m_Fields.Length
    ReDim Preserve m_Fields(upperBound)

    ' Because fld is ByRef, the caller receives any field created here, which is named by
    ' NextFieldName when blank. It must be an iwiDelim_Field for the cast below.
    If fld Is Nothing Then fld = New iwiDelim_Field
    If fld.Name = "" Then fld.Name = NextFieldName("Field")

    m_Fields(upperBound) = CType(fld, iwiDelim_Field)
    Return fld
  End Function

  Friend Overrides Property Markers As iwiBase_Marker()
    Get
      Return m_Markers
    End Get
    Set(value As iwiBase_Marker())
      ' The same rule as for Fields applies: the array must be an iwiDelim_Marker array.
      m_Markers = CType(value, iwiDelim_Marker())
    End Set
  End Property

  Friend Overrides Sub Marker_Delete(ByRef arri As iwiBase_Marker)
    If m_Markers Is Nothing Then Exit Sub

    'Look up marker
    Dim index As Integer = Array.IndexOf(m_Markers, arri)
    If index < 0 Or index >= m_Markers.Length Then Exit Sub

    'Remove marker from array:
    Dim i As Integer
    Dim count As Integer = m_Markers.Length - 1
    For i = index To count - 1
      m_Markers(i) = m_Markers(i + 1)
    Next

    'Clean up array
    ReDim Preserve m_Markers(count - 1)
  End Sub

  Friend Overrides Function Marker_Add(ByRef arri As iwiBase_Marker) As Integer
    'Determine array size and redim preserve
    Dim upperBound As Integer
    ' Returns the new index, for example 2 when two markers already exist. The marker's own
    ' m_MarkerNo is left as it is.
    If m_Markers Is Nothing Then upperBound = 0 Else upperBound = m_Markers.Length
    ReDim Preserve m_Markers(upperBound)

    If arri Is Nothing Then arri = New iwiDelim_Marker
    m_Markers(upperBound) = CType(arri, iwiDelim_Marker)
    Return upperBound
  End Function
#End Region

#Region " Delimiter Conversions " ' ----------------------------------------------------------------------- '
  Friend Function Delimiter() As String
    Return unfriendly_Delim(m_Delimiter_FR)
  End Function

  Friend Function TextQualifier() As String
    Return unfriendly_Delim(m_TextQualifier_FR)
  End Function
#End Region '--------------------------------------------------------------------------------------------- '

End Class
