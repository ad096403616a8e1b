' Builds a timesheet's contents from shift lists, staff lists and pay settings.
' CombinePaidSplitsFor4WeeklyOT fills each day of a one- or two-week period, preferring confirmed
' or submitted timesheet shifts and falling back to roster shifts. The Store routines replace the
' timesheet's Staff or StaffDetail lists with per-item copies, leaving out staff terminated more
' than a week before the timesheet starts. StoreStaffAndUpdateRates first writes current base and
' alternate rates onto the source staff items and then stores copies of them.
Imports ObsaTo.Core

Imports WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem

Namespace WelroDex.TimesheetUtilsv2_0
Partial Public Module modAPITimesheetv2_0

#Region "Utilities End"

    ''' <summary>
    ''' Fills CombineInto day by day from StartDate. For each day it uses every timesheet shift a
    ''' whole number of periods away; if none is confirmed or submitted, it uses the matching roster
    ''' shifts instead. OnlyForStaffCode is passed through to the append routines.
    ''' </summary>
    Public Sub CombinePaidSplitsFor4WeeklyOT(ByVal IsWeekly As Boolean, ByRef CombineInto As Timesheet, ByVal CombineFromTS As TimesheetShiftsList, _
            ByRef CombineFromRS As RosterShiftsList, Optional ByVal OnlyForStaffCode As String = "")

        Dim TSIndexCount As Integer
        Dim RSIndexCount As Integer

        Dim ValidDates As New List(Of Date)

        ' Collects the dates that already have a submitted timesheet shift, so roster shifts on
        ' those dates can be dropped.
        For TSIndexCount = 0 To CombineFromTS.Count - 1
            If CombineFromTS(TSIndexCount).IsSubmitted Then ValidDates.Add(CombineFromTS(TSIndexCount).Date.Date)
        Next

        ' Walks backwards so RemoveAt does not shift items that have not been checked yet. Removal
        ' changes the caller's roster list itself.
        For RSIndexCount = CombineFromRS.Count - 1 To 0 Step -1
            If ValidDates.Contains(CombineFromRS(RSIndexCount).Date.Date) Then CombineFromRS.RemoveAt(RSIndexCount)
        Next

        Dim RSValid As Boolean

        Dim SecondsDifference As TimeSpan
        Dim TheseDaysFirstTSDate As Date
        Dim ThisDate As Date
        Dim TSDaysDiff As Integer
        Dim RSDaysDiff As Integer
        Dim DayInterval As Integer

        Dim DayCount As Integer
        ' The loop runs from 0 to NumDays inclusive, so it covers 7 days for weekly and 14 for
        ' fortnightly.
        Dim NumDays As Integer = If(IsWeekly, 6, 13)

        For DayCount = 0 To NumDays
            TheseDaysFirstTSDate = CombineInto.StartDate
            TheseDaysFirstTSDate = TheseDaysFirstTSDate.AddDays(DayCount)
            ThisDate = TheseDaysFirstTSDate.Date

            DayInterval = If(IsWeekly, 7, 14)
            RSValid = False

            For TSStartIndex As Integer = 0 To CombineFromTS.Count - 1
                ' Both sides are truncated to midnight, so TotalDays is a whole number and can be
                ' negative for earlier shifts.
                SecondsDifference = CombineFromTS(TSStartIndex).Date.Date - ThisDate
                TSDaysDiff = CInt(SecondsDifference.TotalDays)

                ' Matches shifts on the same position in any cycle. For example, in a weekly sheet
                ' starting on the 1st, DayCount 2 gives the 3rd; a shift on the 17th is 14 days
                ' away, and 14 Mod 7 = 0, so it is appended with TSDaysDiff 14.
                If TSDaysDiff = 0 OrElse Math.Abs(TSDaysDiff) Mod DayInterval = 0 Then
                    If CombineFromTS(TSStartIndex).IsConfirmed OrElse CombineFromTS(TSStartIndex).IsSubmitted Then
                        AppendDetailShiftToDay(CombineInto, CombineFromTS(TSStartIndex), ThisDate, TSDaysDiff, OnlyForStaffCode)
                        RSValid = True
                    End If
                End If
            Next

            ' Roster shifts are used only when no matching timesheet shift was confirmed or
            ' submitted for this day.
            If RSValid = False Then
                For RSStartIndex As Integer = 0 To CombineFromRS.Count - 1
                    SecondsDifference = CombineFromRS(RSStartIndex).Date.Date - ThisDate
                    RSDaysDiff = CInt(SecondsDifference.TotalDays)

                    If RSDaysDiff = 0 OrElse Math.Abs(RSDaysDiff) Mod DayInterval = 0 Then
                        AppendRosterShiftToDay(CombineInto, CombineFromRS(RSStartIndex), ThisDate, RSDaysDiff, OnlyForStaffCode)
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Replaces StoreInto.Staff. The item stored depends on FASTER: an APIClone of the staff item,
    ''' or the result of a JSON serialise/deserialise round trip.
    ''' </summary>
    Public Sub StoreStaff(ByRef StoreInto As Timesheet, ByVal StaffList As StaffList)

        StoreInto.Staff = New List(Of StaffListItem)
        Dim StaffListCount As Integer

        Dim TempStaff As StaffListItem
        For StaffListCount = 0 To StaffList.Items.Count - 1
            ' Staff terminated before the day seven days ahead of StartDate are left out, so the
            ' timesheet still holds people who left within that week.
            If StaffList.Items(StaffListCount).WasTerminatedBefore(StoreInto.StartDate.AddDays(-7)) Then Continue For
            If FASTER Then
                StoreInto.Staff.Add(APIClone(Of StaffListItem)(StaffList.Items(StaffListCount)))
            Else
                TempStaff = JSONDeserialise(Of StaffListItem)(JSONSerialise(StaffList.Items(StaffListCount)))
                StoreInto.Staff.Add(TempStaff)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Looks up detail by each staff item's Mongo_Id and skips staff with no entry in StaffDetail.
    ''' The termination rule and the copying are the same as in StoreStaff.
    ''' </summary>
    Public Sub StoreStaffDetail(ByRef StoreInto As Timesheet, ByVal StaffList As StaffList, ByVal StaffDetail As StaffDetailList)

        StoreInto.StaffDetail = New List(Of StaffDetailListItem)

        Dim TempStaffDetail As StaffDetailListItem
        Dim StaffListCount As Integer

        For StaffListCount = 0 To StaffList.Items.Count - 1
            If StaffList.Items(StaffListCount).WasTerminatedBefore(StoreInto.StartDate.AddDays(-7)) Then Continue For
            If StaffDetail.Contains(StaffList.Items(StaffListCount).Mongo_Id) = False Then Continue For

            TempStaffDetail = StaffDetail(StaffList.Items(StaffListCount).Mongo_Id)
            If FASTER Then
                StoreInto.StaffDetail.Add(APIClone(Of StaffDetailListItem)(TempStaffDetail))
            Else
                StoreInto.StaffDetail.Add(JSONDeserialise(Of StaffDetailListItem)(JSONSerialise(TempStaffDetail)))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Same as the StaffList overload, except that detail is looked up by the clStaff item's Code
    ''' rather than by Mongo_Id.
    ''' </summary>
    Public Sub StoreStaffDetail(ByRef StoreInto As Timesheet, ByVal StaffList As clStaff, ByVal StaffDetail As StaffDetailList)

        Dim TempStaffDetail As StaffDetailListItem
        StoreInto.StaffDetail = New List(Of StaffDetailListItem)
        Dim StaffListCount As Integer

        For StaffListCount = 0 To StaffList.Count - 1
            If StaffList.Item(StaffListCount).WasTerminatedBefore(StoreInto.StartDate.AddDays(-7)) Then Continue For
            If StaffDetail.Contains(StaffList.Item(StaffListCount).Code) = False Then Continue For
            TempStaffDetail = StaffDetail(StaffList.Item(StaffListCount).Code)
            If FASTER Then
                StoreInto.StaffDetail.Add(APIClone(Of StaffDetailListItem)(TempStaffDetail))
            Else
                StoreInto.StaffDetail.Add(JSONDeserialise(Of StaffDetailListItem)(JSONSerialise(TempStaffDetail)))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Recalculates each kept staff member's base and alternate rates and writes them onto the
    ''' StaffList items themselves. It then stores copies in StoreInto.Staff.
    ''' </summary>
    Public Sub StoreStaffAndUpdateRates(ByRef StoreInto As Timesheet, ByVal StaffList As StaffList, ByVal PayDetails As PayDetails,
                                        ByVal StartDate As Date, ByVal SiteName As String)

        Dim PayGrpStartDate As Date = StartDate

        Dim StaffPayDetails As PayDetails
        Dim PayGRP As clGroups.clPayGroup
        Dim intSiteIndex As Integer
        Dim StaffListCount As Integer
        Dim LevelCount As Integer
        Dim LevelKey As PayLevelItemKey

        Dim PayLevelsLastIndex As Integer

        Dim WhenToChangePayRates As TimingOfRateChange
        Dim StaffListItemLastIndex As Integer

        Dim ColumnList As List(Of String)
        Dim ColumnCount As Integer
        Dim ColumnsLastIndex As Integer
        Dim TempColumn As String
        Dim SQLSiteName As String

#Region "Prepare PayDetails"

        If FASTER Then
            StaffPayDetails = APIClone(Of PayDetails)(PayDetails)
        Else
            StaffPayDetails = JSONDeserialise(Of PayDetails)(JSONSerialise(PayDetails))
        End If

        ' Rate timing is only read when the pay details have at least one level; otherwise
        ' PayGrpStartDate stays at StartDate.
        If StaffPayDetails.Levels.Count > 0 Then
            LevelKey = StaffPayDetails.Levels.Keys(0)

            ' With pay group batches enabled, picks the first level whose Batch equals the site's
            ' PayGroupBatch. If none matches, LevelKey is left at the last key scanned.
            If _comodFiles.GarviDex.UsePayGroupBatches AndAlso SiteName <> "" Then
                SQLSiteName = ""
                intSiteIndex = _comodFiles.GarviDex.Sites.IndexOf(SiteName)
                If intSiteIndex <> -1 Then SQLSiteName = _comodFiles.GarviDex.Sites(intSiteIndex).PayGroupBatch

                If SQLSiteName <> "" Then
                    PayLevelsLastIndex = StaffPayDetails.Levels.Count - 1

                    For LevelCount = 0 To PayLevelsLastIndex
                        LevelKey = StaffPayDetails.Levels.Keys(LevelCount)
                        If StaffPayDetails.Levels.Keys(LevelCount).Batch = SQLSiteName Then Exit For
                    Next
                End If
            End If

            WhenToChangePayRates = StaffPayDetails.WhenToChangeRates

            ' START_OF_THIS_PAY_PERIOD uses the period's last day for rate lookup. For example, a
            ' fortnightly sheet starting on the 1st looks up rates as at the 14th.
            If WhenToChangePayRates = TimingOfRateChange.START_OF_THIS_PAY_PERIOD Then
                PayGrpStartDate = StartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet = True, 13, 6))
            ElseIf WhenToChangePayRates = TimingOfRateChange.START_OF_NEXT_PAY_PERIOD Then
                PayGrpStartDate = StartDate
            End If
        End If

#End Region

#Region "Loop through Staff and their Pay Group Columns"

        ' The pay group columns are taken from the group in effect at StartDate.
        PayGRP = DirectCast(GetGroupAt(_comodFiles.Groups, StartDate), clGroups.clPayGroup)

        StoreInto.Staff = New List(Of StaffListItem)
        StaffListItemLastIndex = StaffList.Items.Count - 1

        For StaffListCount = 0 To StaffListItemLastIndex
            If StaffList.Items(StaffListCount).WasTerminatedBefore(StoreInto.StartDate.AddDays(-7)) Then Continue For

            ' The base rate uses PayGrpStartDate, while the alternate rates below use StartDate.
            StaffList.Items(StaffListCount).BaseHourlyRate =
                GetBaseHourlyRate(StaffList.Items(StaffListCount), PayGrpStartDate, _comodFiles.PayLevels, _comodFiles.GarviDex, _comodFiles.PayLevelAutoAdjust,
                              True, "")

            ColumnList = New List(Of String)
            ColumnsLastIndex = PayGRP.Columns.Count - 1

            For ColumnCount = 0 To ColumnsLastIndex
                ' Only columns that carry an alternate rate and are used by this staff member's
                ' pay group get a rate.
                If PayGRP.Columns(ColumnCount).UseAltRate = False Then Continue For

                If PayGRP.GroupUsesColumn(StaffList.Items(StaffListCount).PayGroup, PayGRP.Columns(ColumnCount).Name, False) = False Then Continue For

                TempColumn = DirectCast(GetColumnDisplayName(PayGRP.Columns(ColumnCount)), String)

                ' Several columns can share one display name. ColumnList makes sure each name's
                ' rate is calculated once per staff member.
                If ColumnList.Contains(TempColumn) = True Then Continue For

                ' Assumes AltRates already has an entry for TempColumn; the rate is written onto
                ' that entry.
                StaffList.Items(StaffListCount).AltRates(TempColumn).Rate =
                    GetAltHourlyRate(StaffList.Items(StaffListCount), TempColumn, StartDate, _comodFiles.PayLevels, _comodFiles.GarviDex, _comodFiles.PayLevelAutoAdjust,
                                              True, "")

                ColumnList.Add(TempColumn)
            Next

            ' The copy is taken after the rates are written, so the stored item carries the
            ' updated rates.
            If FASTER Then
                StoreInto.Staff.Add(APIClone(Of StaffListItem)(StaffList.Items(StaffListCount)))
            Else
                StoreInto.Staff.Add(JSONDeserialise(Of StaffListItem)(JSONSerialise(StaffList.Items(StaffListCount))))
            End If
        Next

#End Region

    End Sub
#End Region


End Module
End Namespace
