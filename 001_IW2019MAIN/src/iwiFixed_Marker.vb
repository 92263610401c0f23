' Gives a marker of a fixed-width format its designer behaviour: a property bag with marker
' number, type and line offset, plus captions for the designer tree and the property grid. Grid
' reads and writes reach the base properties through the GetValue and SetValue handlers. Each
' write refreshes the line offset's visibility and raises PropertyValueChanged.
Option Strict On
Option Explicit On

Imports System.ComponentModel

<System.Runtime.InteropServices.ComVisible(False)>
Public Class iwiFixed_Marker
  Inherits iwiBase_Marker

#Region " Design Item Implementation " ' ------------------------------------------------------------------ '
  Friend Overrides ReadOnly Property DesignItem_PropertyBag As PropertyBag
    Get
      ' The bag is built on first access, like the delimited marker's bag.
      If m_PropertyBag Is Nothing Then DesignItem_Init()
      Return m_PropertyBag
    End Get
  End Property

  Friend Overrides Function DesignItem_TreeNodeCaption() As String
    Return g_Text("mpropMarkerNo") & " " & m_MarkerNo & "  -----  (" & Type_FR & ", ..." & Mid(Trim(Replace(MarkerString, vbCrLf, "")), 1, 20) & "... )"
  End Function

  Friend Overrides Function DesignItem_PropertiesCaption() As String
    Return g_Text("iwiBase_Marker_MarkerProp", m_MarkerNo)
  End Function

  Friend Overrides Function DesignItem_Init() As Boolean
    m_PropertyBag = New PropertyBag
    AddHandler m_PropertyBag.GetValue, AddressOf DesignItem_PropertyBag_GetValue
    AddHandler m_PropertyBag.SetValue, AddressOf DesignItem_PropertyBag_SetValue

    m_PropertyBag.Properties.Add(New PropertySpec("MarkerNo", g_Text("mpropMarkerNo"), GetType(Integer), "Marker", g_Text("mpropMarkerNoHelp"), 0))
    Dim oProp = New PropertySpec("MarkerType", g_Text("mpropMarkerType"), GetType(String), "Marker", g_Text("mpropMarkerTypeHelp"), "")
    m_PropertyBag.Properties.Add(oProp.ComboList_Setup({"Record", "Header", "Footer", "Discard", "Start Record"}))

    ' Unlike the delimited marker, this bag adds no ColumnNumber entry.
    m_PropertyBag.Properties.Add(New PropertySpec("LineOffset", g_Text("mpropMarkerLineOffset"), GetType(Integer), "Marker", g_Text("mpropMarkerLineOffsetHelp"), 0))

    DesignItem_PropertyBag_Refresh()

    Return False
  End Function

  Private Sub DesignItem_PropertyBag_GetValue(sender As Object, e As PropertySpecEventArgs)
    Select Case e.Property.Tag
      Case "MarkerNo" : e.Value = m_MarkerNo
      Case "MarkerType" : e.Value = Type_FR
      Case "ColumnNumber" : e.Value = ColumnNumber
      Case "LineOffset" : e.Value = m_Line
    End Select
  End Sub

  Private Sub DesignItem_PropertyBag_SetValue(sender As Object, e As PropertySpecEventArgs)
    Select Case e.Property.Tag
      Case "MarkerNo" : m_MarkerNo = CInt(e.Value)
      ' The type goes through Type_FR, so it is picked by its first letter and unknown text
      ' becomes Record.
      Case "MarkerType" : Type_FR = CStr(e.Value)
      Case "ColumnNumber" : ColumnNumber = CInt(e.Value)
      Case "LineOffset" : m_Line = CInt(e.Value)
    End Select
    ' Refreshing before raising the event means listeners already see the updated line-offset
    ' visibility.
    DesignItem_PropertyBag_Refresh()
    DesignItem_RaiseEventPropertyValueChanged(Me)
  End Sub

  Private Sub DesignItem_PropertyBag_Refresh()
    ' The line offset is shown only for Discard markers.
    m_PropertyBag("LineOffset").Browsable = m_Type = MarkerTypeEnum.Discard
  End Sub
#End Region

End Class
