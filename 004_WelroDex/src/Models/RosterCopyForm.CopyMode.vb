Namespace Models
Partial Class RosterCopyForm

    ''' <summary>What the copy dialog was opened to do.</summary>
    Private Enum CopyMode
        CREATE_ROSTER
        SELECT_TEMPLATE
        CREATE_TEMPLATE
        CREATE_TASK
        CREATE_ROSTER_TEMPLATE
    End Enum

End Class
End Namespace
