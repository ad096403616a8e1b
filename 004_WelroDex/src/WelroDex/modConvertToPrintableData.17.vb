' Builds the caption and colour text for one roster day's split cells before printing. Two helpers
' pick the header and footer wording for a split from its enmSplitEnds value, falling back to the
' caller's own text. RosterDayJoinSplits collects up to two printable role labels from the day's
' splits and colours them by allowance or pay-group role. It writes them into the second cell's
' header or footer, and for a whole-day role it merges both cells into one stretched body.
Namespace WelroDex
Partial Public Module modConvertToPrintableData

    ''' <summary>
    ''' Falls back to Footer for any split end that is not an "until close" or "until required"
    ''' case. The GoTo jumps let the FIRST_PATIENT_UNTIL_* cases share the matching branches below.
    ''' </summary>
    Private Function LastSplitEndText(ByVal ESplit As modEnums.enmSplitEnds, ByVal Footer As String, ByVal Caption As Boolean) As String

        Select Case ESplit

            Case modEnums.enmSplitEnds.FIRST_PATIENT
                LastSplitEndText = Footer
            Case modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                GoTo SplitUntilClose

            Case modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                GoTo SplitUntilRequired

            Case modEnums.enmSplitEnds.FROM_OPEN
                LastSplitEndText = Footer

            Case modEnums.enmSplitEnds.UNTIL_CLOSE, modEnums.enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
' The close caption replaces the footer only when Caption is True; otherwise the caller's Footer
' is kept.
SplitUntilClose:
                If Caption Then
                    LastSplitEndText = My.Resources.MiscStrings.MISC_ROSTER_DAY_FOOTER_CAPTION_CLOSE
                Else
                    LastSplitEndText = Footer
                End If

            Case modEnums.enmSplitEnds.UNTIL_REQUIRED, modEnums.enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
' Unlike the close branch, the required-staff caption is used whether or not Caption is set.
SplitUntilRequired:
                LastSplitEndText = My.Resources.MiscStrings.MISC_ROSTER_DAY_FOOTER_CAPTION_REQ_STAFF

            Case Else
                LastSplitEndText = Footer

        End Select

    End Function


    ''' <summary>
    ''' Maps each FROM_OPEN* value to one resource caption and each FIRST_PATIENT* value to another;
    ''' every other value keeps the supplied Header.
    ''' </summary>
    Private Function FirstSplitStartText(ByVal ESplit As modEnums.enmSplitEnds, Header As String) As String

        Select Case ESplit

            Case modEnums.enmSplitEnds.FROM_OPEN, modEnums.enmSplitEnds.FROM_OPEN_UNTIL_CLOSE, modEnums.enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                FirstSplitStartText = My.Resources.MiscStrings.MISC_ROSTER_DAY_HEADER_CAPTION_CLOSE
            Case modEnums.enmSplitEnds.FIRST_PATIENT, modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE, modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                FirstSplitStartText = My.Resources.MiscStrings.MISC_ROSTER_DAY_HEADER_CAPTION_REQ_STAFF

            Case Else
                FirstSplitStartText = Header
        End Select

    End Function

    ''' <summary>
    ''' The allowance lookup wins over the role lookup. If Allowance is empty or matches neither,
    ''' FCol and BCol are left exactly as the caller passed them.
    ''' </summary>
    Private Sub SetColoursForDepartmentAndRole(ByVal Allowance As String, ByRef FCol As Color, ByRef BCol As Color, ByVal EPayGroup As clGroups.clPayGroup, _
                                      ByVal PayGroup As String)

        Dim R As Integer
        Dim Role As clGroups.clRole
        Dim Alw As clSiteSettings.clAllowance
        Dim indx As Integer

        Dim FC As Color
        Dim BC As Color

        If Allowance <> "" Then
            indx = FindAllowanceIndex(_comodFiles.SiteSettings.Allowances, Allowance)
            If indx <> -1 Then
                Alw = _comodFiles.SiteSettings.Allowances.Item(indx)
                _comodFiles.Colours.GetRoleColours(Alw.Name, FC, BC)
                FCol = FC
                BCol = BC
                Alw = Nothing
            Else
                R = -1
                R = FindRoleIndex(EPayGroup, Allowance, PayGroup)

                If R <> -1 Then
                    Role = EPayGroup.Roles.Item(R)
                    _comodFiles.Colours.GetPayGroupColColours(Role.Name, FC, BC)
                    FCol = FC
                    BCol = BC
                    Role = Nothing
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Index and MaxSplits only gate behaviour: a second label is gathered only when Index is 0,
    ''' and the fallback header needs MaxSplits to be non-zero. D1 is touched only when a whole-day
    ''' role is found.
    ''' </summary>
    Private Sub RosterDayJoinSplits(ByVal EPayGroup As clGroups.clPayGroup, ByVal PayGroup As String, ByVal Index As Integer, ByVal MaxSplits As Integer, _
                                    ByVal Header As String, ByVal EDay As clHoursRoster.clDay, ByRef D1 As clPrintData.CellDetail, ByRef D2 As clPrintData.CellDetail)

        Dim ByVal2(1) As String
        Dim s2(1) As String
        Dim Text As String

        Dim FCol As Color
        Dim BCol As Color

        Dim B As Boolean
        Dim I1, I2, I3 As Integer
        Dim Show As Boolean
        Dim NeedFirst As Boolean
        Dim Col As Integer
        Dim ColA As Color
        Dim ColB As Color
        Dim Indx As Integer
        Dim R As clGroups.clRole
        Dim FC As Color
        Dim BC As Color
        Dim Alw As clSiteSettings.clAllowance
        Dim AlwIndx As Integer
        Dim AlwFC As Color
        Dim AlwBC As Color

        ' Slot 0 starts as the first split's role unless that role is known and marked
        ' NoRosterPrint. A role not found in the pay group still prints.
        If EDay.RosterSplits.Count > 0 Then
            B = True
            I1 = FindRoleIndex(EPayGroup, EDay.RosterSplits.Item(0).RoleType, PayGroup)

            If I1 <> -1 Then
                B = Not EPayGroup.Roles(I1).NoRosterPrint
            End If

            If B Then
                ByVal2(0) = EDay.RosterSplits.Item(0).RoleType
            End If
        End If

        ' When the roles differ, the first printable role overwrites slot 0 and gets span text.
        ' Every later printable role overwrites slot 1, so slot 1 ends with the last one. When all
        ' roles match, s2(0) stays unset and the label is just the separator text plus the role.
        If Not EDay.RosterSplits.AllSameRole Then
            NeedFirst = True

            For I2 = 0 To EDay.RosterSplits.Count - 1
                If EDay.RosterSplits.Item(I2).RoleType <> "" Then
                    Show = True
                    I3 = EPayGroup.IndexOfRole(EDay.RosterSplits.Item(I2).RoleType, PayGroup)

                    If I3 <> -1 Then
                        Show = Not EPayGroup.Roles(I3).NoRosterPrint
                    End If

                    If Show Then
                        If NeedFirst Then
                            ByVal2(0) = EDay.RosterSplits.Item(I2).RoleType
                            s2(0) = EDay.RosterSplits.Item(I2).Span.ToString(True)
                            NeedFirst = False
                        ElseIf Index = 0 Then
                            ByVal2(1) = EDay.RosterSplits.Item(I2).RoleType
                            s2(1) = CStr(PeriodToString(EDay.RosterSplits.Item(I2).Span, True))
                        End If
                    End If
                End If
            Next
        End If

        ' FCol and BCol track the colours of the last role found through the pay group. They are
        ' used only if a whole-day role sets Text.
        Text = ""
        FCol = DefaultTextColour()
        BCol = Color.White

        For Col = 0 To 1
            ColA = DefaultTextColour()
            ColB = DefaultBackColour()

            ' In VB an unset slot compares equal to "", so with no splits this block is skipped
            ' and Item(0) below is never read on an empty list.
            If ByVal2(Col) <> "" Then
                AlwIndx = FindAllowanceIndex(_comodFiles.SiteSettings.Allowances, ByVal2(Col))

                If AlwIndx <> -1 Then
                    Alw = _comodFiles.SiteSettings.Allowances.Item(AlwIndx)
                    _comodFiles.Colours.GetRoleColours(Alw.Name, AlwFC, AlwBC)
                    ColA = AlwFC
                    ColB = AlwBC
                    Alw = Nothing
                Else
                    Indx = -1
                    Indx = FindRoleIndex(EPayGroup, ByVal2(Col), PayGroup)

                    If Indx <> -1 Then
                        R = EPayGroup.Roles(Indx)

                        ' A StretchWholeDay role in either slot makes the day print as one merged
                        ' block; a later slot's role name replaces an earlier one.
                        If R.StretchWholeDay Then
                            Text = R.Name
                        End If

                        _comodFiles.Colours.GetPayGroupColColours(R.Name, FC, BC)
                        ColA = FC
                        ColB = BC
                        FCol = ColA
                        BCol = ColB
                        R = Nothing
                    End If
                End If

                ' Slot 1 always goes to the footer. Slot 0 goes to the header only when the first
                ' split has a role, else to the footer.
                If Col <> 0 Then
                    ApplyColours(D2.Footer, ColB, ColA)
                    SetText(D2.Footer, s2(Col) & My.Resources.MiscStrings.MISC_COL_SPAN_STAFF_AT & ByVal2(Col))
                    D2.StretchFooterToPreviousColumn = True
                ElseIf EDay.RosterSplits.Item(0).RoleType <> "" Then
                    ' The header is coloured through its own SetColours method. The footers use
                    ' ApplyColours, both taking back colour before text colour.
                    D2.Header.SetColours(ColB, ColA)
                    SetText(D2.Header, s2(Col) & My.Resources.MiscStrings.MISC_COL_SPAN_STAFF_AT & ByVal2(Col))
                    D2.StretchHeaderToPreviousColumn = True
                Else
                    ApplyColours(D2.Footer, ColB, ColA)
                    SetText(D2.Footer, s2(Col) & My.Resources.MiscStrings.MISC_COL_SPAN_STAFF_AT & ByVal2(Col))
                    D2.StretchFooterToPreviousColumn = True
                End If
            End If
        Next

        ' The plain Header is shown, stretched across the previous column, only when neither slot
        ' has a label.
        If D2.Header.Text = "" Then
            If ByVal2(0) = "" Then
                If ByVal2(1) = "" Then
                    If MaxSplits <> 0 Then
                        SetText(D2.Header, Header)
                        D2.StretchHeaderToPreviousColumn = True
                    End If
                End If
            End If
        End If

        ' Clears all header and footer text set above and shows the role name in both bodies. The
        ' three stretch flags on D2 make it span back over D1 as a single cell.
        If Text <> "" Then
            ApplyColours(D1.Body, BCol, FCol)
            SetText(D1.Body, Text)
            SetText(D1.Header, "")
            SetText(D1.Footer, "")

            ApplyColours(D2.Body, BCol, FCol)
            D2.Body.Text = Text
            SetText(D2.Header, "")
            SetText(D2.Footer, "")
            D2.StretchHeaderToPreviousColumn = True
            D2.StretchBodyToPreviousColumn = True
            D2.StretchFooterToPreviousColumn = True
        End If

    End Sub

End Module
End Namespace
