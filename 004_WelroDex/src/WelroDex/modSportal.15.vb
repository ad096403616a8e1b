' Turns one roster record or a list of them into text commands built from a resource-string
' template, then runs them as one batch. The routine exits early when server changes are disabled
' and the global override is not set. Otherwise it puts its input into a list and builds the
' template once. For each record it fills or strips each field's placeholder, depending on whether
' that field is set. Each finished command goes into the shared EndPointBatchList, and
' RunBatchCommands is called only after every record has been queued.
Imports System.Security.Cryptography
Imports Roster2
Imports WelroDex.modMain
Imports MemCompressor
Imports WelroDex.Utils
Imports WelroDex.modMain.CallResults

Namespace WelroDex
Partial Public Module modSportal


    ''' <summary>
    ''' SalesInfo is typed Object so callers can pass either form. Nothing is returned, and a bad
    ''' cast or a failed property read surfaces as an exception to the caller rather than being
    ''' reported per record.
    ''' </summary>
    Public Sub Send_SalesAndBudgetsToSportal(SiteCode As String, SalesInfo As Object, DisableChangesToDataOnServer As Boolean)

        ' SalesInfo can be a list of rostering records or a single rostering record (RosterRecord)

        ' Use OverrideDisableChangesToDataOnServer to force execution when changes to data on the server are disabled


        If DisableChangesToDataOnServer = True And OverrideDisableChangesToDataOnServer = False Then Exit Sub


        Dim SalesInfoList As List(Of RosterRecord)
        Dim NoOfMetrics As Integer
        Dim MetricNo As Integer
        Dim ThisDayMetric As RosterRecord

        Dim SQL As String

        Dim PostOrPUTstr As String

        ' The client is built from GetSportalServer() with the constructor values shown, before
        ' any record is examined.
        Dim SportalAPI As New clsSportalAPI(GetSportalServer(), True, 600000)

        ' Message 82572 starts the template; the later appends extend it in a fixed order.
        PostOrPUTstr = StringResources2.StringTable.GetMessageText(82572)

        '-----------------------------------------------------------------------------------------------------------------------------

        If TypeOf SalesInfo Is List(Of RosterRecord) = False Then

            ' Anything that is not a List(Of RosterRecord) is cast to a single RosterRecord, and
            ' any other type throws InvalidCastException here. A Nothing argument passes the cast
            ' and lands in the list as a Nothing entry, which then fails on the first property
            ' read in the loop.
            SalesInfoList = New List(Of RosterRecord)
            SalesInfoList.Add(DirectCast(SalesInfo, RosterRecord))

        Else

            ' A list argument is used as is, not copied, so records are read in the caller's
            ' order.
            SalesInfoList = DirectCast(SalesInfo, List(Of RosterRecord))

        End If

        ' The ids appended from here on are the same ids that the Else branches below replace with
        ' "". The order of these appends therefore fixes the order of fields in every generated
        ' command.
        PostOrPUTstr = PostOrPUTstr & StringResources2.StringTable.GetMessageText(82606)
        PostOrPUTstr = PostOrPUTstr & StringResources2.StringTable.GetMessageText(79064)
        PostOrPUTstr = PostOrPUTstr & StringResources2.StringTable.GetMessageText(82646)
        PostOrPUTstr = PostOrPUTstr & StringResources2.StringTable.GetMessageText(82698)
        PostOrPUTstr = PostOrPUTstr & StringResources2.StringTable.GetMessageText(82750)
        PostOrPUTstr = PostOrPUTstr & StringResources2.StringTable.GetMessageText(82826)
        PostOrPUTstr = PostOrPUTstr & StringResources2.StringTable.GetMessageText(82902)
        PostOrPUTstr = PostOrPUTstr & StringResources2.StringTable.GetMessageText(82974)
        PostOrPUTstr = PostOrPUTstr & StringResources2.StringTable.GetMessageText(83046)
        PostOrPUTstr = PostOrPUTstr & StringResources2.StringTable.GetMessageText(83138)
        PostOrPUTstr = PostOrPUTstr & StringResources2.StringTable.GetMessageText(83230)
        PostOrPUTstr = PostOrPUTstr & StringResources2.StringTable.GetMessageText(83302)
        PostOrPUTstr = PostOrPUTstr & StringResources2.StringTable.GetMessageText(83366)
        PostOrPUTstr = PostOrPUTstr & StringResources2.StringTable.GetMessageText(83442)
        PostOrPUTstr = PostOrPUTstr & StringResources2.StringTable.GetMessageText(83498)
        PostOrPUTstr = PostOrPUTstr & StringResources2.StringTable.GetMessageText(83566)
        PostOrPUTstr = PostOrPUTstr & StringResources2.StringTable.GetMessageText(83634)

        ' The upper bound is Count minus one. Three records give indexes 0 to 2. An empty list
        ' gives -1, so the loop body never runs, but RunBatchCommands is still called.
        NoOfMetrics = SalesInfoList.Count - 1

        '-----------------------------------------------------------------------------------------------------------------------------

        For MetricNo = 0 To NoOfMetrics


            ThisDayMetric = SalesInfoList.Item(MetricNo)

            ' Each record starts from a fresh copy of the unfilled template, because
            ' String.Replace returns a new string and leaves PostOrPUTstr untouched.
            SQL = PostOrPUTstr

            ' In each pair below, a set field replaces every occurrence of one placeholder with a
            ' computed value. An unset field replaces a different text with "". Each step works on
            ' the output of the previous one, so the order of the pairs matters.
            If ThisDayMetric.PrimarySite.IsSet Then
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(83706), ThisDayMetric.GetPrimarySite().ToString)
            Else
                ' An unset primary site clears text for message 83742, which is not one of the ids
                ' appended above.
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(83742), "")
            End If

            ' For this field and every one after it, the Else branch removes the segment appended
            ' under the same id. An unset field therefore drops out of that record's command
            ' entirely instead of leaving an empty placeholder.
            If ThisDayMetric.SiteCodeSlot.IsSet Then
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(80300), GetRosterSiteCode(ThisDayMetric).ToString)
            Else
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(79064), "")
            End If

            If ThisDayMetric.DepartmentSlot.IsSet Then
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(83810), GetRosterDepartment(ThisDayMetric).ToString)
            Else
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(82646), "")
            End If

            If ThisDayMetric.RosterDateSlot.IsSet Then
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(83838), ThisDayMetric.RosterDate.ToString)
            Else
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(82698), "")
            End If

            If ThisDayMetric.ShiftStart.IsSet Then
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(83866), GetRosterTotal(ThisDayMetric).ToString)
            Else
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(82750), "")
            End If

            If ThisDayMetric.ShiftEnd.IsSet Then
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(83906), ThisDayMetric.GetShiftEnd().ToString)
            Else
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(82826), "")
            End If

            If ThisDayMetric.BreakStart.IsSet Then
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(83946), GetRosterStartTime(ThisDayMetric).ToString)
            Else
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(82902), "")
            End If

            If ThisDayMetric.BreakEnd.IsSet Then
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(83984), GetRosterEndTime(ThisDayMetric).ToString)
            Else
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(82974), "")
            End If

            If ThisDayMetric.Supervisor.IsSet Then
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(84022), GetRosterBreakTime(ThisDayMetric).ToString)
            Else
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(83046), "")
            End If

            If ThisDayMetric.Notes.IsSet Then
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(84070), ThisDayMetric.GetNotes().ToString)
            Else
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(83138), "")
            End If

            If ThisDayMetric.Hours.IsSet Then
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(84118), GetRosterHours(ThisDayMetric).ToString)
            Else
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(83230), "")
            End If

            If ThisDayMetric.Overtime.IsSet Then
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(84156), GetRosterRate(ThisDayMetric).ToString)
            Else
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(83302), "")
            End If

            If ThisDayMetric.Rate.IsSet Then
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(84190), GetRosterPay(ThisDayMetric).ToString)
            Else
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(83366), "")
            End If

            If ThisDayMetric.Location.IsSet Then
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(84230), GetRosterAllowance(ThisDayMetric).ToString)
            Else
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(83442), "")
            End If

            If ThisDayMetric.Status.IsSet Then
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(84260), GetRosterOvertime(ThisDayMetric).ToString)
            Else
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(83498), "")
            End If

            If ThisDayMetric.StartDate.IsSet Then
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(84296), GetRosterNotes(ThisDayMetric).ToString)
            Else
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(83566), "")
            End If

            If ThisDayMetric.EndDate.IsSet Then
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(84332), GetRosterStatus(ThisDayMetric).ToString)
            Else
                SQL = SQL.Replace(StringResources2.StringTable.GetMessageText(83634), "")
            End If

            ' The command is passed through TrimText after all replacements, so it acts on the
            ' fully filled text.
            SQL = TrimText(SQL)

            ' Queuing here rather than sending means every record is converted before any command
            ' runs. A failure partway through the loop leaves earlier commands in
            ' EndPointBatchList without running them.
            EndPointBatchList.Add(SQL)


        Next

        ' RunBatchCommands runs once, after the loop, over whatever EndPointBatchList holds at
        ' this point.
        RunBatchCommands()


    End Sub

End Module
End Namespace
