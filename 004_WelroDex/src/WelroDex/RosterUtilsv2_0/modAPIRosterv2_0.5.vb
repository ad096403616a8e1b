#Region " Imports "

Imports WelroDex.Cloud.Session

#End Region

Namespace WelroDex.RosterUtilsv2_0
    Partial Public Module modAPIRosterv2_0

#Region " Public Functions "

        ''' <summary>
        ''' Writes the specified Changed roster.
        ''' </summary>
        ''' <param name="Form">The form that called this function thatwill be used as the owner for any messagebox/lock file stuff.</param>
        ''' <param name="SiteName">Name of the site this roster is for.</param>
        ''' <param name="StartDate">The start date of the roster.</param>
        ''' <param name="RefreshLocalCopies">A value indicating whether or not to refresh the local copies befor saving to the DB. This should ALMOST ALWAYS be set to True.</param>
        ''' <param name="OrigRoster">The original roster.</param>
        ''' <param name="Changedroster">The changed copy of the roster.</param>
        ''' <param name="ReEnableControlsOnSuccess">if set to <c>true</c> re enable the controls in the parent form when no exception is encountered.</param>
        ''' <returns>True if no exceptions encountered, false if otherwise.</returns>
        Public Function Write(ByVal Form As Form, _
                              ByVal SiteName As String, _
                              ByVal StartDate As Date, _
                              ByVal RefreshLocalCopies As Boolean, _
                              ByVal stfUse As ObsaTo.Core.StaffList, _
                              ByRef OrigRoster As ObsaTo.Core.Roster, _
                              ByRef ChangedRoster As ObsaTo.Core.Roster, _
                              Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

            'Call any functions acting on the data that must be done before WRITE
            CheckForWrite(ChangedRoster, StartDate)

            'Remove any days that fall outside of the roster period
            For DayIndex = ChangedRoster.Days.Count - 1 To 0 Step -1
                Dim DayDate As Date = ChangedRoster.Days.Items.Keys(DayIndex).Date
                ' Without an original roster the period ends 6 days after StartDate, or 13 if
                ' fortnightly; e.g. a weekly roster starting the 1st keeps the 1st to the 7th.
                If DayDate < StartDate OrElse DayDate > If(OrigRoster Is Nothing, StartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), OrigRoster.EndDate) Then
                    ChangedRoster.Days.Items.Remove(DayDate)
                End If
            Next

            'Reset the class
            Dim MyProperties As New RosterRequest

            'If applicable, redim the costcentres list and load cost centre departmental data
            If _comodFiles.GarviDex.CostCentres Is Nothing Then
                ' A single "" entry makes the loop below run once with the empty department key.
                _comodFiles.GarviDex.CostCentres = New List(Of String)
                _comodFiles.GarviDex.CostCentres.Add("")
            End If
            ' When cost centres are off, any loaded list is replaced, so only the "" key is sent.
            If _comodFiles.GarviDex.UseCostCentres = False Then
                _comodFiles.GarviDex.CostCentres = New List(Of String)
                _comodFiles.GarviDex.CostCentres.Add("")
            End If
            Dim _LoadedCostCentresData As New List(Of Roster2.RosterRecord)
            For CCCount = 0 To _comodFiles.GarviDex.CostCentres.Count - 1
                ' Every day in the period must be present in ChangedRoster and hold an entry for
                ' each cost centre key.
                For DayCount = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                    ' Sales are sent in cents and CInt rounds; e.g. 123.456 becomes 12346.
                    Dim ActualSalesFigure As Integer = CInt(ChangedRoster.Days(StartDate.AddDays(DayCount)).DepartmentInfo(_comodFiles.GarviDex.CostCentres(CCCount)).OverrideActualSales * 100)
                    Dim _ToAdd As New Roster2.RosterRecord

                    ' A zero or negative actual sales figure is never added to the record.
                    If ActualSalesFigure > 0 Then SetPrimarySite(_ToAdd, ActualSalesFigure) 'Actual and Projected sales specified in cents

                    ' Roles are split on IsWorked, and only the worked role names are passed to
                    ' the minutes total below.
                    Dim PositiveRoundingImbalance As New List(Of String)
                    Dim NegativeRoundingImbalance As New List(Of String)
                    ' The pay group is always taken at StartDate, so every day and cost centre
                    ' uses the same roles.
                    Dim PayGroup As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(StartDate)
                    For RoleCount = 0 To PayGroup.Roles.Count - 1
                        If PayGroup.Roles(RoleCount).IsWorked Then
                            PositiveRoundingImbalance.Add(PayGroup.Roles(RoleCount).Name)
                        Else
                            NegativeRoundingImbalance.Add(PayGroup.Roles(RoleCount).Name)
                        End If
                    Next

                    SetSiteCode(_ToAdd, modSession.Username)
                    SetDepartment(_ToAdd, _comodFiles.GarviDex.CostCentres(CCCount))
                    ' In this pattern "/" takes the current culture's date separator.
                    SetRosterDate(_ToAdd, Format(StartDate.AddDays(DayCount), "dd/MM/yyyy"))
                    _ToAdd.SetShiftStart(ChangedRoster.Days(StartDate.AddDays(DayCount)).DepartmentInfo(_comodFiles.GarviDex.CostCentres(CCCount)).ProjectedSales * 100)
                    SetShiftEnd(_ToAdd, Rostering.Calculations.RosterCalculations2.TotalMinutesRostered(ChangedRoster.Days(StartDate.AddDays(DayCount)), PositiveRoundingImbalance, _comodFiles.SiteSettings.Breaks.Use, _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan, _comodFiles.SiteSettings.Breaks.InsertMinutes))
                    _LoadedCostCentresData.Add(_ToAdd)
                Next
            Next

            If _LoadedCostCentresData.Count > 0 Then
                SendSalesAndBudgetsToSportal(modSession.Username, _LoadedCostCentresData, modSession.DisableChangesToDataOnServer)
            End If

            MyProperties.Title = SiteName
            MyProperties.StartDate = StartDate

            'Get the original roster
            MyProperties.Roster = OrigRoster
            ' The changed roster travels as PreviousRoster and the original as Roster; the results
            ' are read back from the same properties.
            MyProperties.PreviousRoster = ChangedRoster
            MyProperties.CoreRef = _comodMain.BridaToAPIv2_0

            ' Pay groups and in-budget columns are stored on the changed roster before it is sent.
            StoreStaffPayGroupsAndInBudgetColumns(MyProperties.PreviousRoster, stfUse, _comodFiles.Groups.GetPayGroupAt(StartDate))

            'Refresh the local copies if required
            If RefreshLocalCopies = True Then
                MyProperties.Refresher = New ObsaTo.Core.LocalCopyRefresh(True)
            End If

            ' Nothing means the process did not complete, and IsFlagged False means it failed,
            ' with the reason in Label.
            MyProperties = CType(_comodLockForm.DoProcess(Form, AddressOf UpdateRoster, MyProperties, "", "", False, ReEnableControlsOnSuccess, False), RosterRequest)
            If MyProperties Is Nothing Then
                Return False
            End If
            If Not MyProperties.IsFlagged Then
                WelroDex.MessageBox.modMessageBox.Show(Form, MyProperties.Label, My.Application.Info.AssemblyName)
                Return False
            End If

            If RefreshLocalCopies = True Then
                If MyProperties.Refresher.RefreshFailed = True Then
                    ' Read gets the rosters by reference and keeps retrying until it succeeds or
                    ' the user declines. In both cases this function still returns True.
                    If _comodLockForm.PromptForRetry(Form, MyProperties.Refresher.FailReason) Then
                        Do Until Read(Form, SiteName, StartDate, ChangedRoster.EndDate, stfUse, OrigRoster, ChangedRoster, ReEnableControlsOnSuccess, True)
                            If Not _comodLockForm.PromptForRetry(Form, "") Then Exit Do
                        Loop
                    End If
                Else
                    ' The returned rosters replace the caller's copies only when local copies were
                    ' refreshed successfully.
                    OrigRoster = MyProperties.Roster
                    ChangedRoster = MyProperties.PreviousRoster
                    KillZeroLengthAndNegativeSplitsAndShiftsAddedForBudget(ChangedRoster)
                End If
            End If

            If MyProperties.Messages.Count > 0 Then
                Dim _strFailedStaff As String = ""
                For fscount = 0 To MyProperties.Messages.Count - 1
                    ' Messages are joined into one prompt; e.g. "A" and "B" show as "A, B".
                    _strFailedStaff &= If(_strFailedStaff = "", "", ", ") & MyProperties.Messages(fscount)
                Next
                WelroDex.MessageBox.modMessageBox.Show(Form, _strFailedStaff, My.Application.Info.AssemblyName)
            End If

            Return True
        End Function

        ''' <summary>
        ''' Does any tidying up, calculations, total corrections etc. that need to be done before an actual roster save to the DB
        ''' takes place.
        ''' </summary>
        ''' <param name="ToCheck">The roster file to do the calculations on.</param>
        ''' <param name="StartDate">The date the ToCheck roster file is for.</param>
        Public Sub CheckForWrite(ByRef ToCheck As ObsaTo.Core.Roster, _
                                 ByVal StartDate As Date)

            ' Stamps the roster with the running application's version before saving.
            ToCheck.SoftwareVersion = My.Application.Info.Version.ToString

            ' Runs on the full period before Write trims days, so each of the 7 or 14 days must
            ' exist.
            For Count = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                Dim _Day As ObsaTo.Core.Roster.Day = ToCheck.Days(StartDate.AddDays(Count))

                'Only need to kill site notes if we are using the same notes accross the whole site for each day of the roster file.
                If _comodFiles.GlobalSettings.Roster.SepNotesByDept = False Then
                    If _Day.DepartmentInfo IsNot Nothing Then
                        'Get each department (for site notes per department)
                        For DeptCount = 0 To _Day.DepartmentInfo.Count - 1
                            Dim _Dept As String = _Day.DepartmentInfo.Keys(DeptCount)
                            ' Notes on the "" department key are kept, and only notes on named
                            ' departments are cleared.
                            If _Dept <> "" Then
                                _Day.DepartmentInfo(_Dept).Notes = ""
                            End If
                        Next
                    End If
                End If

                ' Walks backwards so RemoveAt does not shift shifts still to be checked.
                For Count2 = _Day.Shifts.Count - 1 To 0 Step -1
                    Dim _StaffCode As String = _Day.Shifts(Count2).StaffCode
                    ' A shift with no staff code is kept while it has splits, and it is never
                    ' checked for duplicates.
                    If _StaffCode = "" AndAlso _Day.Shifts(Count2).Splits.Count = 0 Then
                        'Kill shifts with no staff member and no splits
                        _Day.Shifts.RemoveAt(Count2)
                    Else
                        Dim _Killed As Boolean = False
                        If _StaffCode <> "" Then
                            'Kill any duplicate shift for the same staff member
                            For PrevCount = Count2 - 1 To 0 Step -1
                                If _Day.Shifts(PrevCount).StaffCode = _StaffCode Then
                                    _Day.Shifts.RemoveAt(Count2)
                                    _Killed = True
                                    Exit For
                                End If
                            Next
                        End If
                        If Not _Killed Then
                            'Kill any duplicate splits on this shift
                            For SplitCount = _Day.Shifts(Count2).Splits.Count - 1 To 0 Step -1
                                For PrevSplit = SplitCount - 1 To 0 Step -1
                                    Dim _Difference As TimeSpan = _Day.Shifts(Count2).Splits(PrevSplit).StartTime - _Day.Shifts(Count2).Splits(SplitCount).StartTime
                                    If _Difference.TotalMinutes = 0 Then
                                        _Difference = _Day.Shifts(Count2).Splits(PrevSplit).EndTime - _Day.Shifts(Count2).Splits(SplitCount).EndTime
                                        If _Difference.TotalMinutes = 0 Then
                                            _Day.Shifts(Count2).Splits.RemoveAt(SplitCount)
                                            ' Stops once the split at SplitCount is gone, because
                                            ' that index no longer refers to it.
                                            Exit For
                                        End If
                                    End If
                                Next
                            Next
                        End If
                    End If
                Next

                _Day = Nothing
            Next

        End Sub

        ''' <summary>
        ''' Replaces the contents of the currently loaded roster object for the site name with the replacement roster.
        ''' </summary>
        ''' <param name="Form">The form that called this function thatwill be used as the owner for any messagebox/lock file stuff.</param>
        ''' <param name="SiteName">Name of the site this roster is for.</param>
        ''' <param name="StartDate">The start date of the roster.</param>
        ''' <param name="Replacement">The replacement roster.</param>
        ''' <param name="ReEnableControlsOnSuccess">if set to <c>true</c> re enable the controls in the parent form when no exception is encountered.</param>
        ''' <returns>True if the save is successful - false if otherwise.</returns>
        Public Function Replace(ByVal Form As Form, _
                                 ByVal SiteName As String, _
                                 ByVal StartDate As Date, _
                                 ByVal Replacement As ObsaTo.Core.Roster, _
                                 Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

            Dim MyProperties As New RosterRequest
            MyProperties.Title = SiteName
            MyProperties.StartDate = StartDate
            MyProperties.NextRoster = Replacement
            MyProperties.CoreRef = _comodMain.BridaToAPIv2_0

            ' On failure the Label of the returned request is shown and False is returned.
            Dim NewProperties As RosterRequest = CType(_comodLockForm.DoProcess(Form, AddressOf ReplaceRoster, MyProperties, "", "", False, ReEnableControlsOnSuccess, False), RosterRequest)
            If Not NewProperties.IsFlagged Then
                WelroDex.MessageBox.modMessageBox.Show(Form, NewProperties.Label, My.Application.Info.AssemblyName)

                Return False
            End If

            Return True
        End Function
#End Region

    End Module

End Namespace
