' Declares private request classes for the partial timesheet module: one for a status change, one
' for copying a source timesheet into a target over a period with shifts, and one for saving a
' list of timesheets with audits. The classes hold only public fields and have no behaviour.
#Region "Imports"

Imports ObsaTo.Core.Timesheet
Imports ObsaTo

#End Region

Namespace WelroDex.TimesheetUtilsv2_0

    Partial Public Module modAPITimesheetv2_0

        Private Class TimesheetStatusRequest
            ''' <summary>
            ''' Unlike Errors on the copy request, this list is not created here, so it stays
            ''' Nothing until a caller assigns it.
            ''' </summary>
            Public Warnings As List(Of String)
            Public TimesheetType As ObsaTo.Core.TimesheetType
            Public StatusDate As Date
            Public Statuses As ObsaTo.Core.TimesheetStatusList
            Public Reason As String
            Public IsLocked As Boolean
            Public Owner As ObsaTo.Core
        End Class


        Private Class TimesheetRequest
            Public CopyTitle As String
            Public PeriodStart As Date
            Public PeriodEnd As Date
            Public TimesheetType As ObsaTo.Core.TimesheetType
            Public SourceTimesheet As ObsaTo.Core.Timesheet
            Public TargetTimesheet As ObsaTo.Core.Timesheet
            Public Shifts As ObsaTo.Core.TimesheetShiftsList
            ''' <summary>
            ''' Built with the argument False whenever a TimesheetRequest is constructed, so this
            ''' field is never Nothing unless it is reassigned.
            ''' </summary>
            Public Refresh As New ObsaTo.Core.LocalCopyRefresh(False)
            Public CopyReason As String
            Public IsRefreshed As Boolean
            ''' <summary>
            ''' Starts as an empty list, so code that fills the request can add errors without first
            ''' checking for Nothing.
            ''' </summary>
            Public Errors As New List(Of String)
            Public IsEnabled As Boolean
            Public Site As ObsaTo.Core
        End Class


        Private Class TimesheetListRequest
            Public Title As String
            Public TimesheetType As ObsaTo.Core.TimesheetType
            ''' <summary>
            ''' Neither this list nor Audits is created here, so both must be assigned before they
            ''' are used.
            ''' </summary>
            Public Timesheets As ObsaTo.Core.TimesheetList
            Public Note As String
            Public IsSaved As Boolean
            Public Owner As ObsaTo.Core
            Public SaveDate As Date
            Public Audits As ObsaTo.Core.AuditList
        End Class

    End Module

End Namespace
