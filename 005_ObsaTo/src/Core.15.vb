Imports System.Reflection
Imports Newtonsoft.Json

Partial Public Class Core

#Region "Internal Declarations - Connection"

#End Region

#Region "Rosters"


#Region "Functions - Public"

  Public Function ReplaceRoster(ByVal AuditDescription As String, ByVal Client As String, ByVal StartDate As Date, ByRef Replacement As Roster, ByRef RefreshLocalCopy As LocalCopyRefresh, ByRef outError As String) As Boolean

    ' Send the replacement roster to the server, and add unique internal IDs to the batches, shifts and splits
    ' so that the server rosters can be updated with the same values.  Get the server roster back in the 
    ' response.
    ' If only the day, shifts and splits were sent (i.e. no staff details) then this could be used to
    ' update a single roster (such as a leave day) in the weekly rotation, or to update a single day
    ' in today's working roster
    If mbDoNotChangeDataOnServer = True Then Return True

    Dim resResponse As New Result(Of Roster)

    For idxDay = 0 To Replacement.Days.Count - 1
      With Replacement.Days.Item(Replacement.Days.Keys(idxDay))
        ' Reads the shift list's private next-ID counter. Only shifts whose ID is still 0 get a
        ' new ID, so IDs that already exist are kept. For example, with a counter of 5 and two new
        ' shifts, they get 5 and 6, and 7 is stored back.
        Dim lNext_ID = CType(GetType(APIIDList).GetField("mlNextAPI_ID", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).GetValue(.Shifts), Long)
        For idxShift = 0 To .Shifts.Count - 1
          If CType(GetType(APIIDListMember).GetField("mlAPI_ID", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).GetValue(.Shifts(idxShift)), Long) = 0 Then
            Call GetType(APIIDListMember).GetField("mlAPI_ID", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(.Shifts(idxShift), lNext_ID)
            lNext_ID = lNext_ID + 1
          End If
          ' Each shift's splits keep their own counter, so split IDs are unique only within their
          ' shift.
          Dim lNextSplit_Id = CType(GetType(APIIDList).GetField("mlNextAPI_ID", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).GetValue(.Shifts(idxShift).Splits), Long)
          For idxSplit = 0 To .Shifts(idxShift).Splits.Count - 1
            With .Shifts(idxShift)
              If CType(GetType(APIIDListMember).GetField("mlAPI_ID", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).GetValue(.Splits(idxSplit)), Long) = 0 Then
                Call GetType(APIIDListMember).GetField("mlAPI_ID", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(.Splits(idxSplit), lNextSplit_Id)
                lNextSplit_Id = lNextSplit_Id + 1
              End If
            End With
          Next
          ' The advanced counter is written back so that splits added later do not reuse IDs
          ' already sent to the server.
          Call GetType(APIIDList).GetField("mlNextAPI_ID", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(.Shifts(idxShift).Splits, lNextSplit_Id)
        Next
        ' Written back after all shifts of the day are done, for the same reason as the split
        ' counter.
        Call GetType(APIIDList).GetField("mlNextAPI_ID", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(.Shifts, lNext_ID)
      End With
    Next

    ' Serialised only after IDs are assigned, so the server receives the same IDs that now exist
    ' locally.
    Dim sRoster As String = JSONSerialise(Replacement)
    ' Only the date part of StartDate is sent; its time of day is ignored.
    Dim Query As New Query(New String() {"StartDate", Format(StartDate, "yyyy-MM-dd"), "Replace", sRoster})
    If RefreshLocalCopy.DoRefresh = True Then
      Query.Parameters.Add(New QueryParameter("Refresh", "True"))
    End If
    Dim bOK As Boolean = SendAPIQuery(Of Result(Of Roster))(RequestType.PUT, AuditDescription, Client, "Rosters", resResponse, Query, outError)

    ' The refresh outcome is applied only when the send succeeded. ReadItemFailed then decides
    ' whether Replacement is overwritten.
    If bOK AndAlso RefreshLocalCopy.DoRefresh = True Then
      If resResponse.ReadItemFailed = False Then
        If FASTER = True Then
          ' The caller's roster is replaced by a copy of the server's version, so it does not
          ' share objects with the response.
          Replacement = APIClone(Of Roster)(resResponse.ReadItem)
        Else
          Replacement = JSONDeserialise(Of Roster)(JSONSerialise(resResponse.ReadItem))
        End If
      End If
      RefreshLocalCopy.RefreshFailed = resResponse.ReadItemFailed
      RefreshLocalCopy.FailReason = resResponse.ReadItemFailReason
    End If

    Return bOK

  End Function

  Public Function DeleteRoster(ByVal AuditDescription As String, ByVal Client As String, ByVal StartDate As Date, ByRef outError As String) As Boolean

    ' Delete a roster.  Could be a roster from today's working roster (not done yet) or 
    ' a weekly template (for a leave day)
    If mbDoNotChangeDataOnServer = True Then Return True

    Dim resResponse As New Result(Of Roster)

    Dim bOK As Boolean = SendAPIQuery(Of Result(Of Roster))(RequestType.DELETE, AuditDescription, Client, "Rosters", resResponse, New Query(New String() {"StartDate", Format(StartDate, "yyyy-MM-dd")}), outError)

    Return bOK

  End Function

#End Region

#End Region


#Region "Rotations"

#Region "Functions - Public"

  Public Function GetRotations(ByVal Client As String, ByRef outResult As RosterList, ByRef outError As String) As Boolean
    Return SendAPIQuery(Of RosterList)(RequestType.GET, "", Client, "Rotations", outResult, New Query, outError)
  End Function
  Public Function GetRotations(ByVal Client As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal WeekNo As Integer, ByRef outOrigRotation As Roster, ByRef outRotationToChange As Roster, ByRef outError As String) As Boolean
    If FASTER = True Then
      ' This overload fills both outputs from one response. Each then gets its own date remapping
      ' and day filling.
      Dim bOK As Boolean = SendAPIQuery(Of Roster)(RequestType.GET, "", Client, "Rotations", outOrigRotation, outRotationToChange, New Query(New String() {"Week", CStr(WeekNo)}), outError)
      outOrigRotation = UpdateDatesForTemplateOrRotationAfterMongoRead(outOrigRotation, StartDate, EndDate)
      CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outOrigRotation)
      If bOK Then
        outRotationToChange = UpdateDatesForTemplateOrRotationAfterMongoRead(outRotationToChange, StartDate, EndDate)
        CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outRotationToChange)
      End If
      Return bOK
    Else
      Dim bOK As Boolean = SendAPIQuery(Of Roster)(RequestType.GET, "", Client, "Rotations", outOrigRotation, New Query(New String() {"Week", CStr(WeekNo)}), outError)
      outOrigRotation = UpdateDatesForTemplateOrRotationAfterMongoRead(outOrigRotation, StartDate, EndDate)
      CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outOrigRotation)
      If bOK Then
        ' The copy is taken after the original has been remapped, so both start out with the same
        ' dates but are separate objects.
        outRotationToChange = JSONDeserialise(Of Roster)(JSONSerialise(outOrigRotation))
      End If
      Return bOK
    End If
  End Function

  Public Function UpdateRotation(ByVal AuditDescription As String, ByVal Client As String, ByVal WeekNo As Integer, ByRef OrigRotation As Roster, ByRef UpdatedRotation As Roster, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean

    ' Rotation and template date is either 2000-01-01 to 2000-01-07 (at the moment we always read 1 week at a time, so
    ' the start and end date is the same) or it is 1970-01-01 to 1970-01-07 for public holiday roster.
    ' Return the original rotation (as it exists on the server) and the updated rotation (as it now exists
    ' on the server, including all server-added fields (INs and OUTs for example))

    If mbDoNotChangeDataOnServer = True Then Return True

    Dim tOrig As Roster
    If OrigRotation Is Nothing Then
      tOrig = New Roster
    Else
      tOrig = UpdateDatesForTemplateOrRotationBeforeMongoWrite(OrigRotation)
    End If
    ' After remapping, the original's start and end are both forced to 2000-01-01, whatever
    ' OrigRotation held.
    Call GetType(Roster).GetField("mtStartDate", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(tOrig, New DateTime(2000, 1, 1))
    Call GetType(Roster).GetField("mtEndDate", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(tOrig, New DateTime(2000, 1, 1))

    Dim tUpd As Roster = UpdateDatesForTemplateOrRotationBeforeMongoWrite(UpdatedRotation)

    Dim resUpdate As New Result(Of Roster)

    Dim sDiff As String = GetJSONDiff(Of Roster)(tOrig, tUpd)

    ' An empty diff means nothing changed, so no PUT is sent. On this path outWarnings is not
    ' assigned.
    If sDiff.Replace(" ", "") = "{}" Then
      ' If there are no changes then just read the rotations again
      If RefreshLocalCopies.DoRefresh = True Then
        ' A refresh is done by re-reading the week with the updated rotation's own start and end dates.
        Return GetRotations(Client, UpdatedRotation.StartDate, UpdatedRotation.EndDate, WeekNo, OrigRotation, UpdatedRotation, outError)
      Else
        Return True
      End If
    End If

    Dim Query As New Query(New String() {"Week", CStr(WeekNo), "Update", sDiff})
    If RefreshLocalCopies.DoRefresh = True Then
      Query.Parameters.Add(New QueryParameter("Refresh", "True"))
    End If
    Dim bOK As Boolean = SendAPIQuery(Of Result(Of Roster))(RequestType.PUT, AuditDescription, Client, "Rotations", resUpdate, Query, outError)
    ' Replaced with a new list as soon as a request has been sent, even if it failed.
    outWarnings = New List(Of String)
    For idxWarning = 0 To resUpdate.Warnings.Count - 1
      outWarnings.Add(resUpdate.Warnings(idxWarning))
    Next

    ' Unlike ReplaceRoster, a failed send leaves both rotations and the refresh status as they
    ' were.
    If bOK = True Then
      If RefreshLocalCopies.DoRefresh = True Then
        If resUpdate.ReadItemFailed = False Then
          If FASTER = True Then
            OrigRotation = UpdateDatesForTemplateOrRotationAfterMongoRead(resUpdate.ReadItem, UpdatedRotation.StartDate, UpdatedRotation.EndDate)
            CreateMissingDaysAndNullDepartmentInfo(UpdatedRotation.StartDate, UpdatedRotation.EndDate, OrigRotation)
            ' Built from the same ReadItem as OrigRotation, but the remap clones it, so the two
            ' rotations stay independent.
            UpdatedRotation = UpdateDatesForTemplateOrRotationAfterMongoRead(resUpdate.ReadItem, UpdatedRotation.StartDate, UpdatedRotation.EndDate)
            CreateMissingDaysAndNullDepartmentInfo(UpdatedRotation.StartDate, UpdatedRotation.EndDate, UpdatedRotation)
          Else
            OrigRotation = UpdateDatesForTemplateOrRotationAfterMongoRead(JSONDeserialise(Of Roster)(JSONSerialise(resUpdate.ReadItem)), UpdatedRotation.StartDate, UpdatedRotation.EndDate)
            CreateMissingDaysAndNullDepartmentInfo(UpdatedRotation.StartDate, UpdatedRotation.EndDate, OrigRotation)
            UpdatedRotation = UpdateDatesForTemplateOrRotationAfterMongoRead(JSONDeserialise(Of Roster)(JSONSerialise(resUpdate.ReadItem)), UpdatedRotation.StartDate, UpdatedRotation.EndDate)
            CreateMissingDaysAndNullDepartmentInfo(UpdatedRotation.StartDate, UpdatedRotation.EndDate, UpdatedRotation)
          End If
        End If
        RefreshLocalCopies.RefreshFailed = resUpdate.ReadItemFailed
        RefreshLocalCopies.FailReason = resUpdate.ReadItemFailReason
      End If
    End If

    Return bOK

  End Function

#End Region

#Region "Functions - Private"

  ''' <summary>
  ''' Moves the roster into the first week on or after 0001-01-01 that starts on the same weekday,
  ''' keeping each day's offset from the start. Returns a copy and leaves the argument unchanged.
  ''' </summary>
  Private Function UpdateDatesForTemplateOrRotationBeforeMongoWrite(ByVal UpdatedRoster As Roster) As Roster

    ' Changes the start and end date for template rosters for sending to the server. During this function the
    ' roster is always 7 days in length, with day 1 being Sunday, 2 being Monday etc
    Dim tUpd As Roster
    If FASTER = True Then
      tUpd = APIClone(Of Roster)(UpdatedRoster)
    Else
      tUpd = JSONDeserialise(Of Roster)(JSONSerialise(UpdatedRoster))
    End If

    Dim dOrigTemplateStart As Date = UpdatedRoster.StartDate.Date
    Dim iTemplateStart As DayOfWeek = dOrigTemplateStart.DayOfWeek
    ' Determine the equivalent days in the first week from 0001-Jan-1
    Dim dDate As Date = #1/1/0001#
    Do While dDate.DayOfWeek <> iTemplateStart
      dDate = dDate.AddDays(1)
    Loop

    Dim iMaxDay As Integer = 0
    For idxDate = 0 To UpdatedRoster.Days.Items.Count - 1
      ' Offset of this day from the roster start. iMaxDay ends as the largest offset and sets the
      ' new end date.
      Dim iDay As Integer = CInt((UpdatedRoster.Days.Items.Keys(idxDate).Date - UpdatedRoster.StartDate.Date).TotalDays)
      If iDay > iMaxDay Then iMaxDay = iDay
      If FASTER = True Then
        ' The clone still holds its days under the original dates. Those keys lie after dDate plus
        ' iMaxDay, so the removal loop below drops them.
        tUpd.Days.Item(dDate.AddDays(iDay)) = APIClone(Of Roster.Day)(UpdatedRoster.Days.Item(dOrigTemplateStart.AddDays(iDay)))
      Else
        tUpd.Days.Item(dDate.AddDays(iDay)) = JSONDeserialise(Of Roster.Day)(JSONSerialise(UpdatedRoster.Days.Item(dOrigTemplateStart.AddDays(iDay))))
      End If

      With tUpd.Days.Item(dDate.AddDays(iDay))
        For idxShift = 0 To .Shifts.Count - 1
          For idxSplit = 0 To .Shifts(idxShift).Splits.Count - 1
            With .Shifts(idxShift).Splits(idxSplit)
              ' Move the start and end times so that the day falls in that first week
              Dim iStartDayDiff As Integer = CInt((.StartTime.Date - dOrigTemplateStart.AddDays(iDay).Date).TotalDays)
              Dim dSplitStart As Date = dDate.AddDays(iDay + iStartDayDiff)

              Dim iEndDayDiff As Integer = CInt((.EndTime.Date - dOrigTemplateStart.AddDays(iDay).Date).TotalDays)
              Dim dSplitEnd As Date = dDate.AddDays(iDay + iEndDayDiff)

              .StartTime = New Date(dSplitStart.Year, dSplitStart.Month, dSplitStart.Day, .StartTime.Hour, .StartTime.Minute, .StartTime.Second)
              .EndTime = New Date(dSplitEnd.Year, dSplitEnd.Month, dSplitEnd.Day, .EndTime.Hour, .EndTime.Minute, .EndTime.Second)
            End With
          Next
        Next
      End With
    Next

    ' Delete any days we don't need (outside the first day to the last template day)
    For idxDay = tUpd.Days.Count - 1 To 0 Step -1
      Dim d As Date = tUpd.Days.Items.Keys(idxDay).Date
      If CBool(d < dDate) OrElse CBool(d > dDate.AddDays(iMaxDay)) Then
        tUpd.Days.Items.Remove(d)
      End If
    Next
    ' The start and end are set through private fields.
    Call GetType(Roster).GetField("mtStartDate", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(tUpd, dDate)
    Call GetType(Roster).GetField("mtEndDate", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(tUpd, dDate.AddDays(iMaxDay))

    Return tUpd

  End Function
  ''' <summary>
  ''' Maps a server week onto the week starting at NewStartDate, placing each day on the matching
  ''' weekday. Returns a copy.
  ''' </summary>
  Private Function UpdateDatesForTemplateOrRotationAfterMongoRead(ByVal MongoRoster As Roster, ByVal NewStartDate As Date, ByVal NewEndDate As Date) As Roster

    ' When reading from the server a template will always be 2000-Jan-1 to 2000-Jan-7. This 
    ' function changes the start and end dates to match the appropriate date range for this template.
    ' The date range for this function always starts at 00:00 on the first day (and the end date is the first day
    ' of the last week - i.e. the date range for a template is max 7 days).
    NewStartDate = NewStartDate.Date
    NewEndDate = NewEndDate.Date

    Dim iNewStartDayOfWeek As DayOfWeek = NewStartDate.DayOfWeek
    Dim dMongoStart As Date = MongoRoster.StartDate
    ' Number of days (0 to 6) from the server start to its first day with the same weekday as
    ' NewStartDate. 2000-01-01 is a Saturday, so for a Monday NewStartDate this is 2.
    Dim iAddDayFromMongoToNew As Integer = 0

    Do Until dMongoStart.AddDays(iAddDayFromMongoToNew).DayOfWeek = iNewStartDayOfWeek
      iAddDayFromMongoToNew = iAddDayFromMongoToNew + 1
    Loop

    Dim tMongo As Roster
    If FASTER = True Then
      tMongo = APIClone(Of Roster)(MongoRoster)
    Else
      tMongo = JSONDeserialise(Of Roster)(JSONSerialise(MongoRoster))
    End If

    ' Change the start and end date to be the new roster start and end date
    Call GetType(Roster).GetField("mtStartDate", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(tMongo, NewStartDate)
    Call GetType(Roster).GetField("mtEndDate", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(tMongo, NewEndDate)
    For idxDate = 0 To MongoRoster.Days.Items.Count - 1
      Dim iDiff As Integer = CInt((CType(MongoRoster.Days.Items.Keys(idxDate), Date) - dMongoStart).TotalDays)
      ' With an offset of 2, server day 0 (a Saturday) gives -2, which wraps to 5, so it lands on
      ' NewStartDate plus 5, also a Saturday. Only one wrap is applied, so day offsets are
      ' expected to be within 0 to 6.
      Dim iWeekDiff As Integer = iDiff - iAddDayFromMongoToNew
      If iWeekDiff < 0 Then iWeekDiff = iWeekDiff + 7
      If FASTER = True Then
        tMongo.Days.Item(NewStartDate.AddDays(iWeekDiff)) = APIClone(Of Roster.Day)(MongoRoster.Days.Item(dMongoStart.AddDays(iDiff)))
      Else
        tMongo.Days.Item(NewStartDate.AddDays(iWeekDiff)) = JSONDeserialise(Of Roster.Day)(JSONSerialise(MongoRoster.Days.Item(dMongoStart.AddDays(iDiff))))
      End If
      With tMongo.Days.Item(NewStartDate.AddDays(iWeekDiff))
        For idxShift = 0 To .Shifts.Count - 1
          For idxSplit = 0 To .Shifts(idxShift).Splits.Count - 1
            With .Shifts(idxShift).Splits(idxSplit)
              ' Same per-split day offsets as in the write direction, so splits that cross
              ' midnight keep their extra day.
              Dim iStartDayDiff As Integer = CInt((.StartTime.Date - dMongoStart.AddDays(iDiff).Date).TotalDays)
              Dim dSplitStart As Date = NewStartDate.AddDays(iWeekDiff + iStartDayDiff)

              Dim iEndDayDiff As Integer = CInt((.EndTime.Date - dMongoStart.AddDays(iDiff).Date).TotalDays)
              Dim dSplitEnd As Date = NewStartDate.AddDays(iWeekDiff + iEndDayDiff)
              .StartTime = New Date(dSplitStart.Year, dSplitStart.Month, dSplitStart.Day, .StartTime.Hour, .StartTime.Minute, .StartTime.Second)
              .EndTime = New Date(dSplitEnd.Year, dSplitEnd.Month, dSplitEnd.Day, .EndTime.Hour, .EndTime.Minute, .EndTime.Second)
            End With
          Next
        Next
      End With
    Next

    ' Remove all days that might be outside of the new start and end dates
    For idxDay = tMongo.Days.Count - 1 To 0 Step -1
      Dim d As Date = tMongo.Days.Items.Keys(idxDay).Date
      If CBool(d < NewStartDate) OrElse CBool(d > NewEndDate) Then
        tMongo.Days.Items.Remove(d)
      End If
    Next

    Return tMongo

  End Function

#End Region

#End Region

#Region "Sales"

#Region "Functions - Public"

  Public Function GetSales(ByVal Client As String, ByVal FromDate As Date, ByVal ToDate As Date, ByRef outSales As SalesList, ByRef outError As String) As Boolean
    Return SendAPIQuery(Of SalesList)(RequestType.GET, "", Client, "Sales", outSales, New Query(New String() {"StartDate", Format(FromDate, "yyyy-MM-dd"), "EndDate", Format(ToDate, "yyyy-MM-dd")}), outError)
  End Function

#End Region

#End Region

#Region "SMS Received"

#Region "Functions - Public"

  Public Function GetSMSReceived(ByVal Client As String, ByVal StartDate As Date, ByVal EndDate As Date, ByRef outSMSReceived As SMSReceivedList, ByRef outError As String) As Boolean
    Return SendAPIQuery(Of SMSReceivedList)(RequestType.GET, "", Client, "SMSReceived", outSMSReceived, New Query(New String() {"StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd")}), outError)
  End Function

  Public Function UpdateNewSMSReceived(ByVal AuditDescription As String, ByVal Client As String, ByVal NewSMSReceived As SMSReceivedList, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean

    ' Update the set of SMSReceived IDs given that have not yet been set as 'Received'.  (All IDs
    ' with a 'NotificationReceived' value of less than the value saved at 'Base' are assumed to 
    ' have already been notifed as received.  See function 'ClearAllSMSReceived')

    If mbDoNotChangeDataOnServer = True Then Return True

    Dim sSMSReceived As String = JSONSerialise(NewSMSReceived)
    ' A list that serialises to "{}" sends nothing and returns True, leaving outWarnings
    ' unassigned.
    If sSMSReceived.Replace(" ", "") = "{}" Then Return True

    Dim Query As New Query(New String() {"UpdateNew", sSMSReceived})
    Dim resUpdate As New Result(Of SMSReceivedList)
    Dim bOK As Boolean = SendAPIQuery(Of Result(Of SMSReceivedList))(RequestType.PUT, AuditDescription, Client, "SMSReceived", resUpdate, Query, outError)
    outWarnings = New List(Of String)
    For idxWarning = 0 To resUpdate.Warnings.Count - 1
      outWarnings.Add(resUpdate.Warnings(idxWarning))
    Next

    Return bOK

  End Function

  Public Function ClearAllSMSReceived(ByVal AuditDescription As String, ByVal Client As String, ByRef outError As String) As Boolean

    ' Clears all SMSReceived IDs by copying the value in 'LastReceived' to 'Base' and then clearing all the values
    ' in the individual array.  Note that the update behind the scenes only sets the 'LastReceived' value if it
    ' is greater than the existing one, but in this case it doesn't matter whether it is greater as it will all
    ' be reset in the database record.

    If mbDoNotChangeDataOnServer = True Then Return True

    ' No audit description is sent, and no response body is kept.
    Dim bOK As Boolean = SendAPIQuery(Of String)(RequestType.DELETE, "", Client, "SMSReceived", "", New Query, outError)

    Return bOK
  End Function

#End Region

#End Region

#Region "Staff with Notes"

#Region "Functions - Public"

  Public Function GetStaffItemWithNotes(ByVal Client As String, ByVal StaffId As Long, ByRef outOrigStaff As StaffListItem, ByRef outStaffToChange As StaffListItem, ByVal GetDetail As Boolean, ByRef outOrigDetail As StaffDetailListItem, ByRef outDetailToChange As StaffDetailListItem, ByVal GetHRDetail As Boolean, ByRef outOrigHRDetail As HRStaffListItem, ByRef outHRDetailToChange As HRStaffListItem, ByRef outOrigNotes As String, ByRef outNotesToChange As String, ByRef outError As String) As Boolean

    Dim oCurrent As StaffWithNotes = Nothing
    Dim Query As New Query(New String() {"Id", CStr(StaffId)})
    If GetDetail = True Then
      Query.Parameters.Add(New QueryParameter("StaffDetail", CStr(True)))
    End If
    If GetHRDetail = True Then
      Query.Parameters.Add(New QueryParameter("HRDetail", CStr(True)))
    End If

    ' When a flag is False, the matching pair of outputs is left as the caller passed it.
    If FASTER = True Then
      Dim oUpdated As StaffWithNotes = Nothing
      ' On failure, none of the outputs is assigned.
      Dim bOK As Boolean = SendAPIQuery(Of StaffWithNotes)(RequestType.GET, "", Client, "Staff", oCurrent, oUpdated, Query, outError)
      If bOK = True Then
        outOrigStaff = oCurrent.Staff
        outStaffToChange = oUpdated.Staff

        If GetDetail = True Then
          outOrigDetail = oCurrent.Detail
          outDetailToChange = oUpdated.Detail
        End If

        If GetHRDetail = True Then
          outOrigHRDetail = oCurrent.HRDetail
          outHRDetailToChange = oUpdated.HRDetail
        End If

        outOrigNotes = oCurrent.Notes
        outNotesToChange = oUpdated.Notes
      End If
      Return bOK
    Else
      Dim bOK As Boolean = SendAPIQuery(Of StaffWithNotes)(RequestType.GET, "", Client, "Staff", oCurrent, Query, outError)
      If bOK = True Then
        outOrigStaff = oCurrent.Staff
        ' The copy intended for editing is a JSON round trip, so changing it does not affect the
        ' original.
        outStaffToChange = JSONDeserialise(Of StaffListItem)(JSONSerialise(outOrigStaff))

        If GetDetail = True Then
          outOrigDetail = oCurrent.Detail
          outDetailToChange = JSONDeserialise(Of StaffDetailListItem)(JSONSerialise(outOrigDetail))
        End If

        If GetHRDetail = True Then
          outOrigHRDetail = oCurrent.HRDetail
          outHRDetailToChange = JSONDeserialise(Of HRStaffListItem)(JSONSerialise(outOrigHRDetail))
        End If

        outOrigNotes = oCurrent.Notes
        ' Both notes outputs hold the same string. This is fine because strings cannot be changed
        ' in place.
        outNotesToChange = oCurrent.Notes
      End If
      Return bOK
    End If

  End Function

#End Region

#End Region

End Class
