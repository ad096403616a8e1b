' Saves the roster being edited in the way its roster type needs, and lays out the form's content
' controls. For a normal roster, PublishRoster also emails changes, marks departments published,
' compares against the stored published copy, pushes notices for changed departments and sends
' finalised rosters. Rotating rosters and templates are only written. All three types share one
' closing step that refreshes the form's roster state. LayoutControls places four content controls
' below the department panel, sized from the form.
Imports WelroDex
Imports WelroDex.modEnums
Imports WelroDex._comodFiles
Imports WelroDex.RosterUtilsv2_0.modAPIRosterv2_0
Imports WelroDex.frmSelectSite
Imports WelroDex.Cloud.Session
Imports App
Imports AppSettings
Imports RosterComparisons
Imports MessageDialogs
Imports Helpers2

Namespace RosterForms
Partial Class RosterForm
    Inherits System.Windows.Forms.Form

    ' Member variables
    Dim _legacyRosterOrig As SolriNia.Core.Roster

    ''' <summary>
    ''' Returns False as soon as the write for the current roster type fails, with the cursor
    ''' already restored. Returns True after the shared refresh. If the type matches no case, it
    ''' goes straight to the refresh and still returns True.
    ''' </summary>
    Private Function PublishRoster() As Boolean
        'return type
        Dim blnResult As Boolean
        'data
        Dim enmRosterType As enumRosterType
        'Will hold our ALL depts list
        Dim strArAllDepts As List(Of String)
        Dim srtDepts As SortedList(Of String, String)
        Dim lngDepts As Integer
        Dim iDept As Integer
        Dim strDeptID As String
        Dim strArRosteredDeptsList As List(Of String)
        Dim lngRostered As Integer
        Dim lngDept As Integer
        Dim strDept As String
        Dim blnIsPublished As Boolean
        Dim rstPublished As ObsaTo.Core.Roster

        Me.Cursor = Cursors.WaitCursor
        blnIsPublished = False
        enmRosterType = RosterHelpers.RosterType

        Select Case enmRosterType
            Case enumRosterType.NORMAL_ROSTER
                ' Costs are filled into _currentRoster2 before the change email and the write, so
                ' both receive that roster after the costs are set.
                CType(GetRosterApiControl(Me), uctRosterAPIv2_0).ExtPopulateRosterCostsFromtshCost(_currentRoster2)

                If GlobalSettings.Roster.EmailOnRosterChanges Then
                    SendRosterChangeEmail(StaffRoster, _currentRoster2, StaffAPI, False)
                End If

                '--- check if roster already published
                blnIsPublished = Published(_currentRoster2)

                ' A failed write skips all publishing, notification and the shared refresh.
                If _comodSerialise.WriteRoster(Me, RosterHelpers.RosterDate, _legacyRosterOrig, _legacyRoster, True, StaffAPI, StaffRoster, _currentRoster2, _currentRoster, True, False, True) = False Then
                    Me.Cursor = Cursors.Default
                    blnResult = False
                    Return blnResult
                End If

                ' Do we publish on a day by day basis
                If GlobalSettings.Roster.Publish <> enmRosterPublishOptions.NO_PUBLISH Then
                    ' Change publishing runs only if the roster was already published, no capture
                    ' is in progress and there are roster changes.
                    If blnIsPublished Then
                        If Not ControlHelpers.CaptureInProgress Then
                            If RosterComparison.HasRosterChanges(_currentRoster2) Then
                                strArAllDepts = New List(Of String)
                                If Depts.Use Then
                                    ' Adds each department found in the roster to PublishedDepts,
                                    ' skipping ones already listed so none appears twice. When
                                    ' departments are not used, strArAllDepts stays an empty list
                                    ' for the calls below.
                                    strArAllDepts = modRosterPublishing.GetAllDeptsInRoster(_currentRoster2)
                                    lngDepts = strArAllDepts.Count - 1
                                    For iDept = 0 To lngDepts
                                        strDeptID = strArAllDepts(iDept)
                                        If Not _currentRoster2.PublishedDepts.Contains(strDeptID) Then
                                            _currentRoster2.PublishedDepts.Add(strDeptID)
                                        End If
                                    Next
                                End If

                                ' The earlier published copy is loaded and compared before
                                ' SetPublishedRoster stores the current roster. Reversing that
                                ' order would compare the roster with itself.
                                rstPublished = CType(LoadPublishedRoster(WelroDex.Cloud.Session.modSession.Username, GetRosterStartDate(_currentRoster2), True), ObsaTo.Core.Roster)
                                ' Differences are keyed by department and limited to the
                                ' departments this user can access.
                                srtDepts = RosterComparison.GetRosterDifferencesV2_1(rstPublished, _currentRoster2, Access.AccessibleDepartments())
                                modRosterPublishing.SetPublishedRoster(WelroDex.Cloud.Session.modSession.Username, _currentRoster2, strArAllDepts, Nothing)
                                RosterHelpers.PublishRosterChanges(rstPublished, _currentRoster2, strArAllDepts)

                                ' Has the list of rostered staff changed?
                                If srtDepts.Count > 0 Then
                                    ' Keys are copied in the sorted list's key order. For example,
                                    ' changed departments "B" and "A" are pushed as A, B.
                                    strArRosteredDeptsList = New List(Of String)
                                    lngRostered = srtDepts.Count - 1
                                    For lngDept = 0 To lngRostered
                                        strDept = srtDepts.Keys(lngDept)
                                        strArRosteredDeptsList.Add(strDept)
                                    Next
                                    If strArRosteredDeptsList.Count > 0 Then
                                        modRosterPublishing.SendPushNotificationRosterPublished(WelroDex.Cloud.Session.modSession.Username, GetRosterStartDate(_currentRoster2), GarviDex.FortnightlyRoster, blnIsPublished, modRosterPublishing.RosterPushWhat.Staff, strArRosteredDeptsList)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                ' Runs after every successful normal-roster write, whether or not the publishing
                ' block ran.
                modSportal.SendFinalisedRosters(WelroDex.Cloud.Session.modSession.Username, FinalisedRosters)
                MessageBoxCompat.ShowMessage(Me, CStr(LoadResourceString(779076)), MsgBoxStyle.OkOnly, Nothing)

            Case enumRosterType.ROTATING_ROSTER
                ' The rotating write also takes RotationWeek2, and the message is shown only when
                ' the write succeeds.
                If _comodSerialise.WriteRotatingRoster(Me, RosterHelpers.RosterDate, RosterHelpers.RotationWeek2, _legacyRosterOrig, _legacyRoster, True, StaffAPI, StaffRoster, _currentRoster2, _currentRoster, True, False, True) Then
                    MessageBoxCompat.ShowMessage(Me, CStr(LoadResourceString(779106)), MsgBoxStyle.OkOnly, Nothing)
                Else
                    Me.Cursor = Cursors.Default
                    blnResult = False
                    Return blnResult
                End If

            Case enumRosterType.TEMPLATE
                ' The template write is given the current department filter.
                If Not _comodSerialise.WriteTemplate(Me, RosterHelpers.RosterDate, RosterHelpers.DepartmentFilter, _legacyRosterOrig, _legacyRoster, True, StaffAPI, StaffRoster, _currentRoster2, _currentRoster, True, False, True) Then
                    Me.Cursor = Cursors.Default
                    blnResult = False
                    Return blnResult
                End If
                MessageBoxCompat.ShowMessage(Me, CStr(LoadResourceString(779154)), MsgBoxStyle.OkOnly, Nothing)
        End Select

        ' Common tail for all roster types: it refreshes references, rebuilds the tab and roster
        ' strips, deletes the roster file and starts a new empty cloud roster.
        RefreshRosterReferences(False)
        CType(GetRosterApiControl(Me), uctRosterAPIv2_0).ExtSetupTabAndRosterStrips()
        Me.Cursor = Cursors.Default
        DeleteRosterFile(False)
        _cloudRoster = New clRoster()
        _isLoading = False
        blnResult = True
        Return blnResult
    End Function

    ''' <summary>
    ''' With a skin, controls shift right by t=5; without one, the first control is 15 shorter
    ''' (s=15). With one site and a skin, the panel is 30 high, so the controls start at top 34 and
    ''' left 85. The first control is Me.Width-97 wide and the others Me.Width-103, all Me.Height-72
    ''' high.
    ''' </summary>
    Private Sub LayoutControls()
        'data
        Dim s, t As Integer

        t = 0
        s = 0
        If SkinModule.IsSkinReady Then
            t = 5
        Else
            s = 15
        End If

        ' A taller panel is used when there is more than one site. For example, with no skin and
        ' several sites the controls start at top 59 and left 80. The first control is then
        ' Me.Height-112 high and the others Me.Height-97.
        If _sites.Count > 1 Then
            pnlDepartment.Height = 55
        Else
            pnlDepartment.Height = 30
        End If

        'SIZE
        CType(GetFormInstance(Me), Control).SetBounds(80 + t, pnlDepartment.Height + 4, Me.Width - 92 - t, Me.Height - 42 - pnlDepartment.Height - s)
        ctlPays.SetBounds(80 + t, pnlDepartment.Height + 4, Me.Width - 98 - t, Me.Height - 42 - pnlDepartment.Height)
        CType(GetMainControl(Me), Control).SetBounds(80 + t, pnlDepartment.Height + 4, Me.Width - 98 - t, Me.Height - 42 - pnlDepartment.Height)
        ctlSales.SetBounds(80 + t, pnlDepartment.Height + 4, Me.Width - 98 - t, Me.Height - 42 - pnlDepartment.Height)
    End Sub
End Class
End Namespace
