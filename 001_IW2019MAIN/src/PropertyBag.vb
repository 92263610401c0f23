' Two import design items and their field types plug into the shared iwiBase and iwiBase_Field
' framework. Each one registers the entries a property grid shows in DesignItem_Init and answers
' the grid's reads and writes in PropertyBag_GetValue and PropertyBag_SetValue, keyed on the
' property tag. Each keeps its fields in a typed array that Field_Add grows and Field_Delete
' shrinks, and supplies its own import object and design form. The XML variant also stores a
' record path on the item and a path on each field, and neither item keeps markers.
' PropertySpecCollection, nested in PropertyBag, holds the grid's PropertySpec entries in an
' ArrayList and adds lookup and removal by tag to the standard IList members.
<System.Runtime.InteropServices.ComVisible(False)>
Partial Public Class iwiWhole : Inherits iwiBase
    ''' <summary>
    ''' Typed storage behind Fields, kept in insertion order; it is Nothing until the first
    ''' Field_Add and becomes an empty array, not Nothing, after the last field is deleted.
    ''' </summary>
    Friend m_Fields() As iwiWhole_Field
    ''' <summary>
    ''' Sets up the spec list through PropertyBag_Specs_Init and then registers only the shared
    ''' CodePage entry; since no result is assigned, the function returns the default False.
    ''' </summary>
    Friend Overrides Function DesignItem_Init() As Boolean

        PropertyBag_Specs_Init()

        Dim Cat As String

        Cat = "File Properties"
        PropertyBag_AddTag("CodePage", Cat)

    End Function
    ''' <summary>
    ''' This item defines no tags of its own, so every request, CodePage included, is answered by
    ''' the base handler.
    ''' </summary>
    Friend Overrides Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)

        Dim Tag As String = e.Property.Tag
        MyBase.PropertyBag_GetValue(sender, e)

    End Sub
    Friend Overrides Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)

        Dim Tag As String = e.Property.Tag
        MyBase.PropertyBag_SetValue(sender, e)

    End Sub
    ''' <summary>
    ''' Short code for this item; the XML item returns IX.
    ''' </summary>
    Friend Overrides Function StatName() As String
        Return "IW"
    End Function
    ''' <summary>
    ''' Returns a new import object on each call, of the type matching this item.
    ''' </summary>
    Friend Overrides Function CreateImportClass() As iwiBase_Import
        Return New iwiWhole_Import
    End Function
    ''' <summary>
    ''' Exposes the typed array as the base array type; the setter's CType succeeds only when the
    ''' array's runtime type is iwiWhole_Field() or Nothing, so a plain iwiBase_Field() array throws
    ''' InvalidCastException.
    ''' </summary>
    Friend Overrides Property Fields() As iwiBase_Field()
        Get
            Return m_Fields
        End Get
        Set(ByVal value As iwiBase_Field())
            m_Fields = CType(value, iwiWhole_Field())
        End Set
    End Property
    ''' <summary>
    ''' Finds the field by Array.IndexOf, shifts every later entry down one slot and trims the array
    ''' by one. With three fields, deleting index 1 copies slot 2 into slot 1 and keeps slots 0..1.
    ''' A field that is not in the array leaves it unchanged.
    ''' </summary>
    Friend Overrides Sub Field_Delete(ByRef fld As iwiBase_Field)
        If m_Fields Is Nothing Then Exit Sub
        Dim idx As Integer = Array.IndexOf(m_Fields, fld)
        If idx < 0 Then Exit Sub
        Dim i As Integer
        ' The new upper bound. With a single field it is -1, so the loop is skipped and ReDim
        ' Preserve produces a zero-length array.
        Dim last As Integer = m_Fields.Length - 2
        For i = idx To last
            m_Fields(i) = m_Fields(i + 1)
        Next
        ReDim Preserve m_Fields(last)
    End Sub
    ''' <summary>
    ''' Appends fld at the end and returns it; the field is also handed back through ByRef when a
    ''' new one is created. A new default field converts from the FileName variable. A field that is
    ''' passed in must be an iwiWhole_Field for the CType below to succeed.
    ''' </summary>
    Friend Overrides Function Field_Add(ByRef fld As iwiBase_Field) As iwiBase_Field
        If fld Is Nothing Then
            fld = New iwiWhole_Field
            fld.m_ConvType = iwiBase_Field.ConvTypeEnum.Variable
            fld.m_ConvVariable = iwiBase_Field.ConvVariableEnum.FileName
        End If
        Dim n As Integer
        ' Nothing and an empty array both give n = 0; with two fields, n = 2 and the array is
        ' resized to bounds 0..2, so the new field lands at index 2.
        If m_Fields Is Nothing Then
            n = 0
        Else
            n = m_Fields.Length
        End If
        ReDim Preserve m_Fields(n)
        ' A blank name is filled with the next generated name based on "Field" before the field is
        ' stored.
        If fld.Name = "" Then fld.Name = NextFieldName("Field")
        m_Fields(n) = CType(fld, iwiWhole_Field)
        Return fld
    End Function
    ''' <summary>
    ''' Opens this item's design form for the given wizard; any exception is shown to the user as a
    ''' message box with its full text instead of propagating.
    ''' </summary>
    Friend Overrides Sub ShowDesignDialog(ByVal impwiz As ImportWizardSDK)
        Try
            Dim frm As New iwiWhole_frmDesign
            frm.ShowForm(impwiz)
        Catch ex As Exception
            bas_Global.g_MsgBx(ex.ToString, MsgBoxStyle.OkOnly)
        End Try
    End Sub
    ''' <summary>
    ''' This item keeps no markers: the getter returns Nothing, the setter discards its value, and
    ''' the marker methods below do nothing, with Marker_Add returning 0.
    ''' </summary>
    Friend Overrides Property Markers() As iwiBase_Marker()
        Get
            Return Nothing
        End Get
        Set(ByVal value As iwiBase_Marker())
        End Set
    End Property
    Friend Overrides Sub Marker_Delete(ByRef arri As iwiBase_Marker)
    End Sub
    Friend Overrides Function Marker_Add(ByRef arri As iwiBase_Marker) As Integer
    End Function
End Class

''' <summary>
''' Field type for the whole-file item; it adds no state of its own beyond iwiBase_Field.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)>
Public Class iwiWhole_Field : Inherits iwiBase_Field
    ''' <summary>
    ''' Builds a caption such as "&lt;field label&gt; Field1  -----  (&lt;conversion variable&gt;,
    ''' &lt;repeat label&gt;, &lt;update key label&gt;)", where each suffix appears only when its
    ''' flag is set. IIf evaluates both branches, so every text lookup runs regardless of the flags.
    ''' Under On Error Resume Next, an error inside the Return makes execution continue after it,
    ''' and the function returns Nothing.
    ''' </summary>
    Friend Overrides Function DesignItem_TreeNodeCaption() As String
        On Error Resume Next
        Return (basSWLang.g_Text("propNodeField") & " " & Name & "  -----  (" & ConvVariableName _
            & IIf(m_RepeatEmpty Or m_RepeatNoImport, ", " & basSWLang.g_Text("propNodeRepeat"), "") _
            & IIf(m_UpdateKey, ", " & basSWLang.g_Text("propUpdateKey"), "") _
        ) & ")"
    End Function
    ''' <summary>
    ''' Registers the shared field tags in five categories. The numeric prefix on each category name
    ''' keeps the grid's alphabetical category order the same as the order written here.
    ''' </summary>
    Friend Overrides Function DesignItem_Init() As Boolean

        PropertyBag_Specs_Init()

        PropertyBag_AddTag("FieldName", "1. " & basSWLang.g_Text("propCat_MainField"))
        PropertyBag_AddTag("ConvMethod", "1. " & basSWLang.g_Text("propCat_MainField"))
        PropertyBag_AddTag("DefaultValue", "1. " & basSWLang.g_Text("propCat_MainField"))

        PropertyBag_AddTag("DataType", "2. " & basSWLang.g_Text("propCat_Output"))
        PropertyBag_AddTag("UpdateKey", "2. " & basSWLang.g_Text("propCat_Output"))
        PropertyBag_AddTag("Skip", "2. " & basSWLang.g_Text("propCat_Output"))

        PropertyBag_AddTag("RepeatEmpty", "3. " & basSWLang.g_Text("propCat_Repeat"))
        PropertyBag_AddTag("RepeatNoImport", "3. " & basSWLang.g_Text("propCat_Repeat"))

        PropertyBag_AddTag("DelimFieldNo", "4. " & basSWLang.g_Text("propCat_Split"))
        PropertyBag_AddTag("Delimiter", "4. " & basSWLang.g_Text("propCat_Split"))
        PropertyBag_AddTag("DelimTextQual", "4. " & basSWLang.g_Text("propCat_Split"))

        PropertyBag_AddTag("FormulaName", "5. " & basSWLang.g_Text("propCat_Formula"))
        PropertyBag_AddTag("Formula", "5. " & basSWLang.g_Text("propCat_Formula"))
        PropertyBag_AddTag("FormulaEval", "5. " & basSWLang.g_Text("propCat_Formula"))

    End Function
    Friend Overrides Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)

        Dim Tag As String = e.Property.Tag

    End Sub
    Friend Overrides Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)

        Dim Tag As String = e.Property.Tag

    End Sub
End Class

<System.Runtime.InteropServices.ComVisible(False)>
Partial Public Class iwiXml : Inherits iwiBase
    ''' <summary>
    ''' Typed storage behind Fields, with the same life cycle as the whole-file item's array.
    ''' </summary>
    Friend m_Fields() As iwiXml_Field
    ''' <summary>
    ''' XmlSerializer writes this under the element name RecordXmlPath; it starts as an empty string
    ''' and changes only through the grid or deserialization.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("RecordXmlPath")> Public m_RecordXmlPath As String = ""
    Friend Overrides Function DesignItem_Init() As Boolean

        PropertyBag_Specs_Init()

        Dim Cat As String

        Dim p As PropertySpec
        Cat = "File Properties"
        ' The tag RecordXmlPath must match the Case labels in PropertyBag_GetValue and
        ' PropertyBag_SetValue, or the grid would show the entry without ever reading or writing
        ' this field; the spec is passed through EditDialog_Setup before it is added.
        p = New PropertySpec("RecordXmlPath", "Record XML Path", GetType(String), Cat, "A new record is created for each occurance of the Record XML Tag.", "")
        m_PropertyBag.Properties.Add(p.EditDialog_Setup)

        ' Year2000Cutoff and CodePage are shared tags whose values the base handlers supply.
        PropertyBag_AddTag("Year2000Cutoff", Cat)
        PropertyBag_AddTag("CodePage", Cat)

    End Function
    ''' <summary>
    ''' Answers RecordXmlPath here and then always forwards to the base handler, so the base handler
    ''' also sees every tag, RecordXmlPath included.
    ''' </summary>
    Friend Overrides Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)

        Dim Tag As String = e.Property.Tag

        Select Case Tag
            Case "RecordXmlPath"
                e.Value = m_RecordXmlPath
            Case Else
        End Select
        MyBase.PropertyBag_GetValue(sender, e)

    End Sub
    Friend Overrides Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)

        Dim Tag As String = e.Property.Tag

        Select Case Tag
            Case "RecordXmlPath"
                ' e.Value is an Object and is converted to String on assignment.
                m_RecordXmlPath = e.Value
            Case Else
        End Select
        MyBase.PropertyBag_SetValue(sender, e)

    End Sub
    Friend Overrides Function StatName() As String
        Return "IX"
    End Function
    Friend Overrides Function CreateImportClass() As iwiBase_Import
        Return New iwiXml_Import
    End Function
    Friend Overrides Property Fields() As iwiBase_Field()
        Get
            Return m_Fields
        End Get
        Set(ByVal value As iwiBase_Field())
            ' As with the whole-file item, the cast accepts only an iwiXml_Field() array or
            ' Nothing.
            m_Fields = CType(value, iwiXml_Field())
        End Set
    End Property
    ''' <summary>
    ''' Uses the same shift-and-trim removal as the whole-file item, including the empty-array
    ''' result when the last field is removed.
    ''' </summary>
    Friend Overrides Sub Field_Delete(ByRef fld As iwiBase_Field)
        If m_Fields Is Nothing Then Exit Sub
        Dim idx As Integer = Array.IndexOf(m_Fields, fld)
        If idx < 0 Then Exit Sub
        Dim i As Integer
        Dim last As Integer = m_Fields.Length - 2
        For i = idx To last
            m_Fields(i) = m_Fields(i + 1)
        Next
        ReDim Preserve m_Fields(last)
    End Sub
    Friend Overrides Function Field_Add(ByRef fld As iwiBase_Field) As iwiBase_Field
        ' Unlike the whole-file item, a new field created here keeps the conversion defaults of
        ' iwiXml_Field instead of being set to the FileName variable.
        If fld Is Nothing Then fld = New iwiXml_Field
        Dim n As Integer
        If m_Fields Is Nothing Then
            n = 0
        Else
            n = m_Fields.Length
        End If
        ReDim Preserve m_Fields(n)
        If fld.Name = "" Then fld.Name = NextFieldName("Field")
        m_Fields(n) = CType(fld, iwiXml_Field)
        Return fld
    End Function
    Friend Overrides Sub ShowDesignDialog(ByVal impwiz As ImportWizardSDK)
        Try
            Dim frm As New iwiXml_frmDesign
            frm.ShowForm(impwiz)
        Catch ex As Exception
            bas_Global.g_MsgBx(ex.ToString, MsgBoxStyle.OkOnly)
        End Try
    End Sub
    Friend Overrides Property Markers() As iwiBase_Marker()
        Get
            Return Nothing
        End Get
        Set(ByVal value As iwiBase_Marker())
        End Set
    End Property
    Friend Overrides Sub Marker_Delete(ByRef arri As iwiBase_Marker)
    End Sub
    Friend Overrides Function Marker_Add(ByRef arri As iwiBase_Marker) As Integer
    End Function
End Class

<System.Runtime.InteropServices.ComVisible(False)>
Partial Public Class iwiXml_Field : Inherits iwiBase_Field
    ''' <summary>
    ''' Path of this field within a record, serialized as the XmlPath element; the constructor sets
    ''' it to an empty string so a new field never holds Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("XmlPath")> Public m_XmlPath As String
    Public Sub New()
        m_XmlPath = ""
    End Sub
    ''' <summary>
    ''' Same caption layout as the whole-file field, except that the bracket starts with ConvType
    ''' instead of the conversion variable name.
    ''' </summary>
    Friend Overrides Function DesignItem_TreeNodeCaption() As String
        On Error Resume Next
        Return (basSWLang.g_Text("propNodeField") & " " & Name & "  -----  (" & ConvType _
            & IIf(m_RepeatEmpty Or m_RepeatNoImport, ", " & basSWLang.g_Text("propNodeRepeat"), "") _
            & IIf(m_UpdateKey, ", " & basSWLang.g_Text("propUpdateKey"), "") _
        ) & ")"
    End Function
    ''' <summary>
    ''' Adds ConvType to the main category and an input category holding XmlPath, which moves the
    ''' output, repeat, split and formula categories to numbers 3 through 6.
    ''' </summary>
    Friend Overrides Function DesignItem_Init() As Boolean

        PropertyBag_Specs_Init()

        PropertyBag_AddTag("FieldName", "1. " & basSWLang.g_Text("propCat_MainField"))
        PropertyBag_AddTag("ConvType", "1. " & basSWLang.g_Text("propCat_MainField"))
        PropertyBag_AddTag("ConvMethod", "1. " & basSWLang.g_Text("propCat_MainField"))
        PropertyBag_AddTag("DefaultValue", "1. " & basSWLang.g_Text("propCat_MainField"))

        Dim Cat As String

        Dim p As PropertySpec
        Cat = "2. " & basSWLang.g_Text("propCat_Input")
        ' The tag XmlPath must match the Case labels below; unlike the record path, this spec is
        ' added directly without EditDialog_Setup.
        p = New PropertySpec("XmlPath", "XML Path", GetType(String), Cat, "The XML Path of the field.", "")
        PropertyBag.Properties.Add(p)

        PropertyBag_AddTag("DataType", "3. " & basSWLang.g_Text("propCat_Output"))
        PropertyBag_AddTag("UpdateKey", "3. " & basSWLang.g_Text("propCat_Output"))
        PropertyBag_AddTag("Skip", "3. " & basSWLang.g_Text("propCat_Output"))

        PropertyBag_AddTag("RepeatEmpty", "4. " & basSWLang.g_Text("propCat_Repeat"))
        PropertyBag_AddTag("RepeatNoImport", "4. " & basSWLang.g_Text("propCat_Repeat"))

        PropertyBag_AddTag("DelimFieldNo", "5. " & basSWLang.g_Text("propCat_Split"))
        PropertyBag_AddTag("Delimiter", "5. " & basSWLang.g_Text("propCat_Split"))
        PropertyBag_AddTag("DelimTextQual", "5. " & basSWLang.g_Text("propCat_Split"))

        PropertyBag_AddTag("FormulaName", "6. " & basSWLang.g_Text("propCat_Formula"))
        PropertyBag_AddTag("Formula", "6. " & basSWLang.g_Text("propCat_Formula"))
        PropertyBag_AddTag("FormulaEval", "6. " & basSWLang.g_Text("propCat_Formula"))

    End Function
    ''' <summary>
    ''' Only XmlPath is handled; no other tag is forwarded to a base handler here.
    ''' </summary>
    Friend Overrides Sub PropertyBag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)

        Dim Tag As String = e.Property.Tag

        Select Case Tag
            Case "XmlPath"
                e.Value = m_XmlPath
            Case Else
        End Select
    End Sub
    Friend Overrides Sub PropertyBag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)

        Dim Tag As String = e.Property.Tag

        Select Case Tag
            Case "XmlPath"
                ' e.Value is converted to String on assignment.
                m_XmlPath = e.Value
            Case Else
        End Select

    End Sub
End Class
<System.Runtime.InteropServices.ComVisible(False)>
Partial Friend Class PropertyBag : Implements System.ComponentModel.ICustomTypeDescriptor
#Region "Implements ICustomTypeDescriptor"

    ''' <summary>
    ''' An ordered list of PropertySpec over an ArrayList. Its typed members are Friend, while the
    ''' IList members are Public and cast their Object arguments to PropertySpec, so an argument of
    ''' another type throws InvalidCastException. It is not synchronized, and SyncRoot returns
    ''' Nothing.
    ''' </summary>
    <Serializable()> _
    Friend Class PropertySpecCollection
        Implements System.Collections.IList

        Private innerArray As ArrayList

        Friend Sub New()
            innerArray = New ArrayList()
        End Sub
        Friend ReadOnly Property Count() As Integer Implements ICollection.Count
            Get
                Return innerArray.Count
            End Get
        End Property
        Friend ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
            Get
                Return False
            End Get
        End Property
        Friend ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.IList.IsReadOnly
            Get
                Return False
            End Get
        End Property
        Friend ReadOnly Property IsSynchronized() As Boolean Implements ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property SyncRoot() As Object Implements ICollection.SyncRoot
            Get
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' index must be between 0 and Count - 1, otherwise the ArrayList throws
        ''' ArgumentOutOfRangeException; the getter casts the stored object to PropertySpec.
        ''' </summary>
        Friend Property Item(ByVal index As Integer) As Object
            Get
                Return CType(innerArray(index), PropertySpec)
            End Get
            Set(ByVal Value As Object)
                innerArray(index) = Value
            End Set
        End Property
        ''' <summary>
        ''' Returns the position of the new entry, which equals Count before the call.
        ''' </summary>
        Friend Function Add(ByVal value As PropertySpec) As Integer
            Dim i As Integer
            i = innerArray.Add(value)

            Return i
        End Function
        Friend Sub AddRange(ByVal array As PropertySpec())
            innerArray.AddRange(array)
        End Sub
        Friend Sub Clear() Implements System.Collections.IList.Clear
            innerArray.Clear()
        End Sub
        Friend Function Contains(ByVal item As PropertySpec) As Boolean
            Return innerArray.Contains(item)
        End Function
        ''' <summary>
        ''' Scans the list in order and stops at the first spec whose Tag equals tag.
        ''' </summary>
        Friend Function Contains(ByVal tag As String) As Boolean
            Dim ps As PropertySpec

            For Each ps In innerArray
                If (ps.Tag = tag) Then
                    Return True
                End If
            Next
            Return False
        End Function
        Friend Sub CopyTo(ByVal array As PropertySpec())
            innerArray.CopyTo(array)
        End Sub
        Friend Sub CopyTo(ByVal array As PropertySpec(), ByVal index As Integer)
            innerArray.CopyTo(array, index)
        End Sub
        Friend Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return innerArray.GetEnumerator()
        End Function
        Friend Function IndexOf(ByVal value As PropertySpec) As Integer
            Return innerArray.IndexOf(value)
        End Function
        ''' <summary>
        ''' Returns the position of the first spec with a matching Tag, or -1 if none matches. For
        ''' example, with tags A, B, B, a search for "B" returns 1.
        ''' </summary>
        Friend Function IndexOf(ByVal tag As String) As Integer
            Dim ps As PropertySpec, i As Integer = 0
            For Each ps In innerArray
                If (ps.Tag = tag) Then
                    Return i
                End If
                i = i + 1
            Next
            Return -1
        End Function
        Friend Sub Insert(ByVal index As Integer, ByVal value As PropertySpec)
            innerArray.Insert(index, value)
        End Sub
        Friend Sub Remove(ByVal obj As PropertySpec)
            innerArray.Remove(obj)
        End Sub
        ''' <summary>
        ''' Removes only the first spec with that tag and does nothing when no spec matches.
        ''' </summary>
        Friend Sub Remove(ByVal tag As String)
            Dim i As Integer = IndexOf(tag)
            If i >= 0 Then RemoveAt(i)
        End Sub
        Friend Sub RemoveAt(ByVal index As Integer) Implements System.Collections.IList.RemoveAt
            innerArray.RemoveAt(index)
        End Sub
        ''' <summary>
        ''' Copies the list into a new PropertySpec array, so later changes to the collection do not
        ''' affect the returned array.
        ''' </summary>
        Friend Function ToArray() As PropertySpec()

            Return CType(innerArray.ToArray(GetType(PropertySpec)), PropertySpec())
        End Function
#Region "Explicit interface implementations for ICollection and IList"
        ''' <summary>
        ''' Each IList member casts its argument and hands it to the typed overload of the same
        ''' name. A String passed through Contains or IndexOf as Object therefore fails the cast, so
        ''' tag lookups must call the String overloads directly.
        ''' </summary>
        Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements ICollection.CopyTo
            CopyTo(CType(array, PropertySpec()), index)
        End Sub
        Public Function Add(ByVal value As Object) As Integer Implements System.Collections.IList.Add
            Return Add(CType(value, PropertySpec))
        End Function
        Public Function Contains(ByVal obj As Object) As Boolean Implements System.Collections.IList.Contains
            Return Contains(CType(obj, PropertySpec))
        End Function
        ''' <summary>
        ''' The IList indexer reads through Item and casts on set, so a non-PropertySpec value is
        ''' rejected here rather than stored.
        ''' </summary>
        Public Property IList(ByVal index As Integer) As Object Implements System.Collections.IList.Item
            Get
                Return Item(index)
            End Get
            Set(ByVal Value As Object)
                Item(index) = CType(Value, PropertySpec)
            End Set
        End Property
        Public Function IndexOf(ByVal obj As Object) As Integer Implements System.Collections.IList.IndexOf
            Return IndexOf(CType(obj, PropertySpec))
        End Function
        Public Sub Insert(ByVal index As Integer, ByVal value As Object) Implements System.Collections.IList.Insert
            Insert(index, CType(value, PropertySpec))
        End Sub
        Public Sub Remove(ByVal value As Object) Implements System.Collections.IList.Remove
            Remove(CType(value, PropertySpec))
        End Sub
#End Region


    End Class


#End Region

End Class
