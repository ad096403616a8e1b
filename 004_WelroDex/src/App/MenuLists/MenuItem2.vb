Namespace App.MenuLists
<Serializable()> _
Partial Friend Class MenuItem2
    Public MenuId As String
    Public MenuText As String
    Public MenuType As MenuKind
    Public MenuTag As String
    Public SubItems As List(Of MenuItem2)

    ''' <summary>
    ''' A heading is the entry that holds sub-items, so it shares the value of SubMenu.
    ''' </summary>
    Public Enum MenuKind
        Item = 0
        SubMenu = 1
        Headings = SubMenu
    End Enum

    Public Sub New()
    End Sub

    Public Sub New(ByVal id As String, ByVal text As String, ByVal kind As MenuKind, ByVal tag As String)
        MenuId = ""
        MenuText = ""
        MenuTag = ""
        SubItems = Nothing
        MenuId = id
        MenuText = text
        MenuType = kind
        MenuTag = tag
        ' Only SubMenu entries get an empty list; every other kind keeps SubItems as Nothing, so
        ' check before iterating.
        If MenuType = MenuKind.SubMenu Then
            SubItems = New List(Of MenuItem2)
        End If
    End Sub
End Class
End Namespace
