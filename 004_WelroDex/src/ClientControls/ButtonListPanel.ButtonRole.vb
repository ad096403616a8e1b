Namespace ClientControls
Partial Friend Class ButtonListPanel

    ''' <summary>
    ''' How a button of the list is shown: Tick and Outline change its style; the others mark the
    ''' state of the item it stands for (a day confirmed, finalised, locked...). Normal is 0.
    ''' </summary>
    Public Enum ButtonRole
        Normal = 0
        Plain
        Highlighted
        Inactive
        Confirmed
        Unconfirmed
        Completed
        Finalised
        Locked
        Open
        Dotted
        Outline
        Tick
    End Enum

End Class
End Namespace
