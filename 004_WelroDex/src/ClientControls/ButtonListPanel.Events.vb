Namespace ClientControls
Partial Friend Class ButtonListPanel

    ''' <summary>
    ''' Raised after the selection has changed through a click, SelectedItem with RaiseEvents or
    ''' ShowPage, together with the ItemsChanged handlers.
    ''' </summary>
    Public Event SelectedIndexChanged As EventHandler

End Class
End Namespace
