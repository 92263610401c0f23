' Design dialog that scans the source file, shows its element and attribute structure as a tree,
' and builds the import field model from a chosen node. filetree_init merges repeated elements
' that share a parent path into one clsInput_XML_ElemHash node with an occurrence count. It
' mirrors that structure into the TreeView and a path-to-node table. cmdBuildModel_Click makes the
' selected node the record path and adds one field per node in its subtree, using the importer's
' backslash path format. Selecting a field in the model control then selects its node in the file
' tree.
Imports System.Xml
Friend Class iwiXml_frmDesign
    Private m_iwi As iwiXml

    Private m_impwiz As ImportWizardSDK
    Private m_SourceFile As String

    Friend Sub New()
        InitializeComponent()
    End Sub

    Friend Sub ShowForm( _
        ByRef impwiz As ImportWizardSDK _
        )

        ' These must be set before ShowDialog, because Form_Load runs inside it and reads both.
        m_impwiz = impwiz
        m_iwi = m_impwiz.m_model.Input

        Me.ShowDialog()

    End Sub

    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.WindowState = FormWindowState.Maximized
        Call Help_ProviderSetup(Me, HelpProvider1)

        ctlModel_init()

        Me.Text = g_Text("iwiXmlCaption")
        Me.txtHelp.Text = g_Text("iwiXmlHelp")
        Me.cmdBuildModel.Text = g_Text("iwiXml_cmdBuildModel")
        Me.Label1.Text = g_Text("iwiXml_Label1")

        Me.Refresh()

        ' The source file must be known before filetree_init reads it.
        m_SourceFile = m_iwi.SourceFileFirstCanOpen_OrDialog

        StatusBar1.Text = "Initializing..."
        filetree_init()
        If Filetree.Nodes.Count > 0 Then Filetree.SelectedNode = Filetree.Nodes(0)
        ctlModel.txtModel_SelectFirstField()

        StatusBar1.Text = ""

    End Sub

    Private Sub ctlModel_init()

        Call ctlModel.Init(m_impwiz)

        With ctlModel
            Dim menus As ArrayList = New ArrayList
            .ContextMenuDefinition = menus
            .ToolBarDefinition = menus
            Call .txtModel_SelectFirstField()
        End With

    End Sub

    Private Sub filetree_init()

        Dim reader As XmlTextReader = Nothing
        Dim count As Long
        Dim XpathHash As New Hashtable

        Try
            Dim root As New clsInput_XML_ElemHash
            root.Name = "ROOT"
            Dim elem_parent As clsInput_XML_ElemHash = root

            'Here we create an XmlTextReader by passing a filename
            'to the constructor.
            reader = New XmlTextReader(m_SourceFile)
            reader.XmlResolver = Nothing

            ' Process the file until we hit the end of the file.
            While reader.Read()
                count += 1
                ' The status bar is repainted only every 100 nodes (100, 200, 300, ...), not on
                ' each node.
                If count Mod 100 = 0 Then
                    StatusBar1.Text = "Loading XML Elements: " & count
                    StatusBar1.Refresh()
                End If

                ' Read the different portions of the file.
                Select Case reader.NodeType
                    Case XmlNodeType.Element
                        Dim elem_IsEmpty As Boolean = reader.IsEmptyElement

                        ' AddChild reuses a child of the same name, so two <item> elements under
                        ' <root> become one item node with Count 2.
                        Dim elem As clsInput_XML_ElemHash = elem_parent.AddChild(reader.Name)
                        elem.Name = reader.Name
                        elem.Value = reader.Value

                        Do While reader.MoveToNextAttribute
                            ' Attributes become children named "#" plus the attribute name,
                            ' matching the "\#" keys the importer looks up.
                            Dim elemattr = elem.AddChild("#" & reader.Name)
                            elemattr.Name = "#" & reader.Name
                            elemattr.Value = reader.Value
                        Loop

                        ' Only a non-empty element becomes the parent, since an empty one has no
                        ' EndElement to step back out of it.
                        If Not elem_IsEmpty Then elem_parent = elem
                    Case XmlNodeType.EndElement
                        elem_parent = elem_parent.Parent
                End Select

            End While

            reader.Close()

            ' Tree nodes are created only after the whole file is read, so a read error leaves the
            ' tree empty.
            elem_parent = root

            Dim treeElem As System.Windows.Forms.TreeNode
            treeElem = New System.Windows.Forms.TreeNode
            treeElem.Tag = elem_parent
            treeElem.Text = elem_parent.Name & " - " & elem_parent.Value
            Filetree.Nodes.Add(treeElem)

            m_XmlPathHash = New Hashtable
            Filetree_ElemAddChildrenRecursive(elem_parent, treeElem)
            treeElem.ExpandAll()

        Catch
            ' Let exception disappear, and control open the document
            If reader IsNot Nothing Then reader.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Maps each node's XmlPath to its TreeNode. Siblings are merged by name, so paths are unique
    ''' and Add never meets a duplicate key.
    ''' </summary>
    Private m_XmlPathHash As Hashtable
    Private Sub Filetree_ElemAddChildrenRecursive(ByVal elem As clsInput_XML_ElemHash, ByVal treeElem As System.Windows.Forms.TreeNode)

        For Each cElem As clsInput_XML_ElemHash In elem.Child.Values

            Dim treeNewelem As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode
            treeNewelem.Tag = cElem
            treeNewelem.Text = cElem.Name & " - " & cElem.Count
            treeElem.Nodes.Add(treeNewelem)
            m_XmlPathHash.Add(cElem.XmlPath, treeNewelem)

            Call Filetree_ElemAddChildrenRecursive(cElem, treeNewelem)

        Next


    End Sub

    Private Class clsInput_XML_ElemHash
        Friend Parent As clsInput_XML_ElemHash
        Friend Name, Value As String
        Friend Child As Hashtable = New Hashtable
        Friend Count As Long
        Friend Function AddChild(ByVal name As String) As clsInput_XML_ElemHash
            Dim elem As clsInput_XML_ElemHash
            If Child.ContainsKey(name) Then
                elem = Child.Item(name)
            Else
                elem = New clsInput_XML_ElemHash
                elem.Parent = Me
                Child.Add(name, elem)
            End If
            elem.Count += 1
            Return elem
        End Function

        ''' <summary>
        ''' Joins names from this node up to, but not including, ROOT. A child of ROOT gives "\a",
        ''' its child gives "\a\b", and ROOT itself gives "\ROOT".
        ''' </summary>
        Friend ReadOnly Property XmlPath() As String
            Get
                Dim path = "\" & Name
                Dim elem = Me
                If elem.Parent IsNot Nothing Then
                    Do While (elem.Parent.Parent IsNot Nothing)
                        elem = elem.Parent
                        path = "\" & elem.Name & path
                    Loop
                End If
                Return path
            End Get
        End Property

    End Class

    Private Sub cmdBuildModel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuildModel.Click

        Dim selnode = Filetree.SelectedNode
        Dim node = selnode
        If node Is Nothing Then Exit Sub

        ' The selected node defines the record path and also becomes the first field, since the
        ' loop starts at it.
        m_iwi.m_RecordXmlPath = CType(node.Tag, clsInput_XML_ElemHash).XmlPath
        ' Drops the previous fields so the model holds only the selected subtree.
        m_iwi.m_Fields = Nothing

        Do While node IsNot Nothing
            Dim fld As New iwiXml_Field
            Dim elem = CType(node.Tag, clsInput_XML_ElemHash)
            fld.Name = elem.Name
            fld.m_XmlPath = elem.XmlPath
            m_iwi.Field_Add(fld)
            node = TreeView_NextNodeRecur(node, selnode)
        Loop

        ctlModel.txtModel_Init()

    End Sub

    ''' <summary>
    ''' Returns the pre-order successor of nod within rootnod's subtree: its first child, else its
    ''' next sibling, else the next sibling of the nearest ancestor below rootnod. If S has children
    ''' A (containing A1) and B, the order from S is S, A, A1, B, then Nothing.
    ''' </summary>
    Private Function TreeView_NextNodeRecur( _
        ByRef nod As System.Windows.Forms.TreeNode, _
        ByRef rootnod As System.Windows.Forms.TreeNode _
        ) As System.Windows.Forms.TreeNode

        Dim nod2 As System.Windows.Forms.TreeNode

        nod2 = nod.FirstNode

        If nod2 Is Nothing Then
            If nod Is rootnod Then Return Nothing
            nod2 = nod.NextNode
            If nod2 Is Nothing Then
                Dim parent = nod
                Do
                    parent = parent.Parent
                    If parent Is Nothing Then Return Nothing
                    If parent Is rootnod Then Return Nothing
                    nod2 = parent.NextNode
                Loop While nod2 Is Nothing
            End If
        End If

        Return nod2

    End Function

    Private Sub ctlModel_NodeSelect(ByVal SelectedNode As System.Windows.Forms.TreeNode) Handles ctlModel.NodeSelect

        On Error Resume Next

        ' Only field nodes are synced; the field's path looks up the matching file tree node.
        If TypeOf SelectedNode.Tag Is iwiXml_Field Then
            Dim fld As iwiXml_Field = SelectedNode.Tag
            Filetree.SelectedNode = m_XmlPathHash(fld.m_XmlPath)
        End If

    End Sub

End Class
