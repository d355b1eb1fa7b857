' Small working replacement for the menu library that the script imports as PDMCarShopGUI, written
' from its callers: a menu takes Up, Down and Enter from the key held this frame and draws as text.

Imports GTA

Namespace PDMCarShopGUI

    Public Class UIMenuItem
        Public Property Text As String
        Public Property Description As String
        Public Property Model As String

        Public Sub New(text As String)
            Me.Text = text
        End Sub
    End Class

    Public Class UIMenu
        Public Event OnItemSelect(sender As UIMenu, selectedItem As UIMenuItem, index As Integer)
        Public Property Visible As Boolean

        Private ReadOnly title, subtitle As String
        Private ReadOnly items As New List(Of UIMenuItem)
        Private selected As Integer

        Public Sub New(title As String, subtitle As String)
            Me.title = title
            Me.subtitle = subtitle
        End Sub

        Public Sub AddItem(item As UIMenuItem)
            items.Add(item)
        End Sub

        Public Sub RefreshIndex()
            selected = 0
        End Sub

        ' One frame: take the held key, then draw when still open.
        Friend Sub Process()
            If items.Count > 0 Then
                If Game.IsKeyPressed(Keys.Up) Then selected = (selected + items.Count - 1) Mod items.Count
                If Game.IsKeyPressed(Keys.Down) Then selected = (selected + 1) Mod items.Count
                If Game.IsKeyPressed(Keys.Enter) Then RaiseEvent OnItemSelect(Me, items(selected), selected)
            End If
            If Not Visible Then Return
            Console.WriteLine("== " & title & " ==")
            Console.WriteLine(subtitle)
            For i As Integer = 0 To items.Count - 1
                Console.WriteLine(If(i = selected, "> ", "  ") & items(i).Text)
            Next
            If items.Count > 0 Then Console.WriteLine(items(selected).Description)
        End Sub
    End Class

    Public Class MenuPool
        Private ReadOnly menus As New List(Of UIMenu)

        Public Sub Add(menu As UIMenu)
            menus.Add(menu)
        End Sub

        Public Sub ProcessMenus()
            For Each menu As UIMenu In menus
                If menu.Visible Then menu.Process()
            Next
        End Sub
    End Class

End Namespace
