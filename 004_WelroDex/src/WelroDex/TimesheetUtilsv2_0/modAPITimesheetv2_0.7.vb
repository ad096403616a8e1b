' Runs timesheet operations through one request and response pattern. Each public function fills a
' new request object with the site name or names, the dates or type it needs and BridaToAPIv2_0,
' then passes it to DoProcess with the address of a specific worker routine. The returned object
' is handled in three ways. Nothing gives False with no message from this module. A set success
' flag copies results into the caller's ByRef arguments and gives True. A cleared flag passes the
' response's reason text to Show and gives False. Callers should read the ByRef outputs only after
' a True result, because they are left unchanged otherwise.
Imports ObsaTo.Core
Imports WelroDex.MessageBox

Namespace WelroDex.TimesheetUtilsv2_0
    Partial Public Module modAPITimesheetv2_0

        ''' <summary>
        ''' Sends only the site name and the period start; PeriodEnd and TimesheetType stay as a new
        ''' TimesheetRequest holds them. The caller gets only the Boolean back, so no response data
        ''' leaves this function.
        ''' </summary>
        Public Function MarkAccrualsProcessedFromCentral(Form As Form, SiteName As String, StartDate As Date,
                                                         Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean
            Dim inMarkAccrualsProcessedFromCentral As New TimesheetRequest
            Dim outMarkAccrualsProcessedFromCentral As TimesheetRequest

            inMarkAccrualsProcessedFromCentral.CopyTitle = SiteName
            inMarkAccrualsProcessedFromCentral.PeriodStart = StartDate
            inMarkAccrualsProcessedFromCentral.Site = BridaToAPIv2_0

            ' The literal arguments after the request are the same in every function of this
            ' module; only the worker routine and ReEnableControlsOnSuccess vary between them.
            outMarkAccrualsProcessedFromCentral = DoProcess(Form, AddressOf MarkAccrualsProcessed,
                                                      inMarkAccrualsProcessedFromCentral, "", "", False, ReEnableControlsOnSuccess, False)
            ' When DoProcess returns Nothing, this function returns False without showing any
            ' message itself.
            If outMarkAccrualsProcessedFromCentral Is Nothing Then
                Return False
            ElseIf outMarkAccrualsProcessedFromCentral.IsEnabled Then
                Return True
            Else
                Show(Form, outMarkAccrualsProcessedFromCentral.CopyReason, My.Application.Info.AssemblyName)
                Return False
            End If

        End Function

        ''' <summary>
        ''' Uses TimesheetListRequest, so success is read from IsSaved and failure text from Note
        ''' rather than IsEnabled and CopyReason.
        ''' </summary>
        Public Function List(Form As Form, SiteName As String, Type As TimesheetType, ByRef outTimesheetList As TimesheetList,
                             Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean
            Dim inList As New TimesheetListRequest
            Dim outList As TimesheetListRequest

            inList.Title = SiteName
            inList.TimesheetType = Type
            inList.Owner = BridaToAPIv2_0
            outList = DoProcess(Form, AddressOf LoadTimesheets, inList, "", "", False, ReEnableControlsOnSuccess, False)
            If outList Is Nothing Then
                Return False
            ElseIf outList.IsSaved Then
                ' outTimesheetList is assigned only on this branch; on either False path it keeps
                ' whatever the caller passed in.
                outTimesheetList = outList.Timesheets
                Return True
            Else
                Show(Form, outList.Note, My.Application.Info.AssemblyName)
                Return False
            End If

        End Function

        ''' <summary>
        ''' Queries several sites in one call by placing the list of site names in the request's
        ''' Warnings property. Success is read from IsLocked and failure text from Reason.
        ''' </summary>
        Public Function ListStatus(Form As Form, SiteNames As List(Of String), Type As TimesheetType, ForEndDate As Date, ByRef outTimesheetStatusList As TimesheetStatusList,
                                   Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

            Dim inListStatus As New TimesheetStatusRequest With {
                .Warnings = SiteNames,
                .TimesheetType = Type,
                .StatusDate = ForEndDate,
                .Owner = BridaToAPIv2_0
            }

            Dim outListStatus As TimesheetStatusRequest = DoProcess(Form, AddressOf LoadTimesheetStatus, inListStatus, "", "", False, ReEnableControlsOnSuccess, False)
            If outListStatus Is Nothing Then
                Return False
            ElseIf outListStatus.IsLocked Then
                ' The status list is copied to the ByRef argument only when IsLocked is set.
                outTimesheetStatusList = outListStatus.Statuses
                Return True
            Else
                Show(Form, outListStatus.Reason, My.Application.Info.AssemblyName)
                Return False
            End If

        End Function

        ''' <summary>
        ''' Returns two timesheets for one period: SourceTimesheet as the original and
        ''' TargetTimesheet as the one the caller changes.
        ''' </summary>
        Public Function Read(Form As Form, SiteName As String, Type As TimesheetType, StartDate As Date, EndDate As Date, ByRef outOrigTimesheet As Timesheet,
                             ByRef outTimesheetToChange As Timesheet, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean
            Dim inRead As New TimesheetRequest
            Dim outRead As TimesheetRequest

            inRead.CopyTitle = SiteName
            inRead.PeriodStart = StartDate
            inRead.PeriodEnd = EndDate
            inRead.TimesheetType = Type
            inRead.Site = BridaToAPIv2_0
            outRead = DoProcess(Form, AddressOf LoadTimesheetsWithShifts, inRead, "", "", False, ReEnableControlsOnSuccess, False)
            If outRead Is Nothing Then
                Return False
            ElseIf outRead.IsEnabled Then
                outOrigTimesheet = outRead.SourceTimesheet
                outTimesheetToChange = outRead.TargetTimesheet
                ' Only the timesheet to change has its splits sorted. The two outputs can
                ' therefore differ in split order even when their contents match.
                SortSplits(outTimesheetToChange)
                Return True
            Else
                Show(Form, outRead.CopyReason, My.Application.Info.AssemblyName)
                Return False
            End If
        End Function

        ''' <summary>
        ''' Fills the request and handles the result the same way as Read; only the worker routine,
        ''' LoadPreSubmitTimesheets, differs.
        ''' </summary>
        Public Function ReadPreSubmit(Form As Form, SiteName As String, Type As TimesheetType, StartDate As Date, EndDate As Date, ByRef outOrigTimesheet As Timesheet,
                                      ByRef outTimesheetToChange As Timesheet, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean
            Dim inRead As New TimesheetRequest
            Dim outRead As TimesheetRequest

            inRead.CopyTitle = SiteName
            inRead.PeriodStart = StartDate
            inRead.PeriodEnd = EndDate
            inRead.TimesheetType = Type
            inRead.Site = BridaToAPIv2_0
            outRead = DoProcess(Form, AddressOf LoadPreSubmitTimesheets, inRead, "", "", False, ReEnableControlsOnSuccess, False)
            If outRead Is Nothing Then
                Return False
            ElseIf outRead.IsEnabled Then
                outOrigTimesheet = outRead.SourceTimesheet
                outTimesheetToChange = outRead.TargetTimesheet
                SortSplits(outTimesheetToChange)
                Return True
            Else
                Show(Form, outRead.CopyReason, My.Application.Info.AssemblyName)
                Return False
            End If

        End Function

        ''' <summary>
        ''' Sets the start date but no PeriodEnd. It also reports through outExists whether the
        ''' response marked the timesheet with IsRefreshed.
        ''' </summary>
        Public Function ReadExisting(Form As Form, SiteName As String, Type As TimesheetType, StartDate As Date, ByRef outOrigTimesheet As Timesheet,
                                     ByRef outTimesheetToChange As Timesheet, ByRef outExists As Boolean, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean
            Dim inReadExisting As New TimesheetRequest
            Dim outReadExisting As TimesheetRequest

            inReadExisting.CopyTitle = SiteName
            inReadExisting.PeriodStart = StartDate
            inReadExisting.TimesheetType = Type
            inReadExisting.Site = BridaToAPIv2_0
            outReadExisting = DoProcess(Form, AddressOf LoadExistingTimesheet, inReadExisting, "", "", False, ReEnableControlsOnSuccess, False)
            If outReadExisting Is Nothing Then
                Return False
            ElseIf outReadExisting.IsEnabled Then
                outOrigTimesheet = outReadExisting.SourceTimesheet
                outTimesheetToChange = outReadExisting.TargetTimesheet
                SortSplits(outTimesheetToChange)
                ' outExists is set only on success. A True return with outExists False is
                ' therefore a different outcome from a False return, where outExists keeps the
                ' caller's value.
                outExists = outReadExisting.IsRefreshed
                Return True
            Else
                Show(Form, outReadExisting.CopyReason, My.Application.Info.AssemblyName)
                Return False
            End If

        End Function

        ''' <summary>
        ''' Unlike ReadShiftsOnly, this sends no TimesheetType and uses LoadPayrollShifts; the shift
        ''' list reaches outShifts only when IsEnabled is set.
        ''' </summary>
        Public Function ReadShiftsOnlyForPayroll(Form As Form, SiteName As String, StartDate As Date, EndDate As Date,
                                                 ByRef outShifts As TimesheetShiftsList, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean
            Dim inReadShiftsOnlyForPayroll As New TimesheetRequest
            Dim outReadShiftsOnlyForPayroll As TimesheetRequest

            inReadShiftsOnlyForPayroll.CopyTitle = SiteName
            inReadShiftsOnlyForPayroll.PeriodStart = StartDate
            inReadShiftsOnlyForPayroll.PeriodEnd = EndDate
            inReadShiftsOnlyForPayroll.Site = BridaToAPIv2_0
            outReadShiftsOnlyForPayroll = DoProcess(Form, AddressOf LoadPayrollShifts, inReadShiftsOnlyForPayroll,
                                                    "", "", False, ReEnableControlsOnSuccess, False)
            If outReadShiftsOnlyForPayroll Is Nothing Then
                Return False
            ElseIf outReadShiftsOnlyForPayroll.IsEnabled Then
                outShifts = outReadShiftsOnlyForPayroll.Shifts
                Return True
            Else
                Show(Form, outReadShiftsOnlyForPayroll.CopyReason, My.Application.Info.AssemblyName)
                Return False
            End If
        End Function

        ''' <summary>
        ''' Builds the same request as ReadShiftsOnlyForPayroll plus the timesheet type, and uses
        ''' the LoadShifts worker instead.
        ''' </summary>
        Public Function ReadShiftsOnly(Form As Form, SiteName As String, StartDate As Date, EndDate As Date, type As TimesheetType,
                                       ByRef outShifts As TimesheetShiftsList, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean
            Dim inreadShiftsOnly As New TimesheetRequest
            Dim outreadShiftsOnly As TimesheetRequest

            inreadShiftsOnly.CopyTitle = SiteName
            inreadShiftsOnly.PeriodStart = StartDate
            inreadShiftsOnly.PeriodEnd = EndDate
            inreadShiftsOnly.TimesheetType = type
            inreadShiftsOnly.Site = BridaToAPIv2_0
            outreadShiftsOnly = DoProcess(Form, AddressOf LoadShifts, inreadShiftsOnly, "", "", False, ReEnableControlsOnSuccess, False)
            If outreadShiftsOnly Is Nothing Then
                Return False
            ElseIf outreadShiftsOnly.IsEnabled Then
                ' The Shifts list from the response is handed to the caller as it is, with no
                ' sorting, unlike the timesheets returned by Read.
                outShifts = outreadShiftsOnly.Shifts
                Return True
            Else
                Show(Form, outreadShiftsOnly.CopyReason, My.Application.Info.AssemblyName)
                Return False
            End If

        End Function

    End Module

End Namespace
