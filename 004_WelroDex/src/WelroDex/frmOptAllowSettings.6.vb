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

#End Region

    ''' <summary>
    ''' Takes no arguments, so handlers learn only that settings changed, not which ones.
    ''' </summary>
    Public Delegate Sub NeedsSavingEventHandler()
End Class
End Namespace
