' Builds and checks timesheets. StoreStaffAndUpdateRates and StoreStaff fill a timesheet's Staff
' list with cloned staff items, skipping anyone terminated more than seven days before the
' timesheet start. StoreStaffAndUpdateRates also recalculates base and alternate hourly rates on
' the source list items before cloning them. The time-math functions clip one date range against
' another range or against a single instant and return minutes as an Integer. The validation
' members read per-day flags by date offset from Timesheet.StartDate, and ValidateAdjustments
' checks each staff adjustment against the collated worked minutes of its column.
Namespace WelroDex.TimesheetUtilsv2_0
Partial Public Module modAPITimesheetv2_0

#Region "Staff List"

    Sub StoreStaffAndUpdateRates(ByRef StoreInto As ObsaTo.Core.Timesheet, ByRef StaffList As ObsaTo.Core.StaffList, PayDetails As ObsaTo.Core.PayDetails,
                                 StartDate As Date, SiteName As String, SiteGarviDex As ObsaTo.Core.GarviDexSettings, SitePaygroup As ObsaTo.Core.PayGroup)
        Dim dtWeekStart As Date, tmpPayDetails As ObsaTo.Core.PayDetails
        dtWeekStart = StartDate
        If ObsaTo.Core.FASTER Then
            ' Rate lookups below run against this clone of PayDetails, not the object passed in.
            tmpPayDetails = ObsaTo.Core.APIClone(Of ObsaTo.Core.PayDetails)(PayDetails)
        Else
            tmpPayDetails = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.PayDetails)(ObsaTo.Core.JSONSerialise(PayDetails))
        End If

        Dim LevelKey As ObsaTo.Core.PayLevelItemKey
        If tmpPayDetails.Levels.Count > 0 Then
            LevelKey = tmpPayDetails.Levels.Keys(0)
            If SiteGarviDex.UsePayGroupBatches Then
                If SiteName <> "" Then
                    Dim Site As Integer, tmpLoc As String
                    tmpLoc = ""
                    Site = GarviDexSettingsUtilsv2_0._GarviDexSites.modAPIGarviDexSites.IndexOf(SiteGarviDex.Sites, SiteName)
                    If Site <> -1 Then tmpLoc = SiteGarviDex.Sites(Site).PayGroupBatch

                    If tmpLoc <> "" Then
                        Dim i As Integer, imax As Integer
                        imax = tmpPayDetails.Levels.Count - 1
                        For i = 0 To imax
                            LevelKey = tmpPayDetails.Levels.Keys(i)
                            If tmpPayDetails.Levels.Keys(i).Batch = tmpLoc Then Exit For
                        Next i
                    End If
                End If
            End If

            ' Chooses the date used for rate lookups: the timesheet's EndDate for
            ' START_OF_THIS_PAY_PERIOD, or StartDate for START_OF_NEXT_PAY_PERIOD. Any other
            ' value, or a PayDetails with no levels, leaves it at StartDate.
            Select Case tmpPayDetails.WhenToChangeRates
                Case ObsaTo.Core.TimingOfRateChange.START_OF_THIS_PAY_PERIOD
                    dtWeekStart = StoreInto.EndDate
                Case ObsaTo.Core.TimingOfRateChange.START_OF_NEXT_PAY_PERIOD
                    dtWeekStart = StartDate
            End Select
        End If

        ' Staff is replaced each call, so earlier contents are discarded rather than merged.
        StoreInto.Staff = New List(Of ObsaTo.Core.StaffListItem)

        Dim lRad As Integer

        lRad = StaffList.Items.Count - 1
        For i As Integer = 0 To lRad
            ' The base rate is written back onto the StaffList item before the termination check,
            ' so staff who are later excluded from the timesheet still get an updated
            ' BaseHourlyRate in the source list.
            StaffList.Items(i).BaseHourlyRate = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetBaseHourlyRate(StaffList.Items(i), dtWeekStart, tmpPayDetails, SiteGarviDex, True, "")

            ' The cutoff is a week before the timesheet start. For a timesheet starting on the
            ' 8th, staff terminated before the 1st are left out, while someone terminated on the
            ' 3rd is kept.
            If StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.WasTerminatedBefore(StaffList.Items(i), StoreInto.StartDate.AddDays(-7)) = False Then
                'Update the alt rates
                Dim lCnt As Integer, lCur As Integer, CheckedAlreadyAlts As New List(Of String), astrRateName As String
                lCnt = StaffList.Items(i).AltRates.Count - 1
                For lCur = 0 To lCnt
                    astrRateName = StaffList.Items(i).AltRates.Keys(lCur)
                    StaffList.Items(i).AltRates(astrRateName).Rate =
                    StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetAltHourlyRate(StaffList.Items(i), astrRateName, dtWeekStart, tmpPayDetails, _
                                                                                       SiteGarviDex, True, "")
                    CheckedAlreadyAlts.Add(astrRateName)
                Next lCur

                ' Second pass: alternate-rate columns that the staff member's pay group uses may
                ' name rates not covered by the loop above, and those are recalculated here.
                Dim GroupIndex As Integer, lCol As Integer, lColMax As Integer
                GroupIndex = FindGroupIndex(SitePaygroup, StaffList.Items(i).PayGroup)
                lColMax = SitePaygroup.Columns.Count - 1
                For lCol = 0 To lColMax
                    If SitePaygroup.Columns(lCol).UseAltRate Then
                        If PayGroupUtilsv2_0.modAPIPayGroupv2_0.GroupUsesColumn(SitePaygroup, GroupIndex, lCol, False) Then
                            astrRateName = PayGroupUtilsv2_0.modAPIPayGroupv2_0.NameOrAltBaseRate(SitePaygroup.Columns(lCol))
                            If CheckedAlreadyAlts.Contains(astrRateName) = False Then
                                StaffList.Items(i).AltRates(astrRateName).Rate =
                                StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetAltHourlyRate(StaffList.Items(i), astrRateName, dtWeekStart, tmpPayDetails, _
                                                                                                   SiteGarviDex, True, "")
                                CheckedAlreadyAlts.Add(astrRateName)
                            End If
                        End If
                    End If
                Next lCol

                ' The timesheet receives a clone made by APIClone or by a JSON
                ' serialise/deserialise round trip, not the StaffList item itself.
                If ObsaTo.Core.FASTER Then
                    StoreInto.Staff.Add(ObsaTo.Core.APIClone(Of ObsaTo.Core.StaffListItem)(StaffList.Items(i)))
                Else
                    StoreInto.Staff.Add(ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.StaffListItem)(ObsaTo.Core.JSONSerialise(StaffList.Items(i))))
                End If
            End If

        Next i

    End Sub

    ''' <summary>
    ''' Unlike StoreStaffAndUpdateRates, this applies the same termination cutoff but leaves rates
    ''' untouched.
    ''' </summary>
    Public Sub StoreStaff(ByRef StoreInto As ObsaTo.Core.Timesheet, StaffList As List(Of ObsaTo.Core.StaffListItem))
        StoreInto.Staff = New List(Of ObsaTo.Core.StaffListItem)
        Dim i As Integer, imax As Integer
        imax = StaffList.Count - 1
        Dim tmp As ObsaTo.Core.StaffListItem
        For i = 0 To imax
            If StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.WasTerminatedBefore(StaffList(i), StoreInto.StartDate.AddDays(-7)) = False Then
                If ObsaTo.Core.FASTER Then
                    tmp = ObsaTo.Core.APIClone(Of ObsaTo.Core.StaffListItem)(StaffList(i))
                Else
                    tmp = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.StaffListItem)(ObsaTo.Core.JSONSerialise(StaffList(i)))
                End If
                ' Shift templates are cleared on the clone in tmp before it is stored, never on
                ' StaffList(i).
                For lsi As Integer = 0 To tmp.SiteInfo.Count - 1
                    tmp.SiteInfo(tmp.SiteInfo.Keys(lsi)).ShiftTemplates = New List(Of ObsaTo.Core.ShiftTemplate)
                Next
                StoreInto.Staff.Add(tmp)
            End If
        Next
    End Sub

#End Region

#Region "Time math"

    ''' <summary>
    ''' Returns 0 if either range is empty or reversed, or if the ranges do not meet. Ranges that
    ''' only touch (End1 = Start2) also give 0. Example: 09:00-17:00 against 12:00-20:00 takes the
    ''' first branch with End1 &lt; End2, giving 17:00 - 12:00 = 300.
    ''' </summary>
    Public Function OverlapMinutes(Start1 As Date, End1 As Date, Start2 As Date, End2 As Date) As Integer
        Dim timediff As TimeSpan
        If End2 <= Start2 Then
            Return 0
        ElseIf End1 <= Start1 Then
            Return 0
        ElseIf Start1 <= Start2 AndAlso End1 >= Start2 Then
            If Start1 <= End2 AndAlso End1 >= End2 Then
                timediff = End2 - Start2
                Return timediff.TotalMinutes
            Else
                timediff = End1 - Start2
                Return timediff.TotalMinutes
            End If
        ElseIf Start1 <= End2 AndAlso End1 >= End2 Then
            timediff = End2 - Start1
            Return timediff.TotalMinutes
        ElseIf Start1 >= Start2 AndAlso Start1 <= End2 AndAlso End1 >= Start2 AndAlso End1 <= End2 Then
            timediff = End1 - Start1
            Return timediff.TotalMinutes
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns the part of StartTime-EndTime that falls before CheckTime. Example: for 09:00-17:00,
    ''' a CheckTime of 12:30 gives 210, 08:00 gives 0, and 18:00 jumps to AM_AfterEnd for the full
    ''' 480.
    ''' </summary>
    Public Function MinutesBefore(StartTime As Date, EndTime As Date, CheckTime As Date) As Integer
        Dim timediff As TimeSpan
        If CheckTime > StartTime Then
            If CheckTime <= EndTime Then
                timediff = CheckTime - StartTime
                Return timediff.TotalMinutes
            Else : GoTo AM_AfterEnd
            End If
        Else : Return 0
        End If

AM_AfterEnd:
        timediff = EndTime - StartTime
        Return timediff.TotalMinutes
    End Function

    ''' <summary>
    ''' Mirror of MinutesBefore, returning the part after CheckTime. For 09:00-17:00 with a
    ''' CheckTime of 12:30 it gives 270, so for a CheckTime inside the range the two results add up
    ''' to the range length. The Double TotalMinutes is converted to Integer on return, which rounds
    ''' any fractional minutes.
    ''' </summary>
    Public Function MinutesAfter(StartTime As Date, EndTime As Date, CheckTime As Date) As Integer
        Dim timediff As TimeSpan
        If CheckTime >= EndTime Then
            Return 0
        ElseIf CheckTime >= StartTime Then
            timediff = EndTime - CheckTime
            Return timediff.TotalMinutes
        Else
            timediff = EndTime - StartTime
            Return timediff.TotalMinutes
        End If
    End Function

#End Region

#Region "Timesheet Validation"

    ''' <summary>
    ''' Returns True if all days in the timesheet are marked as Confirmed (OK'ed)
    ''' </summary>
    Public ReadOnly Property AllDaysConfirmed(Timesheet As ObsaTo.Core.Timesheet, DayCnt As Integer) As Boolean
        Get
            ' The loop is inclusive, so DayCnt + 1 days are checked: a DayCnt of 6 covers seven
            ' days. A negative DayCnt checks nothing and returns True.
            Dim max As Integer = DayCnt
            For i As Integer = 0 To max
                If Timesheet.Days(Timesheet.StartDate.AddDays(i)).IsConfirmed = False Then Return False
            Next i
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Returns True if all days in the timesheet are marked as Locked
    ''' </summary>
    Public ReadOnly Property AllDaysLocked(Timesheet As ObsaTo.Core.Timesheet, DayCnt As Integer) As Boolean
        Get
            ' Same inclusive range as AllDaysConfirmed, applied to IsLocked.
            Dim max As Integer = DayCnt
            For i As Integer = 0 To max
                If Timesheet.Days(Timesheet.StartDate.AddDays(i)).IsLocked = False Then Return False
            Next i
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Returns True if the current Timesheet is marked as Confirmed on the specified day
    ''' </summary>
    Public ReadOnly Property DayIsConfirmed(Timesheet As ObsaTo.Core.Timesheet, Day As Integer) As Boolean
        Get
            ' Day is an offset from StartDate, so 0 is the first day.
            Return Timesheet.Days(Timesheet.StartDate.AddDays(Day)).IsConfirmed
        End Get
    End Property

    ''' <summary>
    ''' Returns True if one or more Adjustments would take the hours worked by a staff member less than zero.
    ''' Such Adjustments are raised until the hours worked are no longer less than zero
    ''' </summary>
    Public Function ValidateAdjustments(ByRef Timesheet As ObsaTo.Core.Timesheet) As Boolean
        Dim CollatedRows As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow), i As Integer, imax As Integer, curRow As AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow, j As Integer, jmax As Integer, curAdj As ObsaTo.Core.Timesheet.Adjustment, curAdjList As List(Of ObsaTo.Core.Timesheet.Adjustment)

        ValidateAdjustments = False
        ' Each collated row carries a StaffCode, and adjustments are looked up by that code. A row
        ' with no adjustments gets an empty list and is skipped.
        CollatedRows = AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(Timesheet)

        imax = CollatedRows.Keys.Count - 1
        For i = 0 To imax
            curRow = CollatedRows(CollatedRows.Keys(i))

            curAdjList = New List(Of ObsaTo.Core.Timesheet.Adjustment)
            If Timesheet.Adjustments.ContainsKey(curRow.StaffCode) Then
                curAdjList = Timesheet.Adjustments(curRow.StaffCode)
            End If

            jmax = curAdjList.Count - 1
            For j = 0 To jmax
                curAdj = curAdjList(j)

                If curAdj.Adjust <> 0 Then
                    ' Worked hours are minutes / 60 rounded to two places. Example: 90 minutes
                    ' gives 1.5 hours. With an Adjust of -2.0 the sum is -0.5, so the loop raises
                    ' Adjust in 0.01 steps to about -1.5, and the function returns True.
                    If Math.Round(curRow.GetSplitColumnMinutes(curAdj.Index) / 60, 2) + Math.Round(curAdj.Adjust, 2) < 0.0# Then
                        'adjustment will take the Worked Units into negative numbers
                        Do Until Math.Round(curRow.GetSplitColumnMinutes(curAdj.Index) / 60, 2) + curAdj.Adjust >= 0.0#
                            curAdj.Adjust += 0.01
                        Loop
                        ValidateAdjustments = True
                    End If
                End If

                ' The result stays True once any adjustment has been raised, even if later ones
                ' are fine.
                curAdj = Nothing
            Next
        Next

    End Function

#End Region

End Module
End Namespace
