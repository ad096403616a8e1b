' Holds a serializable, sorted collection of role mappings, each linking an external id and
' description to a target role with flags and a colour.
Namespace WelroDex.LorvoNo.BridaToClasses

    <Serializable()> _
    Public Class clSimpleSalonRosterRoleMappings
        ''' <summary>
        ''' Keys stay sorted by the default string comparer, and adding a duplicate key throws.
        ''' </summary>
        Public Items As SortedList(Of String, RoleMap)

        Public Sub New()
            ' Starts empty, so a fresh instance never has a Nothing list.
            Items = New SortedList(Of String, RoleMap)
        End Sub

        <Serializable()> _
        Public Class RoleMap
            Public ExtSysId As String
            Public ExtDescription As String
            Public BridaToRole As String
            Public IsAllowance As Boolean
            Public IsTSRole As Boolean
            Public IsLeaveRole As Boolean
            Public DoNotApplyInBridaTo As Boolean
            Public Create_as_Allowance As Boolean

            Public SSColor As String
        End Class


    End Class

End Namespace
