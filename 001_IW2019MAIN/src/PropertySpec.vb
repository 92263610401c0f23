Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

''' <summary>
''' Settings shown in a PropertyGrid. The grid sees one property per PropertySpec; the values are
''' not kept here but asked for and handed on through the GetValue and SetValue events, which the
''' owning output, input, marker or field handles by Tag.
''' </summary>
Partial Friend Class PropertyBag

    Private m_Properties As New PropertySpecCollection

    ''' <summary>
    ''' The form that shows the grid. File dialogs opened from the grid use it as their owner.
    ''' </summary>
    Friend m_Control As Control

    Friend Event GetValue As PropertySpecEventHandler
    Friend Event SetValue As PropertySpecEventHandler

    Friend ReadOnly Property Properties() As PropertySpecCollection
        Get
            Return m_Properties
        End Get
    End Property

    ''' <summary>
    ''' The first spec with this tag, or Nothing when there is none.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal tag As String) As PropertySpec
        Get
            Dim i As Integer = m_Properties.IndexOf(tag)
            If i < 0 Then Return Nothing
            Return CType(m_Properties.Item(i), PropertySpec)
        End Get
    End Property

    Friend Sub OnGetValue(ByVal e As PropertySpecEventArgs)
        RaiseEvent GetValue(Me, e)
    End Sub

    Friend Sub OnSetValue(ByVal e As PropertySpecEventArgs)
        RaiseEvent SetValue(Me, e)
    End Sub

#Region "ICustomTypeDescriptor"

    Private Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function
    Private Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function
    Private Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function
    Private Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function
    Private Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function
    Private Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
        If m_Properties.Count = 0 Then Return Nothing
        Return New PropertySpecDescriptor(CType(m_Properties.Item(0), PropertySpec), Me)
    End Function
    Private Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function
    Private Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function
    Private Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function
    Private Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Return GetProperties(New Attribute() {})
    End Function
    ''' <summary>
    ''' One descriptor per spec, made afresh on each call so that Browsable changes show at the
    ''' next refresh. A spec is left out when it lacks one of the filter attributes (the grid asks
    ''' with Browsable(True), which drops the specs whose Browsable is False).
    ''' </summary>
    Private Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Dim props As New ArrayList
        Dim ps As PropertySpec, pd As PropertyDescriptor, a As Attribute, ok As Boolean
        For Each ps In m_Properties
            pd = New PropertySpecDescriptor(ps, Me)
            ok = True
            If attributes IsNot Nothing Then
                For Each a In attributes
                    If Not pd.Attributes.Contains(a) Then ok = False
                Next
            End If
            If ok Then props.Add(pd)
        Next
        Return New PropertyDescriptorCollection(CType(props.ToArray(GetType(PropertyDescriptor)), PropertyDescriptor()))
    End Function
    Private Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function

#End Region

    ''' <summary>
    ''' Shows one spec in the grid. Reading and writing go through the bag's events; the spec
    ''' supplies category, description, Browsable, the default value and its combo converter or
    ''' "..." editor.
    ''' </summary>
    Private Class PropertySpecDescriptor : Inherits PropertyDescriptor

        Private m_Bag As PropertyBag
        Private m_Spec As PropertySpec

        Friend Sub New(ByVal spec As PropertySpec, ByVal bag As PropertyBag)
            MyBase.New(If(spec.Name = "", spec.Tag, spec.Name), New Attribute() { _
                If(spec.Category = "", CategoryAttribute.Default, New CategoryAttribute(spec.Category)), _
                New DescriptionAttribute(spec.Description), _
                New BrowsableAttribute(spec.Browsable)})
            m_Spec = spec
            m_Bag = bag
        End Sub

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(PropertyBag)
            End Get
        End Property
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return m_Spec.PropertyType
            End Get
        End Property
        Public Overrides ReadOnly Property Converter() As TypeConverter
            Get
                If m_Spec.m_Converter IsNot Nothing Then Return m_Spec.m_Converter
                Return MyBase.Converter
            End Get
        End Property
        Public Overrides Function GetEditor(ByVal editorBaseType As Type) As Object
            If m_Spec.m_Editor IsNot Nothing AndAlso editorBaseType Is GetType(UITypeEditor) Then Return m_Spec.m_Editor
            Return MyBase.GetEditor(editorBaseType)
        End Function

        ''' <summary>
        ''' The handler sets e.Value; a handler that does not know the tag leaves the default.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Dim e As New PropertySpecEventArgs(m_Spec, m_Spec.DefaultValue)
            m_Bag.OnGetValue(e)
            Return e.Value
        End Function
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            m_Bag.OnSetValue(New PropertySpecEventArgs(m_Spec, value))
            OnValueChanged(component, EventArgs.Empty)
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return m_Spec.DefaultValue IsNot Nothing AndAlso ShouldSerializeValue(component)
        End Function
        Public Overrides Sub ResetValue(ByVal component As Object)
            SetValue(component, m_Spec.DefaultDisplayValue)
        End Sub
        ''' <summary>
        ''' True (shown bold) when the value differs from the default. Compared as text, so 30 and
        ''' "30" match and a spec without default counts an empty value as default.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return Convert.ToString(GetValue(component)) <> Convert.ToString(m_Spec.DefaultDisplayValue)
        End Function
    End Class

End Class

''' <summary>
''' One setting of a PropertyBag: its tag (what the GetValue and SetValue handlers switch on), the
''' text, type, category and description the grid shows, and optionally a list or "..." editor
''' chosen with the *_Setup methods, which return Me so they can be passed straight to
''' Properties.Add.
''' </summary>
Friend Class PropertySpec

    Friend Property Tag As String
    Friend Property Name As String
    Friend Property Category As String
    Friend Property Description As String
    Friend Property PropertyType As Type
    Friend Property DefaultValue As Object
    Friend Property Browsable As Boolean = True

    ''' <summary>
    ''' The dialog FileOpenDialog_Setup makes; callers adjust it afterwards (CheckFileExists).
    ''' </summary>
    Friend m_FileDialog As OpenFileDialog

    Friend m_Converter As TypeConverter
    Friend m_Editor As UITypeEditor

    ' Parallel lists: the keys the code stores and the texts the grid shows. Plain lists use the
    ' texts as keys.
    Private m_ComboKeys As New ArrayList
    Private m_ComboValues As New ArrayList
    Private m_ComboEditable As Boolean

    ''' <summary>
    ''' Raised once each time the combo list is opened (not when the grid paints or selects the
    ''' row); the handler may refill it with Combo_Setup.
    ''' </summary>
    Friend Event Combo_GetValuesEvent(ByVal ps As PropertySpec)
    ''' <summary>
    ''' Raised by the "..." button of Editor_Setup; the handler changes value in place.
    ''' </summary>
    Friend Event Editor_EditValueEvent(ByVal ps As PropertySpec, ByRef value As Object)

    ''' <summary>
    ''' Display name first; the caller sets Tag afterwards (until then Tag is the name).
    ''' </summary>
    Friend Sub New(ByVal name As String, ByVal type As Type, ByVal category As String, ByVal description As String, ByVal defaultValue As Object)
        Me.New(name, name, type, category, description, defaultValue)
    End Sub
    Friend Sub New(ByVal tag As String, ByVal name As String, ByVal type As Type, ByVal category As String, ByVal description As String)
        Me.New(tag, name, type, category, description, Nothing)
    End Sub
    Friend Sub New(ByVal tag As String, ByVal name As String, ByVal type As Type, ByVal category As String, ByVal description As String, ByVal defaultValue As Object)
        Me.Tag = tag
        Me.Name = name
        Me.PropertyType = type
        Me.Category = category
        Me.Description = description
        Me.DefaultValue = defaultValue
    End Sub

    ''' <summary>
    ''' Editable drop-down: the grid offers these texts and stores whatever text is picked or
    ''' typed. Nothing gives an empty list, to be filled by a Combo_GetValuesEvent handler.
    ''' </summary>
    Friend Function Combo_Setup(ByVal ParamArray items() As String) As PropertySpec
        Combo_Fill(items, Nothing)
        m_ComboEditable = True
        Return Me
    End Function

    ''' <summary>
    ''' Fixed drop-down of texts. With keys (same order as texts) the handlers turn the shown text
    ''' into its key with Combo_Key and back with Combo_Value.
    ''' </summary>
    Friend Function ComboList_Setup(ByVal texts() As String, Optional ByVal keys As IList = Nothing) As PropertySpec
        Combo_Fill(texts, keys)
        m_ComboEditable = False
        Return Me
    End Function

    ''' <summary>
    ''' Fixed drop-down of the hashtable's texts, keyed by its keys (enum values), in key order.
    ''' </summary>
    Friend Function ComboList_Setup(ByVal list As Hashtable) As PropertySpec
        Dim keys As New ArrayList(list.Keys)
        keys.Sort()
        Dim texts As New ArrayList
        Dim k As Object
        For Each k In keys
            texts.Add(list(k))
        Next
        Combo_Fill(texts, keys)
        m_ComboEditable = False
        Return Me
    End Function

    Private Sub Combo_Fill(ByVal texts As IList, ByVal keys As IList)
        m_ComboValues.Clear()
        m_ComboKeys.Clear()
        If texts IsNot Nothing Then
            m_ComboValues.AddRange(texts)
            If keys Is Nothing Then m_ComboKeys.AddRange(texts) Else m_ComboKeys.AddRange(keys)
        End If
        If m_Converter Is Nothing Then m_Converter = New ComboConverter(Me)
        If m_Editor Is Nothing Then m_Editor = New SpecEditor(Me, EditorKind.ComboList)
    End Sub

    ''' <summary>
    ''' The key of a shown text; a text not in the list is returned as it is.
    ''' </summary>
    Friend Function Combo_Key(ByVal value As Object) As Object
        Dim i As Integer = m_ComboValues.IndexOf(value)
        If i < 0 OrElse i >= m_ComboKeys.Count Then Return value
        Return m_ComboKeys(i)
    End Function

    ''' <summary>
    ''' The shown text of a key; a key not in the list is returned as it is.
    ''' </summary>
    Friend Function Combo_Value(ByVal key As Object) As Object
        Dim i As Integer = m_ComboKeys.IndexOf(key)
        If i < 0 OrElse i >= m_ComboValues.Count Then Return key
        Return m_ComboValues(i)
    End Function

    ''' <summary>
    ''' The default as the grid shows it: for a keyed list whose default names a key (for example
    ''' "ConfirmDrop"), that key's text.
    ''' </summary>
    Friend Function DefaultDisplayValue() As Object
        Dim i As Integer
        If DefaultValue IsNot Nothing Then
            For i = 0 To m_ComboKeys.Count - 1
                If m_ComboKeys(i).ToString = DefaultValue.ToString Then Return m_ComboValues(i)
            Next
        End If
        Return DefaultValue
    End Function

    ''' <summary>
    ''' "..." opens the multi-line frmEdit dialog on the text.
    ''' </summary>
    Friend Function EditDialog_Setup() As PropertySpec
        m_Editor = New SpecEditor(Me, EditorKind.EditDialog)
        Return Me
    End Function

    ''' <summary>
    ''' "..." raises Editor_EditValueEvent.
    ''' </summary>
    Friend Function Editor_Setup() As PropertySpec
        m_Editor = New SpecEditor(Me, EditorKind.EditEvent)
        Return Me
    End Function

    ''' <summary>
    ''' "..." opens m_FileDialog with this title and filter; OK stores the chosen file name.
    ''' </summary>
    Friend Function FileOpenDialog_Setup(ByVal title As String, ByVal filter As String) As PropertySpec
        m_FileDialog = New OpenFileDialog
        m_FileDialog.Title = title
        m_FileDialog.Filter = filter
        m_Editor = New SpecEditor(Me, EditorKind.FileOpen)
        Return Me
    End Function

    Friend Sub Combo_GetValues()
        RaiseEvent Combo_GetValuesEvent(Me)
    End Sub

    Friend Sub Editor_EditValue(ByRef value As Object)
        RaiseEvent Editor_EditValueEvent(Me, value)
    End Sub

    Private Enum EditorKind
        EditDialog
        EditEvent
        FileOpen
        ComboList
    End Enum

    ''' <summary>
    ''' The combo texts for the grid; exclusive for ComboList_Setup, editable for Combo_Setup. The
    ''' grid asks for them whenever it paints or selects the row, so they are the list as last
    ''' filled; the drop-down (SpecEditor) refills it.
    ''' </summary>
    Private Class ComboConverter : Inherits StringConverter
        Private m_Spec As PropertySpec
        Friend Sub New(ByVal spec As PropertySpec)
            m_Spec = spec
        End Sub
        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return Not m_Spec.m_ComboEditable
        End Function
        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
            Return New StandardValuesCollection(m_Spec.m_ComboValues.ToArray)
        End Function
    End Class

    ''' <summary>
    ''' The "..." button of EditDialog_Setup, Editor_Setup and FileOpenDialog_Setup, and the
    ''' drop-down of the combos, which first lets Combo_GetValuesEvent handlers refill the list. A
    ''' cancelled dialog or a drop-down closed without a pick returns the value unchanged.
    ''' </summary>
    Private Class SpecEditor : Inherits UITypeEditor
        Private m_Spec As PropertySpec
        Private m_Kind As EditorKind
        Friend Sub New(ByVal spec As PropertySpec, ByVal kind As EditorKind)
            m_Spec = spec
            m_Kind = kind
        End Sub
        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            If m_Kind = EditorKind.ComboList Then Return UITypeEditorEditStyle.DropDown
            Return UITypeEditorEditStyle.Modal
        End Function
        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            Select Case m_Kind
                Case EditorKind.EditDialog
                    Dim s As String = CStr(value)
                    If frmEdit.Dialog(m_Spec.Name, s) Then value = s
                Case EditorKind.EditEvent
                    m_Spec.Editor_EditValue(value)
                Case EditorKind.FileOpen
                    Dim owner As Control = Nothing
                    If context IsNot Nothing AndAlso TypeOf context.Instance Is PropertyBag Then owner = CType(context.Instance, PropertyBag).m_Control
                    m_Spec.m_FileDialog.FileName = CStr(value)
                    If m_Spec.m_FileDialog.ShowDialog(owner) = DialogResult.OK Then value = m_Spec.m_FileDialog.FileName
                Case EditorKind.ComboList
                    m_Spec.Combo_GetValues()
                    Dim svc As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
                    If svc Is Nothing OrElse m_Spec.m_ComboValues.Count = 0 Then Return value
                    Dim lst As New ListBox With {.IntegralHeight = False}
                    lst.Items.AddRange(m_Spec.m_ComboValues.ToArray)
                    lst.SelectedItem = value
                    lst.Height = lst.ItemHeight * Math.Min(15, lst.Items.Count) + 4
                    Dim picked As Boolean = False
                    AddHandler lst.MouseUp, Sub()
                                                picked = lst.SelectedItem IsNot Nothing
                                                svc.CloseDropDown()
                                            End Sub
                    AddHandler lst.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                                If e.KeyCode <> Keys.Enter AndAlso e.KeyCode <> Keys.Escape Then Exit Sub
                                                picked = e.KeyCode = Keys.Enter AndAlso lst.SelectedItem IsNot Nothing
                                                svc.CloseDropDown()
                                            End Sub
                    svc.DropDownControl(lst)
                    If picked Then value = lst.SelectedItem
            End Select
            Return value
        End Function
    End Class

End Class

Friend Class PropertySpecEventArgs : Inherits EventArgs
    Private m_Property As PropertySpec
    ''' <summary>
    ''' GetValue handlers set it; SetValue handlers read the new value from it.
    ''' </summary>
    Friend Value As Object
    Friend Sub New(ByVal prop As PropertySpec, ByVal val As Object)
        m_Property = prop
        Value = val
    End Sub
    Friend ReadOnly Property [Property]() As PropertySpec
        Get
            Return m_Property
        End Get
    End Property
End Class

Friend Delegate Sub PropertySpecEventHandler(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
