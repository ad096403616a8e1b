Imports ObsaTo.Core
Imports C1.Win.C1FlexGrid


Namespace WelroDex
Partial Public Class frmOptAllowSettings
    Inherits Form


#Region " Variables "

    Public Class avCols 'column names in datatable
        Public Const Id = "Id"
        Public Const RoleName = "Role Name"
        Public Const Rostering = "Rostering"
        Public Const TimeSheet = "TimeSheet"
        Public Const ClockIn = "ClockIn"
        Public Const ClockOut = "ClockOut"
        Public Const PromptText = "Display Text"
        Public Const PromptType = "Prompt Type"
        Public Const GroupName = "Group Name"
        Public Const DefaultValue = "Default Value"
        Public Const MinValue = "Min Value"
        Public Const MaxValue = "Max Value"
        Public Const DailyOnly = "Daily"
        Public Const Enabled = "Enabled"
        Public Const EffFrom = "Effective From"
        Public Const EffTo = "Effective To"

        ''' <summary>
        ''' Label for allowances without a group; it is not a column name.
        ''' </summary>
        Public Const noGroupString = "<no group>"

        Private Shared _cachedInstance As avCols
        Public Shared ReadOnly Property Vav() As avCols
            Get
                ' Built on first read and then reused, so every caller of Vav shares one instance.
                If _cachedInstance Is Nothing Then
                    _cachedInstance = New avCols
                End If
                Return _cachedInstance
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Columns of the allowance grid, named as InitialiseAvailGrid builds its table: the role,
    ''' its display text (Agency), prompt type, group (Name), the three clocking choices (Def = not
    ''' shown, Web = on clock-in, CO = on clock-out), default value and limits, and the end date.
    ''' </summary>
    Private NotInheritable Class ColNames
        Public Const RoleName As String = "Role"
        Public Const UserTxt As String = "Agency"
        Public Const TypeName As String = "Type"
        Public Const GroupName As String = "Name"
        Public Const Show As String = "Def"
        Public Const Enabled As String = "Web"
        Public Const Setascurrent As String = "CO"
        Public Const DefaultValue As String = "DefVal"
        Public Const ValMin As String = "MinV"
        Public Const ValMax As String = "MaxV"
        Public Const EffTo As String = "EffTo"
        ''' <summary>Group offered when no grouping names exist yet.</summary>
        Public Const Ungrouped_Secured As String = ""
    End Class

#End Region

    ''' <summary>
    ''' Takes no arguments, so handlers learn only that settings changed, not which ones.
    ''' </summary>
    Public Delegate Sub NeedsSavingEventHandler()
End Class
End Namespace
