' A user control that shows an import model's markers and fields in a tree, shows the selected
' item's property bag in a property grid, and lets the user add, copy, delete and drag-reorder
' items. Init must run first. It takes the model from the wizard, sets the localized captions,
' builds the tree and installs one action list as both toolbar and context menu. The tree is
' rebuilt on every tab change: tab index 1 groups fields under their marker nodes, and any other
' index shows separate Markers and Fields roots. Every item node's Tag holds its design item, so
' selection drives ActiveField, ActiveMarker and the grid. Edits change the model's collections
' first and then the matching tree nodes, which keeps both in the same order.
Partial Friend Class iwiBase_ctlModel
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Model being edited, read by every tree and edit method; it stays Nothing until Init runs,
    ''' and txtModel_LoadNodes exits early in that case.
    ''' </summary>
    Private m_iwi As iwiBase
    ''' <summary>
    ''' Field whose node is selected, or Nothing; kept current by UpdateActiveFieldAndActiveMarker.
    ''' </summary>
    Friend ActiveField As iwiBase_Field
    ''' <summary>
    ''' Marker whose node is selected or, when a field is selected, the marker Marker_FindForField
    ''' returns for that field.
    ''' </summary>
    Friend ActiveMarker As iwiBase_Marker

    ''' <summary>
    ''' Raised after a design item's property changed and the tree caption, grid and active items
    ''' were refreshed.
    ''' </summary>
    Friend Event aaPropertyValueChanged(ByVal sender As IiwDesignItem)
    Friend Event NodeDragDrop(ByVal sourceNode As System.Windows.Forms.TreeNode, ByVal targetNode As System.Windows.Forms.TreeNode, ByVal deltaindex As Integer, ByRef AllowDrop As Boolean)
    Friend Event NodeCopy(ByVal node As System.Windows.Forms.TreeNode, ByRef CopiedItem As IiwDesignItem)
    Friend Event NodeDelete(ByVal node As System.Windows.Forms.TreeNode, ByRef DeleteAllowed As Boolean)
    Friend Event NodeSelect(ByVal SelectedNode As System.Windows.Forms.TreeNode)

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private m_impwiz As ImportWizardSDK
    ''' <summary>
    ''' Initializes without markers, so the marker tab control is hidden and no Add Marker action is
    ''' offered.
    ''' </summary>
    Friend Sub Init(ByVal impwiz As ImportWizardSDK)
        On Error Resume Next
        Init(impwiz, False)
    End Sub

    Private m_UseMarkers As Boolean = False

    ''' <summary>
    ''' m_UseMarkers must be set before txtModel_Init, because the tree build reads it to decide
    ''' which root nodes to create and whether to load markers.
    ''' </summary>
    Friend Sub Init(ByVal impwiz As ImportWizardSDK, ByVal UseMarkers As Boolean)
        On Error Resume Next
        m_impwiz = impwiz
        m_iwi = m_impwiz.m_model.Input
        m_UseMarkers = UseMarkers
        'controls
        Me.lblProperties.Text = basSWLang.g_Text("iwiBase_ctlModel_lblProperties")
        Me.TabPage1.Text = basSWLang.g_Text("iwiBase_ctlModel_TabPage1")
        Me.TabPage2.Text = basSWLang.g_Text("iwiBase_ctlModel_TabPage2")
        LabelImportDefinition.Text = basSWLang.g_Text("iwiBase_ctlModel_LabelImportDefinition")
        Me.btnPreview.Text = basSWLang.g_Text("iwiBase_ctlModel_btnPreview")
        Me.btnClose.Text = basSWLang.g_Text("iwiBase_ctlModel_btnClose")
        Me.btnHelp.Text = basSWLang.g_Text("iwiBase_ctlModel_btnHelp")
        ' With markers off the tab control is hidden, so the user cannot switch to the grouped
        ' view.
        Me.TabMarker.Visible = m_UseMarkers
        'treeview
        txtModel_Init()
        'toolbar
        Dim bar As New System.Collections.ArrayList 'ButtonBar
        ' Each entry is an object array of caption, handler delegate and tooltip, in the shape
        ' handed to clsFormDesign's setup methods.
        If m_UseMarkers Then
            bar.Add(New Object() {basSWLang.g_Text("iwiBase_ctlModel_btnAddMarker"), New clsFormDesign.DelegateSub(AddressOf txtModel_AddMarker), basSWLang.g_Text("iwiBase_ctlModel_btnAddMarker_ToolTip")})
        End If
        bar.Add(New Object() {basSWLang.g_Text("iwiBase_ctlModel_btnAddField"), New clsFormDesign.DelegateSub(AddressOf txtModel_AddField), basSWLang.g_Text("iwiBase_ctlModel_btnAddField_ToolTip")})
        bar.Add(New Object() {basSWLang.g_Text("iwiBase_ctlModel_btnCopy"), New clsFormDesign.DelegateSub(AddressOf txtModel_Copy), basSWLang.g_Text("iwiBase_ctlModel_btnCopy_ToolTip")})
        bar.Add(New Object() {basSWLang.g_Text("iwiBase_ctlModel_btnDelete"), New clsFormDesign.DelegateSub(AddressOf txtModel_Delete), basSWLang.g_Text("iwiBase_ctlModel_btnDelete_ToolTip")})
        ' The same list feeds both the context menu and the button panel, so both offer the same
        ' actions in the same order.
        ContextMenuDefinition = bar
        ToolBarDefinition = bar
    End Sub
    Private Sub iwiBase_ctlModel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        ' Keeps the splitter near mid-height; a height of 500 gives a split position of 230.
        Splitter1.SplitPosition = Me.Height / 2 - 20
    End Sub
#Region "IwModel Edit"
    Private Sub txtModel_AddMarker()
        On Error Resume Next
        AddMarker("")
    End Sub

    ''' <summary>
    ''' The new marker gets the highest existing m_MarkerNo plus one. It becomes a Record marker
    ''' only when that highest number is 0 (no markers yet), otherwise a Header. With markers
    ''' numbered 1 and 3, the new one is number 4 and of type Header.
    ''' </summary>
    Friend Sub AddMarker(ByVal mrkstring As String)
        On Error Resume Next
        Dim maxindex As Integer = 0
        If m_iwi.Markers IsNot Nothing Then
            For Each mrk As iwiBase_Marker In m_iwi.Markers
                If maxindex < mrk.m_MarkerNo Then maxindex = mrk.m_MarkerNo
            Next
        End If
        Dim mrknew As iwiBase_Marker = Nothing
        ' mrknew is used as the created marker after this call, so Marker_Add has to hand the new
        ' instance back through this argument.
        m_iwi.Marker_Add(mrknew)
        mrknew.m_MarkerNo = maxindex + 1
        If maxindex = 0 Then
            mrknew.m_Type = iwiBase_Marker.MarkerTypeEnum.Record
        Else
            mrknew.m_Type = iwiBase_Marker.MarkerTypeEnum.Header
        End If
        mrknew.MarkerString = mrkstring
        ' Selecting the new node raises AfterSelect, which puts the marker's properties into the
        ' grid.
        txtModel.SelectedNode = txtModel_AddDesignItemNode(mrknew)
    End Sub
    ''' <summary>
    ''' Searches only the direct children of the Markers root and matches by object reference, so a
    ''' marker shown elsewhere keeps its old caption.
    ''' </summary>
    Friend Sub txtModel_SetMarkerNodeCaption(ByVal mrk As iwiBase_Marker)
        On Error Resume Next
        For Each mrkNode As TreeNode In txtModel_NodeMarkers.Nodes
            If mrkNode.Tag Is mrk Then
                txtModel_SetNodeCaption(mrkNode)
                Exit For
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Each assignment builds a fresh context menu from the list and attaches it to the tree,
    ''' replacing the previous one.
    ''' </summary>
    Friend WriteOnly Property ContextMenuDefinition() As System.Collections.ArrayList
        Set(ByVal Value As System.Collections.ArrayList)
            On Error Resume Next
            m_txtModel_mnu = New ContextMenu
            txtModel.ContextMenu = m_txtModel_mnu
            m_txtModel_mnuDefinition = New clsFormDesign
            m_txtModel_mnuDefinition.ContextMenu_Setup(m_txtModel_mnu, Value)
        End Set
    End Property
    Friend WriteOnly Property ToolBarDefinition() As System.Collections.ArrayList
        Set(ByVal Value As System.Collections.ArrayList)
            On Error Resume Next
            clsFormDesign.ButtonBar_Setup(Me.PanelButtons, Me.ToolTip1, Value)
        End Set
    End Property

#Region "Events"
    Private  m_txtModel_mnu As System.Windows.Forms.ContextMenu
    Private  m_txtModel_mnuDefinition As clsFormDesign

    ''' <summary>
    ''' Root node for the model itself; its caption is padded with trailing spaces both when created
    ''' and when re-captioned.
    ''' </summary>
    Private txtModel_NodeModel As TreeNode
    ''' <summary>
    ''' Root of the marker nodes in either view; Nothing when markers are off.
    ''' </summary>
    Private txtModel_NodeMarkers As TreeNode
    ''' <summary>
    ''' Flat root of all fields in the ungrouped view; Nothing in the grouped view.
    ''' </summary>
    Friend txtModel_NodeFields As TreeNode
    ''' <summary>
    ''' Grouped-view root for fields whose marker number matches no marker node.
    ''' </summary>
    Friend txtModel_NodeFieldsNoMarker As TreeNode

#End Region

#Region "IwiModel Select"
    ''' <summary>
    ''' Initializes the model and subscribes to its property changes before building the tree.
    ''' </summary>
    Friend Sub txtModel_Init()
        On Error Resume Next
        With CType(m_iwi, IiwDesignItem)
            .Init()
            AddHandler .PropertyValueChanged, AddressOf txtModel_PropertyValueChangedEventHandler
        End With
        txtModel_LoadNodes()
    End Sub
    ''' <summary>
    ''' The set of root nodes depends on the selected tab, so the tree is rebuilt from the model on
    ''' every switch.
    ''' </summary>
    Private Sub TabMarker_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabMarker.SelectedIndexChanged
        On Error Resume Next
        txtModel_LoadNodes()
    End Sub
    ''' <summary>
    ''' Remembers the selected node's Tag, clears the tree, recreates the roots for the current
    ''' view, then adds markers and fields. It reselects the node whose Tag is the same object, or
    ''' falls back to the model node.
    ''' </summary>
    Private Sub txtModel_LoadNodes()
        On Error Resume Next
        If m_iwi Is Nothing Then Exit Sub

        Dim seltag As Object = Nothing
        Dim SelectedNode As TreeNode = Nothing
        If txtModel.SelectedNode IsNot Nothing Then seltag = txtModel.SelectedNode.Tag
        txtModel.SuspendLayout()
        txtModel.Nodes.Clear()
        ' Trailing spaces widen the bold root caption; txtModel_SetNodeCaption adds the same
        ' padding back for this node.
        txtModel_NodeModel = txtModel.Nodes.Add(CType(m_iwi, IiwDesignItem).TreeNodeCaption & "                 ")
        txtModel_NodeModel.NodeFont = New System.Drawing.Font(txtModel.Font, FontStyle.Bold)
        txtModel_NodeModel.Tag = m_iwi
        If txtModel_NodeModel.Tag Is seltag Then SelectedNode = txtModel_NodeModel

        ' Index 1 is the grouped-by-marker view.
        If TabMarker.SelectedIndex <> 1 Then
            'Fields and Markers
            If m_UseMarkers Then
                txtModel_NodeMarkers = txtModel.Nodes.Add(basSWLang.g_Text("iwiBase_ctlModel_gridMarkers") & "     ")
                txtModel_NodeMarkers.NodeFont = New System.Drawing.Font(txtModel.Font, FontStyle.Bold)
                txtModel_NodeMarkers.Expand()
            Else
                txtModel_NodeMarkers = Nothing
            End If
            txtModel_NodeFields = txtModel.Nodes.Add(basSWLang.g_Text("iwiBase_ctlModel_gridFields") & "     ")
            txtModel_NodeFields.NodeFont = New System.Drawing.Font(txtModel.Font, FontStyle.Bold)
            txtModel_NodeFields.Expand()
        Else
            'group by markers
            If m_UseMarkers Then
                txtModel_NodeMarkers = txtModel.Nodes.Add(basSWLang.g_Text("iwiBase_ctlModel_gridMarkers") & "     ")
                txtModel_NodeMarkers.NodeFont = New System.Drawing.Font(txtModel.Font, FontStyle.Bold)
                txtModel_NodeMarkers.Expand()

                txtModel_NodeFieldsNoMarker = txtModel.Nodes.Add(basSWLang.g_Text("iwiBase_ctlModel_gridFieldsWoMarker") & "         ")
                txtModel_NodeFieldsNoMarker.NodeFont = New System.Drawing.Font(txtModel.Font, FontStyle.Bold)
                txtModel_NodeFieldsNoMarker.Expand()
            Else
                txtModel_NodeMarkers = Nothing
                txtModel_NodeFieldsNoMarker = Nothing
            End If
            ' In the grouped view fields hang under marker nodes or the no-marker root, so there
            ' is no flat Fields root.
            txtModel_NodeFields = Nothing
        End If

        Dim node As TreeNode
        ' Markers are loaded before fields so that, in the grouped view, each field can find its
        ' marker node as a parent.
        If m_UseMarkers Then
            If m_iwi.Markers IsNot Nothing Then
                Dim mrk As iwiBase_Marker
                For Each mrk In m_iwi.Markers
                    node = txtModel_AddDesignItemNode(mrk)
                    If node.Tag Is seltag Then SelectedNode = node
                Next
            End If
            If txtModel_NodeMarkers IsNot Nothing Then txtModel_NodeMarkers.Expand()
            If txtModel_NodeFieldsNoMarker IsNot Nothing Then txtModel_NodeFieldsNoMarker.Expand()
        End If

        If m_iwi.Fields IsNot Nothing Then
            Dim fld As iwiBase_Field
            For Each fld In m_iwi.Fields
                node = txtModel_AddDesignItemNode(fld)
                If node.Tag Is seltag Then SelectedNode = node

            Next
        End If
        If txtModel_NodeFields IsNot Nothing Then txtModel_NodeFields.Expand()
        ' The previously selected item no longer exists in the model, so the model node is
        ' selected instead.
        If SelectedNode Is Nothing Then
            txtModel_SelectModel()
        Else
            txtModel.SelectedNode = SelectedNode
        End If
        txtModel.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Changes arrive through the grid, which shows the selected node's item, so the selected
    ''' node's caption is refreshed rather than a node looked up from sender.
    ''' </summary>
    Private Sub txtModel_PropertyValueChangedEventHandler(ByVal sender As IiwDesignItem)
        On Error Resume Next
        txtModel_SetNodeCaption(txtModel.SelectedNode)
        lblProperties.Text = sender.PropertiesCaption
        PropertyGrid1.Refresh()
        'PropertyGrid1.SelectedObject it self is not changed
        UpdateActiveFieldAndActiveMarker()
        RaiseEvent aaPropertyValueChanged(sender)
    End Sub
    Friend Sub txtModel_SelectModel()
        On Error Resume Next
        ' Clearing first makes the next assignment a real change, so AfterSelect fires even if the
        ' model node was already selected.
        txtModel.SelectedNode = Nothing
        txtModel.SelectedNode = txtModel_NodeModel
        txtModel_NodeModel.EnsureVisible()
    End Sub
    ''' <summary>
    ''' Prefers the first field, then the first marker, then the model node. In the grouped view
    ''' txtModel_NodeFields is Nothing, the first lookup fails, and selection stays Nothing so the
    ''' fallbacks apply.
    ''' </summary>
    Friend Sub txtModel_SelectFirstField()
        On Error Resume Next
        txtModel.SelectedNode = Nothing
        txtModel.SelectedNode = txtModel_NodeFields.FirstNode
        If txtModel.SelectedNode Is Nothing AndAlso m_UseMarkers Then txtModel.SelectedNode = txtModel_NodeMarkers.FirstNode
        If txtModel.SelectedNode Is Nothing Then txtModel.SelectedNode = txtModel_NodeModel

        txtModel_NodeModel.EnsureVisible()
        txtModel.SelectedNode.EnsureVisible()
    End Sub

    ''' <summary>
    ''' Initializes the item, gives fields the wizard reference, hooks its change handler, picks the
    ''' parent node by view and item type, and appends a captioned node. It returns the node without
    ''' selecting it.
    ''' </summary>
    Friend Function txtModel_AddDesignItemNode(ByVal DesignItem As IiwDesignItem) As TreeNode
        On Error Resume Next
        DesignItem.Init()
        If TypeOf DesignItem Is iwiBase_Field Then
            DirectCast(DesignItem, iwiBase_Field).m_impwiz = m_impwiz
        End If
        ' Removing before adding keeps the handler attached once when the same item is added again
        ' by a tree rebuild.
        RemoveHandler DesignItem.PropertyValueChanged, AddressOf txtModel_PropertyValueChangedEventHandler
        AddHandler DesignItem.PropertyValueChanged, AddressOf txtModel_PropertyValueChangedEventHandler
        Dim rootnode As TreeNode
        If TabMarker.SelectedIndex <> 1 Then
            'Fields and Markers
            If TypeOf DesignItem Is iwiBase_Field Then
                rootnode = txtModel_NodeFields
            ElseIf TypeOf DesignItem Is iwiBase_Marker Then
                rootnode = txtModel_NodeMarkers
            Else
                rootnode = Nothing
            End If
        Else
            'grouped by markers
            If TypeOf DesignItem Is iwiBase_Field Then
                ' The field goes under the marker node whose m_MarkerNo equals its own, and the
                ' last match wins. With no match it goes under the no-marker root; for example, a
                ' field with number 2 and markers 1 and 2 lands under marker 2.
                Dim MarkerNo As Integer = DirectCast(DesignItem, iwiBase_Field).m_MarkerNo
                rootnode = txtModel_NodeFieldsNoMarker
                Dim mrknode As TreeNode
                For Each mrknode In txtModel_NodeMarkers.Nodes
                    If DirectCast(mrknode.Tag, iwiBase_Marker).m_MarkerNo = MarkerNo Then rootnode = mrknode
                Next
            ElseIf TypeOf DesignItem Is iwiBase_Marker Then
                rootnode = txtModel_NodeMarkers
            Else
                rootnode = Nothing
            End If
        End If
        Dim node As New TreeNode
        node.Tag = DesignItem
        txtModel_SetNodeCaption(node)
        ' Items that are neither fields nor markers become top-level nodes.
        If rootnode Is Nothing Then
            txtModel.Nodes.Add(node)
        Else
            rootnode.Nodes.Add(node)
        End If
        node.EnsureVisible()
        txtModel_AddDesignItemNode = node
    End Function
    ''' <summary>
    ''' Only nodes tagged with a design item get a caption; group roots keep their localized text.
    ''' </summary>
    Friend Sub txtModel_SetNodeCaption(ByVal node As TreeNode)
        On Error Resume Next
        If node Is Nothing Then Exit Sub
        If TypeOf node.Tag Is IiwDesignItem Then
            node.Text = DirectCast(node.Tag, IiwDesignItem).TreeNodeCaption
            If node Is txtModel_NodeModel Then node.Text &= "                 "
        End If
    End Sub

    ''' <summary>
    ''' Depth-first search, over the whole tree when basenode is Nothing or over one subtree
    ''' otherwise. It matches the Tag by reference and returns the first hit in node order.
    ''' </summary>
    Friend Function txtModel_FindNodeByTag(ByVal tag As Object, Optional ByVal basenode As TreeNode = Nothing) As TreeNode
        On Error Resume Next
        If basenode Is Nothing Then
            Dim node As TreeNode
            For Each node In txtModel.Nodes
                Dim rnode As TreeNode = txtModel_FindNodeByTag(tag, node)
                If rnode IsNot Nothing Then Return rnode
            Next
        Else
            If basenode.Tag Is tag Then Return basenode
            Dim node As TreeNode
            For Each node In basenode.Nodes
                Dim rnode As TreeNode = txtModel_FindNodeByTag(tag, node)
                If rnode IsNot Nothing Then Return rnode
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Group root nodes carry no field or marker, so both values become Nothing when one of them is
    ''' selected.
    ''' </summary>
    Private Sub UpdateActiveFieldAndActiveMarker()
        On Error Resume Next
        If txtModel.SelectedNode Is Nothing Then
            ActiveField = Nothing
            ActiveMarker = Nothing
        Else
            Dim seltag As Object = txtModel.SelectedNode.Tag
            If TypeOf seltag Is iwiBase_Field Then
                ActiveField = seltag
                ActiveMarker = m_iwi.Marker_FindForField(ActiveField)
            ElseIf TypeOf seltag Is iwiBase_Marker Then
                ActiveField = Nothing
                ActiveMarker = seltag
            Else
                ActiveField = Nothing
                ActiveMarker = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' The grid is given the item's PropertyBag rather than the item itself. Nodes without a design
    ''' item clear the grid and reset the label.
    ''' </summary>
    Private Sub txtModel_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles txtModel.AfterSelect
        On Error Resume Next
        UpdateActiveFieldAndActiveMarker()

        If txtModel.SelectedNode Is Nothing Then Exit Sub
        Dim node As Object = txtModel.SelectedNode.Tag
        If TypeOf node Is IiwDesignItem Then
            PropertyGrid1.SelectedObject = DirectCast(node, IiwDesignItem).PropertyBag
            PropertyGrid1.Refresh()
            lblProperties.Text = DirectCast(node, IiwDesignItem).PropertiesCaption
        Else
            PropertyGrid1.SelectedObject = Nothing
            PropertyGrid1.Refresh()
            lblProperties.Text = basSWLang.g_Text("iwiBase_ctlModel_lblProperties")
        End If
        RaiseEvent NodeSelect(txtModel.SelectedNode)
    End Sub
#End Region
#Region "IwModel Move"
    ''' <summary>
    ''' The dragged node is selected first because DragOver and DragDrop read the source node from
    ''' SelectedNode, not from the drag data.
    ''' </summary>
    Private Sub txtModel_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles txtModel.ItemDrag
        On Error Resume Next
        ' Set the drag node and initiate the DragDrop
        txtModel.SelectedNode = e.Item
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub
    Private Sub txtModel_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtModel.DragEnter
        On Error Resume Next
        ' See if there is a TreeNode being dragged
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    Private Sub txtModel_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtModel.DragOver
        On Error Resume Next
        ' Check that the Node being dragged is being moved to a valid location
        Dim pos As TreeNode = txtModel.GetNodeAt(txtModel.PointToClient(New System.Drawing.Point(e.X, e.Y)))
        ' A drop is allowed only on a node whose Tag has exactly the runtime type of the dragged
        ' node's Tag, so fields go onto fields and markers onto markers.
        If pos IsNot Nothing AndAlso pos.Tag.GetType Is txtModel.SelectedNode.Tag.GetType Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    Private Sub txtModel_DragDrop_BASE(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtModel.DragDrop
        On Error Resume Next
        ' Check that the Node being dragged is being moved to a valid location
        Dim dropNode As TreeNode = txtModel.SelectedNode
        Dim targetNode As TreeNode = txtModel.GetNodeAt(txtModel.PointToClient(New System.Drawing.Point(e.X, e.Y)))
        If dropNode Is targetNode OrElse targetNode Is Nothing Then Exit Sub
        ' 0 inserts before the target and 1 after it. Moving up among siblings lands before the
        ' target, moving down lands after it, and a target under another parent keeps 0. Dragging
        ' index 1 onto index 4: after removal the target is at 3, so the node is inserted at 4,
        ' directly after it.
        Dim deltaindex As Integer 'on top/below of targetNode ?
        If dropNode.Parent Is targetNode.Parent Then
            If dropNode.Index > targetNode.Index Then
                deltaindex = 0
            Else
                deltaindex = 1
            End If
        End If

        If TypeOf dropNode.Tag Is iwiBase_Field And TypeOf targetNode.Tag Is iwiBase_Field Then
            ' In the grouped view the dropped field takes the target field's marker number, so it
            ' joins that group.
            If TabMarker.SelectedIndex = 1 Then
                'clear group memebership: d&d onto wlank nead in grouped by markers mode
                CType(dropNode.tag, iwiBase_Field).m_MarkerNo = CType(targetNode.tag, iwiBase_Field).m_MarkerNo
            End If
            ' The model array is reordered with the same deltaindex, so the model order mirrors
            ' the tree order.
            basTools.ArrayItem_DragDrop(m_iwi.Fields, dropNode.Tag, targetNode.Tag, deltaindex)
        ElseIf TypeOf dropNode.Tag Is iwiBase_Marker And TypeOf targetNode.Tag Is iwiBase_Marker Then
            basTools.ArrayItem_DragDrop(m_iwi.Markers, dropNode.Tag, targetNode.Tag, deltaindex)
        Else
            ' A field dropped on a marker, or the reverse, changes neither the model nor the tree.
            Exit Sub
        End If

        ' Removing first makes targetNode.Index refer to the sibling list without the dragged
        ' node, which the insert position relies on.
        dropNode.Remove()
        ' Field and marker nodes always sit under a root or marker node, so Parent is set for the
        ' target here.
        targetNode.Parent.Nodes.Insert(targetNode.Index + deltaindex, dropNode)
        dropNode.EnsureVisible()
        txtModel.SelectedNode = dropNode
    End Sub
#End Region


#Region "BottomButtonsEvents"

    Private Sub btnPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        ' Opens the wizard's import preview, owned by the form hosting this control.
        m_impwiz.Dialog_PreviewImport(Me.ParentForm)
    End Sub
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Help_ShowForForm(Me.ParentForm)
    End Sub
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.ParentForm.Close()
    End Sub

#End Region
    ''' <summary>
    ''' Walks up from the selected grid item to the root, then selects the first item of the first
    ''' group. The empty Catch leaves focus unchanged when the grid has no selection or no items.
    ''' </summary>
    Friend Sub PropteryGrid_FocusFieldName()
        Try
            PropertyGrid1.Focus()
            Dim gitm As GridItem = PropertyGrid1.SelectedGridItem
            While gitm.GridItemType <> GridItemType.Root
                gitm = gitm.Parent
            End While
            PropertyGrid1.SelectedGridItem = gitm.GridItems(0).GridItems(0)
        Catch ex As Exception
        End Try
    End Sub
#Region "Move Menu actions"
    ''' <summary>
    ''' Field_Add must return the new field through its argument, as Marker_Add does. Selecting the
    ''' node loads the field into the grid before focus moves to its first property.
    ''' </summary>
    Friend Sub txtModel_AddField()
        On Error Resume Next
        Dim fld As iwiBase_Field = Nothing
        m_iwi.Field_Add(fld)
        txtModel.SelectedNode = txtModel_AddDesignItemNode(fld)
        PropteryGrid_FocusFieldName()
    End Sub
    ''' <summary>
    ''' Clones the selected field or marker, adds the clone to the model and appends its node to the
    ''' matching parent. Root nodes and an empty selection copy nothing.
    ''' </summary>
    Friend Sub txtModel_Copy()
        On Error Resume Next
        Dim node As TreeNode = txtModel.SelectedNode
        Dim CopiedItem As IiwDesignItem = Nothing
        If TypeOf node.Tag Is iwiBase_Field Then
            Dim fld As iwiBase_Field = DirectCast(node.Tag, iwiBase_Field).Clone
            m_iwi.Field_Add(fld)
            CopiedItem = fld
        ElseIf TypeOf node.Tag Is iwiBase_Marker Then
            Dim mrk As iwiBase_Marker = DirectCast(node.Tag, iwiBase_Marker).Clone
            m_iwi.Marker_Add(mrk)
            CopiedItem = mrk
        End If
        If CopiedItem IsNot Nothing Then
            txtModel.SelectedNode = txtModel_AddDesignItemNode(CopiedItem)
        End If
    End Sub
    ''' <summary>
    ''' Removes the item from the model first, then selects the previous sibling, else the next one,
    ''' else the Fields root. The node is removed last so PrevNode and NextNode still resolve; root
    ''' nodes have no field or marker tag and are never deleted.
    ''' </summary>
    Friend Sub txtModel_Delete()
        On Error Resume Next
        Dim node As TreeNode = txtModel.SelectedNode
        Dim AllowDelete As Boolean = False
        If TypeOf node.Tag Is iwiBase_Field Then
            m_iwi.Field_Delete(node.Tag)
            AllowDelete = True
        ElseIf TypeOf node.Tag Is iwiBase_Marker Then
            m_iwi.Marker_Delete(node.Tag)
            AllowDelete = True
        End If
        If AllowDelete Then
            txtModel.SelectedNode = node.PrevNode
            If txtModel.SelectedNode Is Nothing Then txtModel.SelectedNode = node.NextNode
            If txtModel.SelectedNode Is Nothing Then txtModel.SelectedNode = txtModel_NodeFields
            node.Remove()
        End If
    End Sub
#End Region
End Class
