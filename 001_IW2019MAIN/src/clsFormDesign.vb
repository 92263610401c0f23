' Builds toolbars, button panels and context menus from ArrayLists of Object arrays. Each array
' holds a caption and a DelegateSub to run, and buttons also take a tooltip text. The two shared
' setup routines store the delegate in each control's Tag, and a shared click handler invokes it.
' The context menu instead keeps a per-instance Hashtable from caption to delegate, so its clicks
' depend on the instance that ran ContextMenu_Setup. Every routine runs under On Error Resume
' Next, so a failing statement is skipped rather than raised.
Option Explicit On

Class clsFormDesign

''' <summary>
''' Every callback in a definition must match this signature; on click, a Tag or table value of any
''' other type is ignored.
''' </summary>
Friend Delegate Sub DelegateSub()

Friend Shared Sub ToolBar_Setup(ByRef toolbar As System.Windows.Forms.ToolBar, ByRef ButtonDefinition As System.Collections.ArrayList)

    On Error Resume Next

    toolbar.Buttons.Clear()

    Dim NewDef As Object()

    ' Each entry is read as: (0) caption, (1) value stored in Tag, (2) tooltip text.
    For Each NewDef In ButtonDefinition

        Dim NewButton As New System.Windows.Forms.ToolBarButton
        NewButton.Text = CStr(NewDef(0))
        NewButton.Tag = NewDef(1)
        NewButton.ToolTipText = CStr(NewDef(2))
        toolbar.Buttons.Add(NewButton)

    Next

    ' A handler attached by an earlier call is detached first, so one click runs its callback once.
    RemoveHandler toolbar.ButtonClick, AddressOf ToolBar_ButtonClickEventHandler
    AddHandler toolbar.ButtonClick, AddressOf ToolBar_ButtonClickEventHandler

End Sub


Private Shared Sub ToolBar_ButtonClickEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)

    On Error Resume Next

    ' Entries whose second element was not a DelegateSub give buttons that do nothing when
    ' clicked.
    If Not TypeOf e.Button.Tag Is DelegateSub Then Exit Sub

    Dim AddressOfFunction As DelegateSub = CType(e.Button.Tag, DelegateSub)
    AddressOfFunction()

End Sub


Friend Shared Sub ButtonBar_Setup(ByRef PanelButtons As System.Windows.Forms.Panel, _
                                  ByRef ToolTip1 As System.Windows.Forms.ToolTip, _
                                  ByRef ButtonDefinition As System.Collections.ArrayList)

    On Error Resume Next

    If ButtonDefinition Is Nothing Then Exit Sub
    If ButtonDefinition.Count = 0 Then Exit Sub

    ' The width is split evenly and rounded by CInt. A 300-pixel panel with 4 entries gives
    ' 75-pixel buttons at x = 0, 75, 150 and 225, while 301 pixels and 2 entries gives 150.5,
    ' which CInt rounds to 150.
    Dim ButtonPixels As Integer = CInt(PanelButtons.Width / ButtonDefinition.Count)
    Dim NextButtonX As Integer = 0
    ' The buttons form a single row that starts at the top and fills the full panel height.
    Dim ButtonHeight As Integer = PanelButtons.Height

    Dim NewDef As Object()

    For Each NewDef In ButtonDefinition

        Dim NewButton As New System.Windows.Forms.Button
        NewButton.Text = CStr(NewDef(0))
        NewButton.Tag = NewDef(1)
        NewButton.SetBounds(NextButtonX, 0, ButtonPixels, ButtonHeight)
        NextButtonX += ButtonPixels
        ToolTip1.SetToolTip(NewButton, CStr(NewDef(2)))
        NewButton.TabStop = False
        AddHandler NewButton.Click, AddressOf ButtonBar_ButtonClickEventHandler
        PanelButtons.Controls.Add(NewButton)

    Next

End Sub


Private Shared Sub ButtonBar_ButtonClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)

    On Error Resume Next

    If TypeOf sender.Tag Is DelegateSub Then

        Dim AddressOfFunction As DelegateSub = CType(sender.Tag, DelegateSub)
        AddressOfFunction()

    End If

End Sub


Private m_ContectMenu_EventHandlers As System.Collections.Hashtable

Friend Sub ContextMenu_Setup(ByRef menu As System.Windows.Forms.ContextMenu, _
                             ByRef MenuDefinition As System.Collections.ArrayList)

    On Error Resume Next

    Dim NewDef As Object() 'Name, Function
    menu.MenuItems.Clear()

    ' Each setup replaces the old table with a new one, so callbacks from an earlier menu
    ' definition are dropped.
    m_ContectMenu_EventHandlers = New System.Collections.Hashtable

    For Each NewDef In MenuDefinition
        ' Hashtable.Add throws on a caption that is already present. Under On Error Resume Next
        ' the menu item is still added, but its clicks run the first delegate stored for that
        ' caption.
        m_ContectMenu_EventHandlers.Add(NewDef(0), NewDef(1))
        Dim NewMenuItem As New System.Windows.Forms.MenuItem
        NewMenuItem.Text = CStr(NewDef(0))
        menu.MenuItems.Add(NewMenuItem)

        AddHandler NewMenuItem.Click, AddressOf ContextMenu_ClickEventHandler

    Next

End Sub


Private Sub ContextMenu_ClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)

    On Error Resume Next

    Dim MenuItem As System.Windows.Forms.MenuItem
    Dim AddressOfFunction As DelegateSub

    If Not TypeOf sender Is System.Windows.Forms.MenuItem Then Exit Sub

    MenuItem = CType(sender, System.Windows.Forms.MenuItem)

    If Me.m_ContectMenu_EventHandlers Is Nothing Then Exit Sub

    ' The delegate is found by the clicked item's caption. A caption with no table entry yields
    ' Nothing, which fails this test and ends the call.
    If Not TypeOf Me.m_ContectMenu_EventHandlers.Item(MenuItem.Text) Is DelegateSub Then Exit Sub

    AddressOfFunction = CType(Me.m_ContectMenu_EventHandlers.Item(MenuItem.Text), DelegateSub)
    AddressOfFunction.Invoke()

End Sub

End Class
