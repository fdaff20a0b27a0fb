' Stand-in for ComponentOne's C1Command menus, which no package registry serves: only the members
' that AvailGrid calls, built on Windows Forms menus.
Namespace Win.C1Command

    Public Class C1Command
        Inherits System.ComponentModel.Component

        Public Event Click As EventHandler
        Public Property Text As String = ""
        Public Property Enabled As Boolean = True

        ''' <summary>
        ''' Adds this command to a menu as an item that raises Click, as long as the command is enabled.
        ''' </summary>
        Friend Overridable Sub AddTo(ByVal Items As ToolStripItemCollection)
            Dim Item As ToolStripItem = Items.Add(Me.Text)
            Item.Enabled = Me.Enabled
            AddHandler Item.Click, Sub() If Me.Enabled Then RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class C1CommandLink
        Inherits System.ComponentModel.Component

        Public Property Command As C1Command
    End Class

    ''' <summary>
    ''' A command that holds links: a context menu of its own, or a submenu where a link points to it.
    ''' </summary>
    Public Class C1ContextMenu
        Inherits C1Command

        Public ReadOnly Property CommandLinks As New List(Of C1CommandLink)

        Friend Overrides Sub AddTo(ByVal Items As ToolStripItemCollection)
            Dim Item As ToolStripMenuItem = Items.Add(Me.Text)
            AddLinks(Item.DropDownItems)
        End Sub

        Friend Sub AddLinks(ByVal Items As ToolStripItemCollection)
            For Each Link As C1CommandLink In Me.CommandLinks
                Link.Command.AddTo(Items)
            Next
        End Sub
    End Class

    Public Class C1CommandHolder
        Inherits System.ComponentModel.Component

        ''' <summary>
        ''' Puts the menu's links on the control as its context menu.
        ''' </summary>
        Public Sub SetC1ContextMenu(ByVal Control As Control, ByVal Menu As C1ContextMenu)
            Dim Strip As New ContextMenuStrip
            Menu.AddLinks(Strip.Items)
            Control.ContextMenuStrip = Strip
        End Sub
    End Class

End Namespace
