' Holds a serializable list of menu entries, with an Add overload that builds an entry from its
' parts and returns its index.
Namespace App.MenuLists
<Serializable()> _
Class MenuItemList
    Inherits List(Of MenuItem2)
    Public Overloads Function Add(ByVal MenuID As String, ByVal Menutext As String, ByVal MenuType As MenuItem2.MenuKind, ByVal SubItems As List(Of MenuItem2)) As Integer
        Dim Menu As MenuItem2
        Menu = New MenuItem2
        Menu.MenuId = MenuID
        Menu.MenuText = Menutext
        ' The caller's list is stored as given, so unlike the MenuItem2 constructor, no list is
        ' created for a SubMenu entry here.
        Menu.SubItems = SubItems
        Menu.MenuType = MenuType
        MyBase.Add(Menu)
        ' The new entry is appended last, so its index is Count - 1; the first Add on an empty
        ' list returns 0.
        Return Count - 1
    End Function

End Class
End Namespace
