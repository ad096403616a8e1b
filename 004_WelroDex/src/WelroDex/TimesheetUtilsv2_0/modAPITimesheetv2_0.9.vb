' Wraps background timesheet operations behind simple Boolean calls, each returning its data or
' error text through ByRef parameters. Every public function builds a request object from its
' arguments and hands it to _comodLockForm.DoProcess together with the loader routine to run. It
' then reads that routine's result off the returned request. A Nothing result yields False with no
' error text, and a cleared success flag copies the request's reason text into outError. Timesheet
' reads also reorder the splits of the editable copy before returning it.
Imports System.ServiceModel
Imports Renci.SshNet
Imports Renci.SshNet.Sftp

Namespace WelroDex.TimesheetUtilsv2_0
    Partial Public Module modAPITimesheetv2_0

#Region "API"

#Region "Main Functions"

        ''' <summary>
        ''' Loads only the shift list for a site, timesheet type and date range, with LoadShifts
        ''' doing the work. On success outShifts is filled and outError is left untouched. On
        ''' failure only outError is set. If DoProcess returns Nothing, neither is assigned.
        ''' </summary>
        Public Function ReadShiftsOnly(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal SiteName As String, ByVal type As ObsaTo.Core.TimesheetType, ByVal StartDate As Date, ByVal EndDate As Date, ByRef outShifts As ObsaTo.Core.TimesheetShiftsList, ByRef outError As String) As Boolean
            Dim ThisProc As New TimesheetRequest
            ThisProc.Site = BridaToAPIv2_0
            ThisProc.CopyTitle = SiteName
            ThisProc.TimesheetType = type
            ThisProc.PeriodStart = StartDate
            ThisProc.PeriodEnd = EndDate
            ' The returned object is read as the same TimesheetRequest type that was passed in.
            ' The loader reports success through IsEnabled and puts failure text in CopyReason.
            Dim ThisResult As TimesheetRequest = _comodLockForm.DoProcess(Nothing, _
                                                    New _comodLockForm.delRoutineToCall(AddressOf LoadShifts), _
                                                    ThisProc, "", "", False, True, False)
            If ThisResult Is Nothing Then Return False
            If ThisResult.IsEnabled = True Then
                outShifts = ThisResult.Shifts
                Return True
            Else
                outError = ThisResult.CopyReason
                Return False
            End If
        End Function
        ''' <summary>
        ''' Same flow as ReadShiftsOnly, but it runs LoadPayrollShifts and never assigns
        ''' TimesheetType. The request therefore carries whatever type value TimesheetRequest holds
        ''' by default.
        ''' </summary>
        Public Function ReadShiftsOnlyForPayroll(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal SiteName As String, ByVal StartDate As Date, ByVal EndDate As Date, ByRef outShifts As ObsaTo.Core.TimesheetShiftsList, ByRef outError As String) As Boolean
            Dim ThisProc As New TimesheetRequest
            ThisProc.Site = BridaToAPIv2_0
            ThisProc.CopyTitle = SiteName
            ThisProc.PeriodStart = StartDate
            ThisProc.PeriodEnd = EndDate
            Dim ThisResult As TimesheetRequest = _comodLockForm.DoProcess(Nothing, _
                                                    New _comodLockForm.delRoutineToCall(AddressOf LoadPayrollShifts), _
                                                    ThisProc, "", "", False, True, False)
            ' A Nothing result returns False without writing outError, so callers cannot rely on
            ' outError to explain this case.
            If ThisResult Is Nothing Then Return False
            If ThisResult.IsEnabled = True Then
                outShifts = ThisResult.Shifts
                Return True
            Else
                outError = ThisResult.CopyReason
                Return False
            End If
        End Function
        ''' <summary>
        ''' Loads a whole timesheet with its shifts through LoadTimesheetsWithShifts. It returns two
        ''' objects from the request: SourceTimesheet as the original and TargetTimesheet as the
        ''' copy meant for edits.
        ''' </summary>
        Public Function Read(ByVal WL As ObsaTo.Core, ByVal SiteName As String, ByVal Type As ObsaTo.Core.TimesheetType, ByVal StartDate As Date, ByVal EndDate As Date, ByRef outOrigTimesheet As ObsaTo.Core.Timesheet, ByRef outTimesheetToChange As ObsaTo.Core.Timesheet, ByRef outError As String) As Boolean
            Dim ThisProc As New TimesheetRequest
            ThisProc.Site = WL
            ThisProc.CopyTitle = SiteName
            ThisProc.TimesheetType = Type
            ThisProc.PeriodStart = StartDate
            ThisProc.PeriodEnd = EndDate
            Dim Result As TimesheetRequest = _comodLockForm.DoProcess(Nothing, _
                                                     New _comodLockForm.delRoutineToCall(AddressOf LoadTimesheetsWithShifts), _
                                                     ThisProc, "", "", False, True, False)
            If Result Is Nothing Then Return False
            ' On failure neither timesheet out parameter is assigned, so callers keep whatever
            ' they passed in.
            If Result.IsEnabled = False Then
                outError = Result.CopyReason
                Return False
            End If
            outOrigTimesheet = Result.SourceTimesheet
            outTimesheetToChange = Result.TargetTimesheet
            ' Only the editable copy has its splits sorted. The original is returned in the order
            ' the loader produced, so code comparing the two should not rely on matching split
            ' positions.
            SortSplits(outTimesheetToChange)
            Return True
        End Function
        ''' <summary>
        ''' Reads a specified timesheet for editing.  Returns both the original timesheet and an editable copy, in one call.
        ''' </summary>
        Public Function ReadPreSubmit(ByVal WL As ObsaTo.Core, ByVal SiteName As String, ByVal Type As ObsaTo.Core.TimesheetType, ByVal StartDate As Date, ByVal EndDate As Date, ByRef outOrigTimesheet As ObsaTo.Core.Timesheet, ByRef outTimesheetToChange As ObsaTo.Core.Timesheet, ByRef outError As String) As Boolean
            ' Same request and output handling as Read, but the timesheets come from
            ' LoadPreSubmitTimesheets.
            Dim ThisProc As New TimesheetRequest
            ThisProc.Site = WL
            ThisProc.CopyTitle = SiteName
            ThisProc.TimesheetType = Type
            ThisProc.PeriodStart = StartDate
            ThisProc.PeriodEnd = EndDate
            Dim Result As TimesheetRequest = _comodLockForm.DoProcess(Nothing, _
                                                     New _comodLockForm.delRoutineToCall(AddressOf LoadPreSubmitTimesheets), _
                                                     ThisProc, "", "", False, True, False)
            If Result Is Nothing Then Return False
            If Result.IsEnabled = False Then
                outError = Result.CopyReason
                Return False
            End If
            outOrigTimesheet = Result.SourceTimesheet
            outTimesheetToChange = Result.TargetTimesheet
            SortSplits(outTimesheetToChange)
            Return True
        End Function
        ''' <summary>
        ''' Looks up a timesheet by its start date alone, since PeriodEnd is never set here. It also
        ''' reports through outExists whether the loader found one.
        ''' </summary>
        Public Function ReadExisting(ByVal WL As ObsaTo.Core, ByVal SiteName As String, ByVal Type As ObsaTo.Core.TimesheetType, ByVal StartDate As Date, ByRef outOrigTimesheet As ObsaTo.Core.Timesheet, ByRef outTimesheetToChange As ObsaTo.Core.Timesheet, ByRef outExists As Boolean, ByRef outError As String, Optional ByVal DoSortTimesheetSplits As Boolean = True) As Boolean
            Dim ThisProc As New TimesheetRequest
            ThisProc.Site = WL
            ThisProc.CopyTitle = SiteName
            ThisProc.TimesheetType = Type
            ThisProc.PeriodStart = StartDate
            Dim Result As TimesheetRequest = _comodLockForm.DoProcess(Nothing, _
                                                     New _comodLockForm.delRoutineToCall(AddressOf LoadExistingTimesheet), _
                                                     ThisProc, "", "", False, True, False)
            ' A Nothing result or a failure leaves outExists unassigned, along with both timesheet
            ' outputs.
            If Result Is Nothing Then Return False
            If Result.IsEnabled = False Then
                outError = Result.CopyReason
                Return False
            End If
            outOrigTimesheet = Result.SourceTimesheet
            outTimesheetToChange = Result.TargetTimesheet
            ' Sorting is on by default. Passing False, for example, returns TargetTimesheet with
            ' its splits in the order LoadExistingTimesheet produced.
            If DoSortTimesheetSplits = True Then
                Call SortSplits(outTimesheetToChange)
            End If
            ' Existence is read from the request's IsRefreshed flag, so a True return with
            ' outExists False means the call worked but no matching timesheet was reported.
            outExists = Result.IsRefreshed
            Return True
        End Function
        ''' <summary>
        ''' Runs MarkAccrualsProcessed for one site and period start, and returns no data. The
        ''' Boolean and outError are the only results.
        ''' </summary>
        Public Function MarkAccrualsProcessedFromCentral(ByVal WL As ObsaTo.Core, ByVal SiteName As String, ByVal StartDate As Date, ByRef outError As String) As Boolean
            Dim ThisProc As New TimesheetRequest
            ThisProc.Site = WL
            ThisProc.CopyTitle = SiteName
            ThisProc.PeriodStart = StartDate
            Dim Result As TimesheetRequest = _comodLockForm.DoProcess(Nothing, _
                                                     New _comodLockForm.delRoutineToCall(AddressOf MarkAccrualsProcessed), _
                                                     ThisProc, "", "", False, True, False)
            If Result Is Nothing Then Return False
            If Result.IsEnabled = False Then
                outError = Result.CopyReason
                Return False
            End If
            Return True
        End Function

#End Region

#Region "Other timesheet functions"

        ''' <summary>
        ''' Lists a site's timesheets of one type through LoadTimesheets. TimesheetListRequest uses
        ''' different member names: the owner goes in Owner, the site in Title, success is read from
        ''' IsSaved, and error text comes from Note.
        ''' </summary>
        Public Function List(ByVal WL As ObsaTo.Core, ByVal SiteName As String, ByVal Type As ObsaTo.Core.TimesheetType, ByRef outTimesheetList As ObsaTo.Core.TimesheetList, ByRef outError As String) As Boolean
            Dim Result As TimesheetListRequest
            Dim ThisProc As New TimesheetListRequest
            ThisProc.Owner = WL
            ThisProc.TimesheetType = Type
            ThisProc.Title = SiteName
            Result = _comodLockForm.DoProcess(Nothing, _
                               New _comodLockForm.delRoutineToCall(AddressOf LoadTimesheets), _
                               ThisProc, "", "", False, True, False)
            If Result Is Nothing Then Return False
            If Result.IsSaved = False Then
                outError = Result.Note
                Return False
            End If
            ' outTimesheetList is assigned only on this success path.
            outTimesheetList = Result.Timesheets
            Return True
        End Function
        ''' <summary>
        ''' Fetches timesheet statuses for several sites at once for the period ending on
        ''' ForEndDate, through LoadTimesheetStatus.
        ''' </summary>
        Public Function ListStatus(ByVal WL As ObsaTo.Core, ByVal SiteNames As List(Of String), ByVal Type As ObsaTo.Core.TimesheetType, ByVal ForEndDate As Date, ByRef outTimesheetStatusList As ObsaTo.Core.TimesheetStatusList, ByRef outError As String) As Boolean
            Dim ThisProc As New TimesheetStatusRequest
            ' The list of site names travels in the request's Warnings property, which is where
            ' LoadTimesheetStatus receives them.
            ThisProc.Warnings = SiteNames
            ThisProc.TimesheetType = Type
            ThisProc.StatusDate = ForEndDate
            ThisProc.Owner = WL
            Dim ThisResult As TimesheetStatusRequest = _comodLockForm.DoProcess(Nothing, _
                                                          New _comodLockForm.delRoutineToCall(AddressOf LoadTimesheetStatus), _
                                                          ThisProc, "", "", False, True, False)
            ' As with the other wrappers, a Nothing result returns False and leaves both outputs
            ' unassigned.
            If ThisResult Is Nothing Then Return False
            ' For status requests the success flag is IsLocked and the error text is Reason. When
            ' IsLocked is True the status list is returned; otherwise Reason is copied to
            ' outError.
            If ThisResult.IsLocked = True Then
                outTimesheetStatusList = ThisResult.Statuses
                Return True
            Else
                outError = ThisResult.Reason
                Return False
            End If
        End Function

#End Region

#End Region

    End Module
End Namespace
