' Connects form code to the v2.0 API helper modules for parallels, colours, leave and accruals.
' Each read returns the Boolean from its API read, and some reads convert the result into the
' printing-side types. Writes hand off to the matching Write routine. Pastellising rewrites ARGB
' colour integers in place through RGBstartup. The routines share module-level state:
' GlobalSettings, Colours, the GarviDex site settings and the session Username.
Namespace WelroDex
Partial Public Module _comodSerialise

    ''' <summary>
    ''' GlobalSettings is filled from ChangedParallels before Write is called, so the global
    ''' settings already reflect the edited parallels while Write runs. The final False argument is
    ''' passed to Write unchanged.
    ''' </summary>
    Public Sub WriteParallelsAPI2_0(Form As Form, SiteName As String, ByRef OrigParallels As ObsaTo.Core.Parallel, ByRef ChangedParallels As ObsaTo.Core.Parallel, ReEnableControlsOnSuccess As Boolean)

        ParallelUtilsv2_0.modAPIParallelsv2_0.PopulateclGlobalSettings(GlobalSettings, ChangedParallels)

        'Calls another public function which does the work depeding upon whether user has permission. 
        'This means GetLock and check changes properties are always performed
        ParallelUtilsv2_0.modAPIParallelsv2_0.Write(Form, SiteName, OrigParallels, ChangedParallels, ReEnableControlsOnSuccess, False)

    End Sub
    ''' <summary>
    ''' Only the session user's settings are read. When RefreshFromServer is False nothing is
    ''' fetched, Colours keeps its current value and True is returned. Otherwise the result of the
    ''' read is returned only after Colours has been replaced.
    ''' </summary>
    Public Function ReadColours(Form As Form, GetLock As Boolean, Optional ReEnableControlsOnSuccess As Boolean = True, Optional RefreshFromServer As Boolean = True, Optional DoNotPastellise As Boolean = False) As Boolean

        Dim lstColours As ObsaTo.Core.UserSettings = Nothing
        Dim readOk As Boolean

        If RefreshFromServer = True Then
            readOk = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(Form, Cloud.Session.modSession.Username, Nothing, lstColours, ReEnableControlsOnSuccess, False)

            'Now pastellise and apply to colours
            If DoNotPastellise = False Then
                ' Pastellising happens on the raw UserSettings before conversion, so the converted
                ' Colours already hold the softened values.
                PastelliseColours(lstColours)
            End If
            Colours = ConvertColoursForPrinting(lstColours)

            Return readOk
        End If

        Return True

    End Function
    ''' <summary>
    ''' Works in place on the module-level Colours and changes nothing unless its Pastellise flag is
    ''' set. Each fill colour is passed ByRef to RGBstartup, so the normalised value is written back
    ''' into the same list entry.
    ''' </summary>
    Public Sub PastelliseColours()

        'This subroutine is a mirror of the UserSettings one but for Colours as used in scheduler

        Dim b As Integer
        Dim e As Integer
        Dim x As Integer
        Dim q As Integer
        Dim s As Integer

        If Colours.Pastellise Then
            'Standard Colours... note some of these will remain Opaque as are text and status row colours (that way user can always see them)
            RGBstartup(Colours.Standard.AlternateRowBackColour)
            RGBstartup(Colours.Standard.ErrorShiftFillColour)
            RGBstartup(Colours.Standard.StandardShiftFillColour)
            RGBstartup(Colours.Standard.ReportGenViewTotalBackColor)

            For b = 0 To Colours.DepartmentColours.Count - 1
                RGBstartup(Colours.DepartmentColours(b).FillColour)
            Next b

            For e = 0 To Colours.OTColours.Count - 1
                RGBstartup(Colours.OTColours(e).Colour)
            Next e

            For x = 0 To Colours.PayGroupColColours.Count - 1
                RGBstartup(Colours.PayGroupColColours(x).FillColour)
            Next x

            For q = 0 To Colours.QualificationColours.Count - 1
                RGBstartup(Colours.QualificationColours(q).FillColour)
            Next q

            For s = 0 To Colours.RoleColours.Count - 1
                RGBstartup(Colours.RoleColours(s).FillColour)
            Next s

        End If

    End Sub
    ''' <summary>
    ''' Mirrors the parameterless overload, but on a UserSettings object whose colour groups are
    ''' keyed collections. Each entry is found through the key at position i of its Keys, and its BG
    ''' is normalised in place. Nothing changes unless Colours.Pastellise is set.
    ''' </summary>
    Public Sub PastelliseColours(ByRef SettingsToChange As ObsaTo.Core.UserSettings)

        'This subroutine is a mirror of the UserSettings one but for Colours as used in scheduler

        Dim b As Integer
        Dim x As Integer
        Dim g As Integer
        Dim q As Integer
        Dim thisOTColour As Integer

        With SettingsToChange.Colours

            If .Pastellise Then
                'Standard Colours... note some of these will remain Opaque as are text and status row colours (that way user can always see them)
                RGBstartup(.AltRowBG)
                RGBstartup(.Err.BG)
                RGBstartup(.Standard.BG)
                RGBstartup(.RepGenView.BG)

                For b = 0 To .Dept.Count - 1
                    RGBstartup(.Dept(.Dept.Keys(b)).BG)
                Next b

                For thisOTColour = 0 To .OTCol.Count - 1
                    ' OTCol entries are plain colour integers rather than objects with a BG, so
                    ' each value itself is passed ByRef.
                    RGBstartup(.OTCol(.OTCol.Keys(thisOTColour)))
                Next thisOTColour

                For g = 0 To .PayGroupCol.Count - 1
                    RGBstartup(.PayGroupCol(.PayGroupCol.Keys(g)).BG)
                Next g

                For q = 0 To .Qual.Count - 1
                    RGBstartup(.Qual(.Qual.Keys(q)).BG)
                Next q

                For x = 0 To .Role.Count - 1
                    RGBstartup(.Role(.Role.Keys(x)).BG)
                Next x

            End If

        End With

        Exit Sub

    End Sub
    ''' <summary>
    ''' Turns the ARGB integer into a Color, passes it to NormaliseColour and stores the result back
    ''' as an ARGB integer through the ByRef argument.
    ''' </summary>
    Private Sub RGBstartup(ByRef a As Integer)

        a = NormaliseColour(Color.FromArgb(a)).ToArgb

    End Sub
    ''' <summary>
    ''' The read always targets the session user's leave. When RefreshFromServer is False, outLeave
    ''' is not touched and True is returned.
    ''' </summary>
    Public Function ReadLeave(Form As Form, ByRef OriginaloutLeave As clLeave, ByRef outLeave As clLeave, GetLock As Boolean, YearOfLeave As String, Optional ReEnableControlsOnSuccess As Boolean = True, Optional RefreshFromServer As Boolean = True) As Boolean

        'Updated to use lock mechanism
        'This prevents accidental writing to user's leave which is not fair...

        Dim LeaveDeserialised As ObsaTo.Core.LeaveList = Nothing
        Dim readOk As Boolean

        If RefreshFromServer = True Then

            readOk = LeaveUtilsv2_0.modAPILeavev2_0.Read(Form, Cloud.Session.modSession.Username, Nothing, LeaveDeserialised, ReEnableControlsOnSuccess, False)
            ' The list returned by the API is converted into the clLeave shape before the read
            ' result is returned.
            outLeave = ConvertLeaveForPrinting(LeaveDeserialised)

            Return readOk
        End If

        Return True

    End Function

    ''' <summary>
    ''' Pass-through in which Read fills both the original and the editable copy. Keeping both lets
    ''' a later WriteLeaveAPI2_0 compare them.
    ''' </summary>
    Public Function ReadLeaveAPI2_0(Form As Form, ByRef outOrigLeave As ObsaTo.Core.LeaveList, ByRef outLeaveToChange As ObsaTo.Core.LeaveList, ReEnableControlsOnSuccess As Boolean) As Boolean

        Return LeaveUtilsv2_0.modAPILeavev2_0.Read(Form, Cloud.Session.modSession.Username, outOrigLeave, outLeaveToChange, ReEnableControlsOnSuccess, False)

    End Function
    ''' <summary>
    ''' The session username is passed in the site position, matching the reads above.
    ''' </summary>
    Public Sub WriteLeaveAPI2_0(Form As Form, ByRef OrigLeave As ObsaTo.Core.LeaveList, ByRef ChangedLeave As ObsaTo.Core.LeaveList, ReEnableControlsOnSuccess As Boolean)

        'Calls another public function which does the work depeding upon whether user has permission. 
        'This means GetLock and check changes properties are always performed

        LeaveUtilsv2_0.modAPILeavev2_0.Write(Form, Cloud.Session.modSession.Username, OrigLeave, ChangedLeave, ReEnableControlsOnSuccess)

    End Sub

    ''' <summary>
    ''' Overload that takes a clStaff. It is the only one of the three ReadAccrualsForEmployee
    ''' overloads that swaps the bureau placeholder site name for the session username. StaffCode
    ''' must be numeric, because CLng throws on text such as "A12", while "0042" becomes 42.
    ''' </summary>
    Public Function ReadAccrualsForEmployee(Form As Form, GetLock As Boolean, StaffCode As String, SiteName As String, ForDisplay As Boolean, stfUse As clStaff, payUse As clGroups.clPayGroup, ByRef outAccruals As List(Of clAccruals.clAccrual), Optional ReEnableControlsOnSuccess As Boolean = True, Optional RefreshFromServer As Boolean = True) As Boolean

        Dim lstAccruals As ObsaTo.Core.AccrualsListItem = Nothing
        Dim readOk As Boolean

        If SiteName = GarviDex.CENTRAL_PAYROLL_BUREAU_FAKE_SITE_NAME Then
            SiteName = Cloud.Session.modSession.Username
        End If

        readOk = AccrualUtilsv2_0.modAPIAccrualv2_0.ReadForStaffMember(Form, SiteName, CLng(StaffCode), ForDisplay, stfUse, payUse, Nothing, lstAccruals, ReEnableControlsOnSuccess, False)

        ' outAccruals is overwritten from whatever lstAccruals holds after the read, and readOk is
        ' returned afterwards.
        outAccruals = AccrualUtilsv2_0.modAPIAccrualv2_0.ConvertToclAccrualsclAccrualListForPrinting(lstAccruals)

        Return readOk

    End Function

    ''' <summary>
    ''' Same flow as the clStaff overload, but SiteName reaches the API exactly as given, with no
    ''' bureau substitution.
    ''' </summary>
    Public Function ReadAccrualsForEmployee(Form As Form, GetLock As Boolean, StaffCode As String, SiteName As String, ForDisplay As Boolean, stfUse As ObsaTo.Core.StaffList, payUse As clGroups.clPayGroup, ByRef outAccruals As List(Of clAccruals.clAccrual), Optional ReEnableControlsOnSuccess As Boolean = True, Optional RefreshFromServer As Boolean = True) As Boolean

        Dim lstAccruals As ObsaTo.Core.AccrualsListItem = Nothing
        Dim readOk As Boolean

        readOk = AccrualUtilsv2_0.modAPIAccrualv2_0.ReadForStaffMember(Form, SiteName, CLng(StaffCode), ForDisplay, stfUse, payUse, Nothing, lstAccruals, ReEnableControlsOnSuccess, False)

        outAccruals = AccrualUtilsv2_0.modAPIAccrualv2_0.ConvertToclAccrualsclAccrualListForPrinting(lstAccruals)

        Return readOk

    End Function
    Public Function ReadAccrualsForEmployee(Form As Form, GetLock As Boolean, StaffCode As String, SiteName As String, ForDisplay As Boolean, stfMember As ObsaTo.Core.StaffListItem, payUse As clGroups.clPayGroup, ByRef outAccruals As List(Of clAccruals.clAccrual), Optional ReEnableControlsOnSuccess As Boolean = True, Optional RefreshFromServer As Boolean = True) As Boolean

        Dim lstAccruals As ObsaTo.Core.AccrualsListItem = Nothing
        Dim stfUse As ObsaTo.Core.StaffList
        Dim readOk As Boolean

        'Need to convert to StaffList
        stfUse = New ObsaTo.Core.StaffList

        stfUse.Items.Add(stfMember)

        readOk = AccrualUtilsv2_0.modAPIAccrualv2_0.ReadForStaffMember(Form, SiteName, CLng(StaffCode), ForDisplay, stfUse, payUse, Nothing, lstAccruals, ReEnableControlsOnSuccess, False)

        outAccruals = AccrualUtilsv2_0.modAPIAccrualv2_0.ConvertToclAccrualsclAccrualListForPrinting(lstAccruals)

        Return readOk

    End Function

    ''' <summary>
    ''' When this location is the central payroll bureau, SiteName is looked up in GarviDex.Sites. If
    ''' it is not found, this returns False without calling the server, and both out parameters are
    ''' left as they were.
    ''' </summary>
    Public Function ReadAccrualsForEmployeeAPI2_0(Form As Form, SiteName As String, StaffId As Long, ForDisplay As Boolean, stfUse As clStaff, payUse As clGroups.clPayGroup, ByRef outOrigAccruals As ObsaTo.Core.AccrualsListItem, ByRef outAccrualsToChange As ObsaTo.Core.AccrualsListItem, ReEnableControlsOnSuccess As Boolean) As Boolean

        Dim bureauIndex As Integer
        Dim siteIndex As Integer
        Dim tmpSite As clGarviDexSettings.clSite
        Dim retVal As Boolean

        ' The site lookup only applies when bureau mode is on and this location is the bureau. In
        ' every other case the read uses the session username as the site.
        If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then
            bureauIndex = SiteIndexOf(GarviDex.Sites, SiteName)

            If bureauIndex = -1 Then
                retVal = False
            Else
                ' A site with a separate main payroll site is redirected to it. For example, if
                ' "North" names "Central" and "Central" is at index 3, the read uses entry 3's
                ' SiteName. If the main site is not in Sites, the original site stays in use.
                If GarviDex.Sites(bureauIndex).SeparatePayrollForMainSite <> "" Then
                    siteIndex = SiteIndexOf(GarviDex.Sites, GarviDex.Sites(bureauIndex).SeparatePayrollForMainSite)
                    If siteIndex <> -1 Then
                        bureauIndex = siteIndex
                    End If
                End If

                tmpSite = GarviDex.Sites(bureauIndex)
                ' The site name passed to the API comes from the resolved GarviDex.Sites entry,
                ' not from the SiteName argument.
                retVal = AccrualUtilsv2_0.modAPIAccrualv2_0.ReadForStaffMember(Form, tmpSite.SiteName, StaffId, ForDisplay, stfUse, payUse, outOrigAccruals, outAccrualsToChange, ReEnableControlsOnSuccess, False)
            End If
        Else
            retVal = AccrualUtilsv2_0.modAPIAccrualv2_0.ReadForStaffMember(Form, Cloud.Session.modSession.Username, StaffId, ForDisplay, stfUse, payUse, outOrigAccruals, outAccrualsToChange, ReEnableControlsOnSuccess, False)
        End If

        Return retVal

    End Function

End Module
End Namespace
