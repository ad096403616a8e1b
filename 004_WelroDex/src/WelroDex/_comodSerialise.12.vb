' Reads and writes staff lists through the StaffUtilsv2_0 layer, and rebuilds the set of finalised
' rosters and templates. Each staff routine first normalises its site name: string table text
' 25274 or an empty string becomes the session username. On a centralised payroll bureau,
' ReadStaff and ReadStaffWithStates may redirect the read to another site. After a successful
' read, or after any write, the shared StaffAPI is refreshed from the changed list, except for
' bureau reads in ReadStaffAPI2_0.
Imports C1.C1Zip
Imports C1.C1Pdf
Imports ObsaTo
Imports WelroDex.LocationOptionsUtilsv2_0

Namespace WelroDex
Partial Public Module _comodSerialise

    ''' <summary>
    ''' Returns False when the bureau site lookup fails or when the API read fails. Otherwise it
    ''' fills outStaff and outStaffExt from outStaffToChange, not from outOrigStaff, and returns
    ''' True.
    ''' </summary>
    Public Function ReadStaff(ByVal Form As Form, ByVal UsingSiteLevelDepartments As Boolean, ByVal OnlyReadStaffSetToThisClockPoint As Boolean, ByVal SiteName As String, ByRef outStaff As clStaff _
                      , ByRef outOrigStaff As Core.StaffList, ByRef outStaffToChange As Core.StaffList, ByVal GetLock As Boolean, ByVal AllowOpenReadOnly As Boolean, ByRef outOpenedReadOnly As Boolean, Optional ByVal ReEnableControlsOnSuccess As Boolean = True _
                      , Optional ByVal RefreshFromServer As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False, Optional ByVal SwitchBack As Boolean = True _
                      , Optional ByRef outStaffExt As clStaffExt = Nothing, Optional ByVal KeepNonPayrollStaff As Boolean = False) As Boolean

        Dim ThisSiteIndex As Integer
        Dim UseSiteName As String
        Dim ret As Boolean

        ' SiteName is reassigned before it is copied, so the bureau lookup below also searches for
        ' the username when the caller passed an empty or default name.
        If SiteName = StringTable.StringTable.GetMessageText(25274) OrElse SiteName = "" Then SiteName = Cloud.Session.modSession.Username

        UseSiteName = SiteName

        If GarviDex.CentralisedPayrollBureau = True AndAlso GarviDex.ThisLocationIsPayrollBureau Then

            ' Sites are matched by name through IndexOf. On the bureau, a site missing from Sites
            ' fails the whole read.
            ThisSiteIndex = GarviDex.Sites.IndexOf(SiteName)

            If ThisSiteIndex <> -1 Then
                ' Redirect example: if site "North" has SeparatePayrollForMainSite "Main" and
                ' "Main" is in Sites, staff are read under "Main". If "Main" is not listed, the
                ' function returns False.
                If GarviDex.Sites(ThisSiteIndex).SeparatePayrollForMainSite <> "" Then
                    If GarviDex.Sites.IndexOf(GarviDex.Sites(ThisSiteIndex).SeparatePayrollForMainSite) = -1 Then
                        ReadStaff = False
                        Exit Function
                    Else
                        UseSiteName = GarviDex.Sites(ThisSiteIndex).SeparatePayrollForMainSite
                    End If
                End If
            Else
                ReadStaff = False
                Exit Function
            End If

        End If

        ' RefreshFromServer is passed inverted, so the default of True sends False in that
        ' argument position.
        ret = StaffUtilsv2_0.modAPIStaffv2_0.Read(Form, UseSiteName, UsingSiteLevelDepartments, OnlyReadStaffSetToThisClockPoint, UserSettings.Clock.UseLocations, outOrigStaff, outStaffToChange, ReEnableControlsOnSuccess, SuppressAllErrorMessages, Not RefreshFromServer, KeepNonPayrollStaff)

        If ret = False Then
            ReadStaff = ret
            Exit Function
        End If

        outStaff = APIStaffToClStaff(outStaffToChange)

        ' ProcessStaff runs on the freshly converted list before outStaffExt is built. Callers
        ' therefore receive the processed form of outStaff.
        ProcessStaff(outStaff)

        ' Built from UseSiteName, so the extended data follows the redirected site rather than the
        ' one the caller named.
        outStaffExt = APIStaffWithStaffExt(UseSiteName, outStaffToChange)

        ' StaffAPI is set from outStaffToChange, either by a JSON round trip or by APIClone,
        ' depending on Core.FASTER.
        If Core.FASTER = False Then
            StaffAPI = Core.JSONDeserialise(Of Core.StaffList)(Core.JSONSerialise(outStaffToChange))
        Else
            StaffAPI = Core.APIClone(Of Core.StaffList)(outStaffToChange)
        End If

        ReadStaff = ret

    End Function

    ''' <summary>
    ''' Applies the same site normalisation and bureau redirect as ReadStaff. It returns the API
    ''' result directly and leaves StaffAPI untouched.
    ''' </summary>
    Public Function ReadStaffWithStates(ByVal Form As Form, ByVal SiteName As String, ByRef outStaff As ObsaTo.Core.StaffListWithStates, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Dim ThisSiteIndex As Integer
        Dim UseSiteName As String


        If SiteName = StringTable.StringTable.GetMessageText(25274) OrElse SiteName = "" Then SiteName = Cloud.Session.modSession.Username

        UseSiteName = SiteName

        If GarviDex.CentralisedPayrollBureau = True AndAlso GarviDex.ThisLocationIsPayrollBureau Then
            'find site name in sites
            ThisSiteIndex = GarviDex.Sites.IndexOf(SiteName)

            If ThisSiteIndex = -1 Then
                ReadStaffWithStates = False
                Exit Function
            End If

            'site if found - see if we have separate payroll for this site
            If GarviDex.Sites(ThisSiteIndex).SeparatePayrollForMainSite <> "" Then
                If GarviDex.Sites.IndexOf(GarviDex.Sites(ThisSiteIndex).SeparatePayrollForMainSite) = -1 Then
                    ReadStaffWithStates = False
                    Exit Function
                End If

                UseSiteName = GarviDex.Sites(ThisSiteIndex).SeparatePayrollForMainSite
            End If

        End If


        ReadStaffWithStates = StaffUtilsv2_0.modAPIStaffv2_0.ReadWithStates(Form, UseSiteName, outStaff, ReEnableControlsOnSuccess)


    End Function

    ''' <summary>
    ''' Always reads the staff of MainSiteName. When SiteName differs, both output lists are then
    ''' cut down to staff whose Sites contain SiteName.
    ''' </summary>
    Public Function ReadStaffAPI2_0(ByVal Form As Form, MainSiteName As String, SiteName As String, ByRef outOrigStaff As Core.StaffList, ByRef outStaffToChange As Core.StaffList, ByVal ReEnableControlsOnSuccess As Boolean) As Boolean


        If MainSiteName = StringTable.StringTable.GetMessageText(25274) OrElse MainSiteName = "" Then MainSiteName = Cloud.Session.modSession.Username

        If SiteName = StringTable.StringTable.GetMessageText(25274) OrElse SiteName = "" Then SiteName = Cloud.Session.modSession.Username

        ReadStaffAPI2_0 = StaffUtilsv2_0.modAPIStaffv2_0.Read(Form, MainSiteName, gbUsingSiteLevelDepartments, False, False, outOrigStaff, outStaffToChange, ReEnableControlsOnSuccess, False, False, False)

        If ReadStaffAPI2_0 = False Then Exit Function

        ' Filtering is skipped when both names normalise to the same value, for example when both
        ' were empty and became the username.
        If SiteName <> MainSiteName AndAlso SiteName <> "" AndAlso MainSiteName <> "" Then

            ' Iterates backwards so RemoveAt does not shift unvisited items. With four items,
            ' removing index 2 leaves indexes 1 and 0 still pointing at items not yet checked.
            For j As Integer = outOrigStaff.Items.Count - 1 To 0 Step -1
                If outOrigStaff.Items(j).Sites.Contains(SiteName) = False Then
                    outOrigStaff.Items.RemoveAt(j)
                End If
            Next

            For j As Integer = outStaffToChange.Items.Count - 1 To 0 Step -1
                If outStaffToChange.Items(j).Sites.Contains(SiteName) = False Then
                    outStaffToChange.Items.RemoveAt(j)
                End If
            Next

        End If


        ' Bureau locations return here with the result still True but without refreshing StaffAPI.
        If GarviDex.CentralisedPayrollBureau = True AndAlso GarviDex.ThisLocationIsPayrollBureau Then Exit Function

        If Core.FASTER = False Then
            StaffAPI = Core.JSONDeserialise(Of Core.StaffList)(Core.JSONSerialise(outStaffToChange))
        Else
            StaffAPI = Core.APIClone(Of Core.StaffList)(outStaffToChange)
        End If

    End Function
    ''' <summary>
    ''' Writes the changed staff list for the main site, then refreshes StaffAPI from ChangedStaff.
    ''' The Write result is not checked, so StaffAPI is refreshed whether or not the write
    ''' succeeded.
    ''' </summary>
    Public Sub WriteStaffAPI2_0(ByVal Form As Form, MainSiteName As String, RefreshLocalCopies As Boolean, ByRef OrigStaff As Core.StaffList, ByRef ChangedStaff As Core.StaffList, ByVal ReEnableControlsOnSuccess As Boolean,
                                ByVal UpdateMobileClockUserList As Boolean)
        Dim j As Integer
        Dim ListPIN As List(Of String)

        If MainSiteName = StringTable.StringTable.GetMessageText(25274) OrElse MainSiteName = "" Then MainSiteName = Cloud.Session.modSession.Username

        If UpdateMobileClockUserList = True AndAlso GarviDex.EnableMobileApp = True Then
            ' On the mobile path False is passed in place of ReEnableControlsOnSuccess, so the
            ' caller's value is ignored here.
            StaffUtilsv2_0.modAPIStaffv2_0.Write(Form, MainSiteName, gbUsingSiteLevelDepartments, False, False, RefreshLocalCopies, OrigStaff, ChangedStaff, False)

            ListPIN = New List(Of String)

            For j = 0 To ChangedStaff.Items.Count - 1
                ' Nothing entries are skipped. Only staff with AllowMobileClock contribute an
                ' entry.
                If IsNothing(ChangedStaff.Items(j)) = False Then
                    If ChangedStaff.Items(j).AllowMobileClock = True Then
                        ' Each entry joins the mobile username, the password and the staff code,
                        ' separated by string table text 12144.
                        ListPIN.Add(ChangedStaff.Items(j).MobileClockUsername & StringTable.StringTable.GetMessageText(12144) & ChangedStaff.Items(j).MobileClockPassword & StringTable.StringTable.GetMessageText(12144) & ChangedStaff.Items(j).Code)
                    End If
                End If
            Next
        Else
            StaffUtilsv2_0.modAPIStaffv2_0.Write(Form, MainSiteName, gbUsingSiteLevelDepartments, False, False, RefreshLocalCopies, OrigStaff, ChangedStaff, ReEnableControlsOnSuccess)
        End If

        If Core.FASTER = False Then
            StaffAPI = Core.JSONDeserialise(Of Core.StaffList)(Core.JSONSerialise(ChangedStaff))
        Else
            StaffAPI = Core.APIClone(Of Core.StaffList)(ChangedStaff)
        End If

    End Sub

    ''' <summary>
    ''' Replaces the shared Groups with the Batches entry whose key is the given batch name.
    ''' </summary>
    Public Sub CentralisedReadPayGroups(ByVal PayGroupBatch As String)

        Groups = Batches(PayGroupBatch)

    End Sub

    ''' <summary>
    ''' Always returns True, even when both list calls fail. Callers cannot tell an empty result
    ''' from a failed read.
    ''' </summary>
    Public Function ReadFinalisedRosters(ByVal Form As Form, ByVal GetLock As Boolean, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal RefreshFromServer As Boolean = True) As Boolean

        Dim j As Integer
        Dim i As Integer
        Dim PreviousRosters As Core.RosterList

        Dim FRDate As clFinalisedRosters.Dates


        ' FinalisedRosters is rebuilt from scratch on every call, so with RefreshFromServer False
        ' it ends up empty.
        FinalisedRosters = New clFinalisedRosters

        If RefreshFromServer = False Then GoTo skiptoend
        PreviousRosters = Nothing

        ' Each finalised roster adds a Dates entry carrying only RosterStartDate.
        If RosterUtilsv2_0.modAPIRosterv2_0.List(Form, Cloud.Session.modSession.Username, PreviousRosters, False) = True Then
            For j = 0 To PreviousRosters.Count - 1
                If IsRosterFinalised(PreviousRosters(j)) = False Then GoTo NextJ

                FRDate = New clFinalisedRosters.Dates
                FRDate.RosterStartDate = PreviousRosters(j).StartDate

                FinalisedRosters.Add(FRDate)
NextJ:
            Next j
        End If

        ' PreviousRosters is reused as the output of the template list. Finalised templates add
        ' entries carrying only TemplateName, so one collection mixes roster dates and template
        ' names.
        If RosterUtilsv2_0._Template.modAPITemplate.List(Form, Cloud.Session.modSession.Username, PreviousRosters, ReEnableControlsOnSuccess) = True Then

            For i = 0 To PreviousRosters.Count - 1

                If IsRosterFinalised(PreviousRosters(i)) = False Then GoTo NextI

                FRDate = New clFinalisedRosters.Dates

                FRDate.TemplateName = PreviousRosters(i).TemplateName
                FinalisedRosters.Add(FRDate)
NextI:
            Next i

        End If

skiptoend:
        ReadFinalisedRosters = True


    End Function

End Module
End Namespace
