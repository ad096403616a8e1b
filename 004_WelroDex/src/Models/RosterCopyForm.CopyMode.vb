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

    ''' <summary>The template a new template is copied from (create-template mode).</summary>
    Public CopyFromName As String = ""

End Class
End Namespace
