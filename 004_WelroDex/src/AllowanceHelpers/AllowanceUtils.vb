' Converts optional-allowance definitions, and the values entered for them, between the library's
' OptAllowance types and the program's clOptAllowance records. It also decides which allowances
' apply on a day, to a staff member's pay group, or at clock-in or clock-out. An allowance counts
' as active when Enabled is set and the check day falls between EffFrom and EffTo, comparing whole
' days; a missing date means Now. Entered values are lists of Input pairs (OptId, Val):
' ValidateInputs checks each one with ValidateInputValue and then stores it through SetInputValue.
' AddOrReplaceInput, MergeGroupedInputs and SetInputValue treat allowances that share a non-empty
' Grouping as exclusive, removing the group's existing inputs before adding the new one. Id
' lookups go through FindById, FindInDictionary or FindInListById depending on the container, and
' each returns Nothing when nothing matches.
Imports ObsaTo
Imports ObsaTo.Core
Namespace AllowanceHelpers
Module AllowanceUtils
    ''' <summary>
    ''' An on/off value left blank, and what it is stored as: off.
    ''' </summary>
    Private Const ONOFF_BLANK As String = ""
    ''' <summary>
    ''' ValidateInputs writes this value in place of a blank On_Off entry, so the entry passes
    ''' SetInputValue's non-empty numeric check and is kept as off.
    ''' </summary>
    Private Const ONOFF_BLANK_SET As String = "0"

    ''' <summary>
    ''' Builds a new record-side Input for each library Input, copying only OptId and Val. A Nothing
    ''' list gives an empty list rather than Nothing, so callers can loop over the result without
    ''' checking it.
    ''' </summary>
    Public Function CloneLibraryInputsToRecords(inputs As List(Of OptAllowance.Input)) As List(Of WelroDex.clOptAllowance.Input)
        Dim rtn As List(Of WelroDex.clOptAllowance.Input) = New List(Of WelroDex.clOptAllowance.Input)
        If inputs Is Nothing Then
            Return rtn
        Else
            For i = 0 To inputs.Count - 1
                Dim inn As WelroDex.clOptAllowance.Input = New WelroDex.clOptAllowance.Input
                inn.OptId = inputs(i).OptId
                inn.Val = inputs(i).Val
                rtn.Add(inn)
            Next
            Return rtn
        End If
    End Function
    ''' <summary>
    ''' Converts each allowance with ToRecord, keeping the order. Unlike the Input converters, this
    ''' one does not check for Nothing, so allowances must be supplied.
    ''' </summary>
    Public Function ToRecordList(allowances As APIIDList(Of OptAllowance)) As List(Of WelroDex.clOptAllowance)
        Dim rtn As List(Of WelroDex.clOptAllowance) = New List(Of WelroDex.clOptAllowance)
        For i = 0 To allowances.Count - 1
            Dim cl As WelroDex.clOptAllowance = ToRecord(allowances(i))
            rtn.Add(cl)
        Next
        Return rtn
    End Function
    ''' <summary>
    ''' Mirror of CloneLibraryInputsToRecords, going the other way: it creates new library Inputs
    ''' carrying OptId and Val, and a Nothing list gives an empty list.
    ''' </summary>
    Public Function ToLibraryInputs(inputs As List(Of WelroDex.clOptAllowance.Input)) As List(Of OptAllowance.Input)
        Dim rtn As List(Of OptAllowance.Input) = New List(Of OptAllowance.Input)
        If inputs Is Nothing Then
            Return rtn
        Else
            For i = 0 To inputs.Count - 1
                Dim inn As OptAllowance.Input = New OptAllowance.Input
                inn.OptId = inputs(i).OptId
                inn.Val = inputs(i).Val
                rtn.Add(inn)
            Next
            Return rtn
        End If
    End Function
    ''' <summary>
    ''' Copies each definition property across by name. A property added to either side must also be
    ''' added here, in ToLibraryAllowance and in ToRecordsFromDictionary, or it will be lost on a
    ''' round trip.
    ''' </summary>
    Public Function ToRecord(allowance As OptAllowance) As WelroDex.clOptAllowance
        Dim cl As WelroDex.clOptAllowance = New WelroDex.clOptAllowance
        With cl
            .API_ID = allowance.API_ID
            .DefVal = allowance.DefVal
            .EffFrom = allowance.EffFrom
            .EffTo = allowance.EffTo
            .Enabled = allowance.Enabled
            .Grouping = allowance.Grouping
            .InputReqd = allowance.InputReqd
            .MaxV = allowance.MaxV
            .MinV = allowance.MinV
            .Ptype = allowance.Ptype
            .Role = allowance.Role
            .Show = allowance.Show
            .UserTxt = allowance.UserTxt
        End With
        Return cl
    End Function
    ''' <summary>
    ''' Returns the names of pay-group roles flagged IsOptAllowance whose ApplicGroups list contains
    ''' payGroupName. A role with no ApplicGroups, or an empty list, is compared against a fresh
    ''' empty list and so never applies.
    ''' </summary>
    Private Function GetApplicableOptAllowanceRoles(payGroupName As String, payGroup As WelroDex.clGroups.clPayGroup) As List(Of String)
        Dim apps As List(Of String) = New List(Of String)
        For i = 0 To payGroup.Roles.Count - 1
            If payGroup.Roles(i).IsOptAllowance Then
                Dim appl As List(Of String) = New List(Of String)
                If payGroup.Roles(i).ApplicGroups IsNot Nothing AndAlso payGroup.Roles(i).ApplicGroups.Count > 0 Then appl = payGroup.Roles(i).ApplicGroups
                If appl.Contains(payGroupName) Then apps.Add(payGroup.Roles(i).Name)
            End If
        Next
        Return apps
    End Function
    ''' <summary>
    ''' Keeps enabled records shown at clock-in and does not look at EffFrom or EffTo, so a record
    ''' outside its date range still passes.
    ''' </summary>
    Public Function FilterClockInRecords(records As List(Of WelroDex.clOptAllowance)) As List(Of WelroDex.clOptAllowance)
        Dim rtn As List(Of WelroDex.clOptAllowance) = New List(Of WelroDex.clOptAllowance)
        For i = 0 To records.Count - 1
            If records(i).Enabled AndAlso records(i).Show = WelroDex.clOptAllowance.AllowanceVisibility.On_Clock_In Then rtn.Add(records(i))
        Next
        Return rtn
    End Function
    ''' <summary>
    ''' Same as FilterClockInRecords but for clock-out visibility; effective dates are ignored here
    ''' too.
    ''' </summary>
    Public Function FilterClockOutRecords(records As List(Of WelroDex.clOptAllowance)) As List(Of WelroDex.clOptAllowance)
        Dim rtn As List(Of WelroDex.clOptAllowance) = New List(Of WelroDex.clOptAllowance)
        For i = 0 To records.Count - 1
            If records(i).Enabled AndAlso records(i).Show = WelroDex.clOptAllowance.AllowanceVisibility.On_Clock_Out Then rtn.Add(records(i))
        Next
        Return rtn
    End Function
    ''' <summary>
    ''' By default compares calendar days only, with both ends included. For example, a value at
    ''' 17:30 and a toDate at 09:00 on the same day is in range, but with includeTime set it is out,
    ''' because 17:30 is later than 09:00.
    ''' </summary>
    Public Function IsDateInRange(value As Date, fromDate As Date, toDate As Date, Optional includeTime As Boolean = False) As Boolean
        If Not includeTime Then
            Dim valueDay As Date = value.Date
            Dim fromDay As Date = fromDate.Date
            Dim toDay As Date = toDate.Date
            Return valueDay >= fromDay AndAlso valueDay <= toDay
        Else
            Return value >= fromDate AndAlso value <= toDate
        End If
    End Function
    ''' <summary>
    ''' Returns True on the first record that is enabled and in range on the check day, so an empty
    ''' list gives False.
    ''' </summary>
    Public Function HasActiveRecord(records As List(Of WelroDex.clOptAllowance), Optional atDate As Date? = Nothing) As Boolean
        ' A missing atDate falls back to the current moment, and IsDateInRange then reduces it to
        ' today's date.
        Dim checkDate As Date? = If(Not atDate.HasValue, Now(), atDate)
        Dim onDate As Date = checkDate.Value
        For Each item In records
            If item.Enabled AndAlso IsDateInRange(onDate, item.EffFrom, item.EffTo) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Library-side twin of HasActiveRecord, with the same enabled and date tests.
    ''' </summary>
    Public Function HasActiveLibraryAllowance(allowances As List(Of OptAllowance), Optional atDate As Date? = Nothing) As Boolean
        Dim checkDate As Date? = If(Not atDate.HasValue, Now(), atDate)
        Dim onDate As Date = checkDate.Value
        For Each item In allowances
            If item.Enabled AndAlso IsDateInRange(onDate, item.EffFrom, item.EffTo) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns Nothing, not an empty list, when no allowance is active. Callers must test for
    ''' Nothing, as GetStaffRoleAllowances does. The HasActiveLibraryAllowance call first scans the
    ''' list once; the loop below then repeats the same test to collect the matches.
    ''' </summary>
    Public Function GetActiveAllowances(ByRef allowances As List(Of OptAllowance), Optional atDate As Date? = Nothing) As List(Of OptAllowance)
        If Not HasActiveLibraryAllowance(allowances, atDate) Then Return Nothing
        Dim checkDate As Date? = If(Not atDate.HasValue, Now(), atDate)
        Dim onDate As Date = checkDate.Value
        Dim rtn As List(Of OptAllowance) = New List(Of OptAllowance)
        For i = 0 To allowances.Count - 1
            Dim allowance As OptAllowance = allowances(i)
            If allowance.Enabled AndAlso IsDateInRange(onDate, allowance.EffFrom, allowance.EffTo) Then rtn.Add(allowance)
        Next
        Return rtn
    End Function
    ''' <summary>
    ''' Narrows the active allowances to those whose Role appears among the pay group's
    ''' optional-allowance roles that list the staff member's pay group. An unknown staffId, a
    ''' Nothing allowances list or no active allowance each give an empty list.
    ''' </summary>
    Public Function GetStaffRoleAllowances(ByRef allowances As List(Of OptAllowance), staffId As String, staff As WelroDex.clStaff, Optional atDate As Date? = Nothing) As List(Of OptAllowance)
        Dim rtn As List(Of OptAllowance) = New List(Of OptAllowance)
        ' The pay group is taken at the current moment, while atDate only governs the
        ' EffFrom/EffTo test in GetActiveAllowances.
        Dim payGroup As WelroDex.clGroups.clPayGroup = WelroDex._comodFiles.Groups.GetPayGroupAt(Now)
        ' A negative index means the staff member was not found, and the method stops with the
        ' empty result before touching staff(idx).
        Dim idx As Integer = staff.IndexOf(staffId, True)
        If idx < 0 Then Return rtn
        Dim payGroupName As String = staff(idx).PayGroup
        Dim activeList As List(Of OptAllowance) = Nothing
        If allowances IsNot Nothing Then activeList = GetActiveAllowances(allowances, atDate)
        Dim roleNames As List(Of String) = GetApplicableOptAllowanceRoles(payGroupName, payGroup)
        If activeList IsNot Nothing Then
            For Each item In activeList
                Dim roleName As String = item.Role
                If roleNames.Contains(roleName) Then rtn.Add(item)
            Next
        End If
        Return rtn
    End Function
    Public Function GetActiveRecords(ByRef records As List(Of WelroDex.clOptAllowance), Optional atDate As Date? = Nothing) As List(Of WelroDex.clOptAllowance)
        If Not HasActiveRecord(records, atDate) Then Return Nothing
        Dim checkDate As Date? = If(Not atDate.HasValue, Now(), atDate)
        Dim onDate As Date = checkDate.Value
        Dim rtn As List(Of WelroDex.clOptAllowance) = New List(Of WelroDex.clOptAllowance)
        For i = 0 To records.Count - 1
            Dim record As WelroDex.clOptAllowance = records(i)
            If record.Enabled AndAlso IsDateInRange(onDate, record.EffFrom, record.EffTo) Then rtn.Add(record)
        Next
        Return rtn
    End Function
    Public Function GetStaffRoleRecords(ByRef records As List(Of WelroDex.clOptAllowance), staffId As String, staff As WelroDex.clStaff, Optional atDate As Date? = Nothing) As List(Of WelroDex.clOptAllowance)
        Dim rtn As List(Of WelroDex.clOptAllowance) = New List(Of WelroDex.clOptAllowance)
        Dim payGroup As WelroDex.clGroups.clPayGroup = WelroDex._comodFiles.Groups.GetPayGroupAt(Now)
        Dim idx As Integer = staff.IndexOf(staffId, True)
        If idx < 0 Then Return rtn
        Dim payGroupName As String = staff(idx).PayGroup
        ' Unlike GetStaffRoleAllowances, records is passed straight to GetActiveRecords without a
        ' Nothing check, so a Nothing list throws inside HasActiveRecord.
        Dim activeList As List(Of WelroDex.clOptAllowance) = GetActiveRecords(records, atDate)
        Dim roleNames As List(Of String) = GetApplicableOptAllowanceRoles(payGroupName, payGroup)
        If activeList IsNot Nothing Then
            For Each item In activeList
                Dim roleName As String = item.Role
                If roleNames.Contains(roleName) Then rtn.Add(item)
            Next
        End If
        Return rtn
    End Function
    ''' <summary>
    ''' Answers True as soon as one enabled, in-range allowance is shown at a requested moment.
    ''' Passing both flags as True matches either clock-in or clock-out visibility, and passing both
    ''' as False always gives False.
    ''' </summary>
    Public Function HasVisibleLibraryAllowance(allowances As List(Of OptAllowance), clockIn As Boolean, clockOut As Boolean, Optional atDate As Date? = Nothing) As Boolean
        Dim onDate As Date = If(Not atDate.HasValue, Now(), atDate).Value
        For j = 0 To allowances.Count - 1
            Dim opt = allowances(j)
            If opt.Enabled = False Then Continue For
            If Not IsDateInRange(onDate, opt.EffFrom, opt.EffTo) Then Continue For
            If clockIn AndAlso opt.Show = AllowanceVisibility.On_Clock_In Then Return True
            If clockOut AndAlso opt.Show = AllowanceVisibility.On_Clock_Out Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Record-side twin of HasVisibleLibraryAllowance, with the same flag handling and the same
    ''' date test.
    ''' </summary>
    Public Function HasVisibleRecordAllowance(records As List(Of WelroDex.clOptAllowance), clockIn As Boolean, clockOut As Boolean, Optional atDate As Date? = Nothing) As Boolean
        Dim onDate As Date = If(Not atDate.HasValue, Now(), atDate).Value
        For j = 0 To records.Count - 1
            Dim opt = records(j)
            If opt.Enabled = False Then Continue For
            If Not IsDateInRange(onDate, opt.EffFrom, opt.EffTo) Then Continue For
            If clockIn AndAlso opt.Show = WelroDex.clOptAllowance.AllowanceVisibility.On_Clock_In Then Return True
            If clockOut AndAlso opt.Show = WelroDex.clOptAllowance.AllowanceVisibility.On_Clock_Out Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Joins the UserTxt of each input's allowance with ", ", in input order. Inputs whose OptId
    ''' has no matching allowance are skipped without adding a separator, so ids 5, 9, 7 with 9
    ''' unknown yield the texts for 5 and 7 only. A Nothing input list gives an empty string.
    ''' </summary>
    Public Function BuildAllowanceText(inputs As List(Of OptAllowance.Input), allowances As APIIDList(Of OptAllowance)) As String
        If inputs Is Nothing Then Return ""
        Dim rtn As String = ""
        For i = 0 To inputs.Count - 1
            Dim itm As OptAllowance.Input = inputs(i)
            Dim opt As OptAllowance.Input = itm
            Dim optId As Long = opt.OptId
            Dim allowance As OptAllowance = FindById(allowances, optId)
            If Not allowance Is Nothing Then
                If rtn <> "" Then rtn &= ", "
                rtn &= allowance.UserTxt
            End If
        Next
        Return rtn
    End Function
    ''' <summary>
    ''' Appends additions whose OptId is not yet in target. When the OptId is already there and both
    ''' values are numeric, the two values are summed: an existing "2.5" plus an added "1.5" becomes
    ''' "4". When either value is not numeric, the existing value stays unchanged and the addition
    ''' is dropped.
    ''' </summary>
    Public Sub MergeInputs(ByRef target As List(Of OptAllowance.Input), additions As List(Of OptAllowance.Input))
        If target Is Nothing Then target = New List(Of OptAllowance.Input)
        If additions Is Nothing Then Exit Sub
        For i = 0 To additions.Count - 1
            Dim eacho As OptAllowance.Input = additions(i)
            ' IndexOfOptId returns the first match only, so if target already holds the same OptId
            ' twice, only that first entry receives the sum.
            Dim idx As Long = IndexOfOptId(target, eacho.OptId)
            If idx < 0 Then
                target.Add(eacho)
            Else
                Dim existingo As OptAllowance.Input = target(idx)
                If IsNumeric(eacho.Val) AndAlso IsNumeric(existingo.Val) Then
                    Dim existing As Single = Val(existingo.Val)
                    Dim eachs As Single = Val(eacho.Val)
                    existing += eachs
                    existingo.Val = existing.ToString
                    target(idx) = existingo
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Overwrites Val with the integer value for every input whose allowance prompts On_Off; other
    ''' prompt types keep their value. An OptId missing from allowances is skipped, and it only
    ''' pauses an attached debugger.
    ''' </summary>
    Public Sub ApplyClockValue(ByRef inputs As List(Of OptAllowance.Input), allowances As APIDictionaryList(Of Long, OptAllowance), value As Integer)
        If inputs Is Nothing Then Exit Sub
        For i = 0 To inputs.Count - 1
            Dim opt As OptAllowance = FindInDictionary(allowances, inputs(i).OptId)
            If opt Is Nothing Then
                If Debugger.IsAttached Then Debugger.Break()
            Else
                If opt.Ptype = AllowancePromptType.On_Off Then inputs(i).Val = value.ToString
            End If
        Next
    End Sub
    ''' <summary>
    ''' found is reset to Nothing first, so it is Nothing whenever the method returns False.
    ''' </summary>
    Public Function TryFindInput(inputs As List(Of OptAllowance.Input), optId As String, ByRef found As OptAllowance.Input) As Boolean
        found = Nothing
        Dim idx As Long = IndexOfOptId(inputs, optId)
        If idx >= 0 Then found = inputs(idx)
        Return idx >= 0
    End Function
    ''' <summary>
    ''' Checks one candidate value against its allowance definition and returns False with errorText
    ''' set on the first failure. The caller adds errorText to its list of errors and skips storing
    ''' the value.
    ''' </summary>
    Public Function ValidateInputValue(inputs As List(Of OptAllowance.Input), allowances As List(Of OptAllowance), optId As Long, value As String, ByRef errorText As String) As Boolean
        Dim fail As Boolean = False
        errorText = ""
        Dim res As String = ""
        Dim allowance As OptAllowance = FindInListById(allowances, optId)
        ' When the id is unknown, GetRoleNameFromList also finds nothing and returns Nothing, so
        ' the message shows empty brackets.
        If allowance Is Nothing Then
            errorText = "Software Error. Cannot locate allowance [" & GetRoleNameFromList(allowances, optId) & "]."
            Return False
        End If
        Dim chkinput As OptAllowance.Input = Nothing
        If TryFindInput(inputs, optId, chkinput) And fail Then
            errorText = "Software Error. Cannot locate allowance [" & GetRoleNameFromList(allowances, optId) & "). Already loaded optional allowance. Cannot add duplicate allowance to transaction data."
            Return False
        End If
        ' res holds the form the value would be accepted as, and the check below fails whenever it
        ' differs from value. For On_Off, an empty or numeric value maps to itself, while a value
        ' such as "yes" becomes "X" and fails. Number_Input takes any text here. Other prompt
        ' types leave res empty, so they pass only an empty value.
        Select Case allowance.Ptype
            Case AllowancePromptType.On_Off
                Try
                    If value = "" OrElse IsNumeric(value) Then
                        res = value.ToUpper()
                    Else
                        res = "X"
                    End If
                Catch ex As Exception
                End Try
            Case AllowancePromptType.Number_Input
                res = value
            Case Else
        End Select
        ' The only mandatory check: a required Number_Input may not be blank or whitespace.
        ' Required On_Off values are not tested here.
        If allowance.InputReqd AndAlso allowance.Ptype = AllowancePromptType.Number_Input AndAlso value.Trim = "" Then
            errorText = "ERROR: " & allowance.UserTxt & " (" & "Mandatory Input Required" & ")."
            Return False
        End If
        If res <> value Then
            errorText = "ERROR: " & allowance.UserTxt & " (" & "Unrecognised Input." & ")."
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Any failure is swallowed and Nothing is returned, including the NullReferenceException
    ''' raised when the id is not found. The same holds for the two sibling lookups that follow.
    ''' </summary>
    Public Function GetRoleNameFromDictionary(allowances As APIDictionaryList(Of Long, OptAllowance), optId As Long) As String
        Try
            Return FindInDictionary(allowances, optId).Role
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    Public Function GetRoleNameById(allowances As APIIDList(Of OptAllowance), optId As Long) As String
        Try
            Return FindById(allowances, optId).Role
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    Public Function GetRoleNameFromList(allowances As List(Of OptAllowance), optId As Long) As String
        Try
            Return FindInListById(allowances, optId).Role
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Linear scan that returns the first allowance with a matching API_ID, or Nothing when there
    ''' is none.
    ''' </summary>
    Public Function FindById(allowances As APIIDList(Of OptAllowance), apiId As Long) As OptAllowance
        For i = 0 To allowances.Count - 1
            If allowances(i).API_ID = apiId Then Return allowances(i)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' ContainsKey guards the indexer, so a missing key gives Nothing and no exception.
    ''' </summary>
    Public Function FindInDictionary(allowances As APIDictionaryList(Of Long, OptAllowance), apiId As Long) As OptAllowance
        If allowances.ContainsKey(apiId) Then
            Return allowances(apiId)
        Else
            Return Nothing
        End If
    End Function
    Public Function FindInListById(allowances As List(Of OptAllowance), apiId As Long) As OptAllowance
        For i = 0 To allowances.Count - 1
            If allowances(i).API_ID = apiId Then Return allowances(i)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Buckets allowances by Grouping, with groups sorted by name and each group keeping list
    ''' order. Allowances with an empty Grouping are left out entirely.
    ''' </summary>
    Public Function GroupByGrouping(allowances As List(Of OptAllowance)) As SortedDictionary(Of String, List(Of OptAllowance))
        Dim rtn As SortedDictionary(Of String, List(Of OptAllowance)) = New SortedDictionary(Of String, List(Of OptAllowance))
        For i = 0 To allowances.Count - 1
            Dim opt As OptAllowance = allowances(i)
            Dim groupName As String = opt.Grouping
            If groupName <> "" Then
                If Not rtn.ContainsKey(groupName) Then rtn(groupName) = New List(Of OptAllowance)
                rtn(groupName).Add(opt)
            End If
        Next
        Return rtn
    End Function
    ''' <summary>
    ''' Same grouping as GroupByGrouping, but it reads the dictionary's Values by position.
    ''' </summary>
    Public Function GroupDictionaryByGrouping(allowances As APIDictionaryList(Of Long, OptAllowance)) As SortedDictionary(Of String, List(Of OptAllowance))
        Dim rtn As SortedDictionary(Of String, List(Of OptAllowance)) = New SortedDictionary(Of String, List(Of OptAllowance))
        For i = 0 To allowances.Count - 1
            Dim opt As OptAllowance = allowances.Values(i)
            Dim groupName As String = opt.Grouping
            If groupName <> "" Then
                If Not rtn.ContainsKey(groupName) Then rtn(groupName) = New List(Of OptAllowance)
                rtn(groupName).Add(opt)
            End If
        Next
        Return rtn
    End Function
    ''' <summary>
    ''' Makes newInput the only input from its group. For example, if ids 5 and 7 share Grouping
    ''' "Meal" and inputs holds 5, adding 7 removes 5 first. When the id is ungrouped or unknown,
    ''' nothing is removed, so an input with the same OptId can end up listed twice.
    ''' </summary>
    Public Sub AddOrReplaceInput(ByRef inputs As List(Of OptAllowance.Input), allowances As List(Of OptAllowance), newInput As OptAllowance.Input)
        Dim itemId As Long = newInput.OptId
        Dim allowance As OptAllowance = FindInListById(allowances, itemId)
        Dim grouplists As SortedDictionary(Of String, List(Of OptAllowance)) = GroupByGrouping(allowances)
        Dim myg As String = ""
        If allowance IsNot Nothing Then myg = allowance.Grouping
        If myg <> "" Then
            ' Safe to index directly: myg came from an allowance in the same list, so
            ' GroupByGrouping created this key.
            Dim thelist As List(Of OptAllowance) = grouplists(myg)
            For i = 0 To thelist.Count - 1
                Dim innerIdd As Long = thelist(i).API_ID
                ' Removes at most one existing input per group member, because IndexOfOptId stops
                ' at the first match.
                Dim idx As Integer = IndexOfOptId(inputs, innerIdd)
                If idx >= 0 Then inputs.RemoveAt(idx)
            Next
        End If
        inputs.Add(newInput)
    End Sub
    ''' <summary>
    ''' Returns the position of the first input with the given OptId, or -1 when there is none.
    ''' </summary>
    Public Function IndexOfOptId(inputs As List(Of OptAllowance.Input), optId As Long) As Long
        Dim idx As Integer = -1
        For idx = 0 To inputs.Count - 1
            If inputs(idx).OptId = optId Then Return idx
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Builds a library allowance from a record and copies the same properties that ToRecord reads.
    ''' </summary>
    Public Function ToLibraryAllowance(record As WelroDex.clOptAllowance) As OptAllowance
        Dim rtn As OptAllowance = New OptAllowance
        With rtn
            ' API_ID is set by writing the non-public _APIID field through reflection. If that
            ' field is renamed or removed, GetField returns Nothing and SetValue throws.
            GetType(OptAllowance).GetField("_APIID", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(rtn, record.API_ID)
            .DefVal = record.DefVal
            .EffFrom = record.EffFrom
            .EffTo = record.EffTo
            .Enabled = record.Enabled
            .Grouping = record.Grouping
            .InputReqd = record.InputReqd
            .MaxV = record.MaxV
            .MinV = record.MinV
            .Ptype = record.Ptype
            .Role = record.Role
            .Show = record.Show
            .UserTxt = record.UserTxt
        End With
        Return rtn
    End Function
    ''' <summary>
    ''' Copies an object by serialising it to JSON and reading it back as its runtime type, so the
    ''' copy holds only what JSONSerialise writes. A Nothing source gives Nothing.
    ''' </summary>
    Public Function CloneViaJson(source As Object) As Object
        If source Is Nothing Then Return Nothing
        Return JSONDeserialise(JSONSerialise(source), source.GetType)
    End Function
    ''' <summary>
    ''' Keeps enabled allowances shown at clock-in, without any effective-date test.
    ''' </summary>
    Public Function FilterClockInAllowances(allowances As List(Of OptAllowance)) As List(Of OptAllowance)
        Dim rtn As List(Of OptAllowance) = New List(Of OptAllowance)
        For i = 0 To allowances.Count - 1
            If allowances(i).Enabled AndAlso allowances(i).Show = AllowanceVisibility.On_Clock_In Then rtn.Add(allowances(i))
        Next
        Return rtn
    End Function
    Public Function FilterClockOutAllowances(allowances As List(Of OptAllowance)) As List(Of OptAllowance)
        Dim rtn As List(Of OptAllowance) = New List(Of OptAllowance)
        For i = 0 To allowances.Count - 1
            If allowances(i).Enabled AndAlso allowances(i).Show = AllowanceVisibility.On_Clock_Out Then rtn.Add(allowances(i))
        Next
        Return rtn
    End Function
    ''' <summary>
    ''' Walks backwards so that RemoveAt does not shift an unvisited item into the current slot;
    ''' every input with optId is removed. allowances is never read here except by the Nothing
    ''' check, which only pauses an attached debugger.
    ''' </summary>
    Public Sub RemoveByOptId(ByRef inputs As List(Of OptAllowance.Input), allowances As List(Of OptAllowance), optId As Long)
        If allowances Is Nothing Then If Debugger.IsAttached Then Debugger.Break()
        For i = inputs.Count - 1 To 0 Step -1
            If inputs(i).OptId = optId Then inputs.RemoveAt(i)
        Next
    End Sub
    ''' <summary>
    ''' Converts each record with ToLibraryAllowance and stores it under its API_ID. A Nothing list
    ''' gives an empty dictionary.
    ''' </summary>
    Public Function ToLibraryDictionary(records As List(Of WelroDex.clOptAllowance)) As APIDictionaryList(Of Long, OptAllowance)
        If records Is Nothing Then Return New APIDictionaryList(Of Long, OptAllowance)
        Dim rtn As APIDictionaryList(Of Long, OptAllowance) = New APIDictionaryList(Of Long, OptAllowance)
        For i = 0 To records.Count - 1
            Dim newo As OptAllowance = ToLibraryAllowance(records(i))
            rtn(newo.API_ID) = newo
        Next
        Return rtn
    End Function
    ''' <summary>
    ''' Stores the result of BridatoAPIClone for each allowance, keyed by API_ID, and does not store
    ''' the original objects.
    ''' </summary>
    Public Function CloneToDictionary(allowances As APIIDList(Of OptAllowance)) As APIDictionaryList(Of Long, OptAllowance)
        If allowances Is Nothing Then Return New APIDictionaryList(Of Long, OptAllowance)
        Dim rtn As APIDictionaryList(Of Long, OptAllowance) = New APIDictionaryList(Of Long, OptAllowance)
        For i = 0 To allowances.Count - 1
            Dim newo As OptAllowance = WelroDex._comodMain.BridatoAPIClone(Of OptAllowance)(allowances(i))
            rtn(newo.API_ID) = newo
        Next
        Return rtn
    End Function
    Public Function CloneAllAllowances(allowances As APIIDList(Of OptAllowance)) As List(Of OptAllowance)
        Dim rtn As List(Of OptAllowance) = New List(Of OptAllowance)
        For i = 0 To allowances.Count - 1
            Dim newo As OptAllowance = WelroDex._comodMain.BridatoAPIClone(Of OptAllowance)(allowances(i))
            rtn.Add(newo)
        Next
        Return rtn
    End Function
    ''' <summary>
    ''' Collects the dictionary's Values in positional order.
    ''' </summary>
    Public Function DictionaryValues(allowances As APIDictionaryList(Of Long, OptAllowance)) As List(Of OptAllowance)
        Dim rtn As List(Of OptAllowance) = New List(Of OptAllowance)
        For i = 0 To allowances.Count - 1
            Dim key As Long = allowances.Keys(i)
            rtn.Add(allowances.Values(i))
        Next
        Return rtn
    End Function
    Public Function ContainsApiId(records As List(Of WelroDex.clOptAllowance), apiId As Long) As Boolean
        For i = 0 To records.Count - 1
            If records(i).API_ID = apiId Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns -1 both for a Nothing list and for an id that is not found. ContainsApiId, above,
    ''' has no Nothing check.
    ''' </summary>
    Public Function IndexOfApiId(records As List(Of WelroDex.clOptAllowance), apiId As Long) As Integer
        If records Is Nothing Then Return -1
        For i = 0 To records.Count - 1
            If records(i).API_ID = apiId Then Return i
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Each record's API_ID comes from the key at position i, and every other property comes from
    ''' the item at the same position.
    ''' </summary>
    Public Function ToRecordsFromDictionary(allowances As APIDictionaryList(Of Long, OptAllowance)) As List(Of WelroDex.clOptAllowance)
        Dim rtn As List(Of WelroDex.clOptAllowance) = New List(Of WelroDex.clOptAllowance)
        For i = 0 To allowances.Count - 1
            Dim apiid As Long = allowances.Keys(i)
            Dim record As WelroDex.clOptAllowance = New WelroDex.clOptAllowance
            With record
                .API_ID = apiid
                .DefVal = allowances.Item(i).DefVal
                .EffFrom = allowances.Item(i).EffFrom
                .EffTo = allowances.Item(i).EffTo
                .Enabled = allowances.Item(i).Enabled
                .Grouping = allowances.Item(i).Grouping
                .InputReqd = allowances.Item(i).InputReqd
                .MinV = allowances.Item(i).MinV
                .MaxV = allowances.Item(i).MaxV
                .Ptype = allowances.Item(i).Ptype
                .Role = allowances.Item(i).Role
                .Show = allowances.Item(i).Show
                .UserTxt = allowances.Item(i).UserTxt
            End With
            rtn.Add(record)
        Next
        Return rtn
    End Function
    ''' <summary>
    ''' Any serialisation failure yields an empty string, so callers cannot tell a failure apart
    ''' from an empty result.
    ''' </summary>
    Public Function SerialiseToJsonOrEmpty(allowance As OptAllowance) As String
        Try
            Return JSONSerialise(allowance)
        Catch ex As Exception
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Keys each allowance by its API_ID and stores the same objects, without copying them.
    ''' </summary>
    Public Function ToDictionaryById(allowances As List(Of OptAllowance)) As APIDictionaryList(Of Long, OptAllowance)
        Dim rtn As APIDictionaryList(Of Long, OptAllowance) = New APIDictionaryList(Of Long, OptAllowance)
        For i = 0 To allowances.Count - 1
            rtn(allowances(i).API_ID) = allowances(i)
        Next
        Return rtn
    End Function
    ''' <summary>
    ''' Adds each addition after clearing what it replaces. For a grouped allowance, every input for
    ''' any member of its group is removed; for an ungrouped one, every input with the same OptId is
    ''' removed. Additions whose OptId is not in allowances are dropped, and additions must not be
    ''' Nothing.
    ''' </summary>
    Public Sub MergeGroupedInputs(ByRef target As List(Of OptAllowance.Input), additions As List(Of OptAllowance.Input), allowances As List(Of OptAllowance))
        If target Is Nothing Then target = New List(Of OptAllowance.Input)
        Dim groups As SortedDictionary(Of String, List(Of OptAllowance)) = GroupByGrouping(allowances)
        For i = 0 To additions.Count - 1
            Dim itmId As Long = additions(i).OptId
            Dim opt As OptAllowance = FindInListById(allowances, itmId)
            If opt IsNot Nothing Then
                Dim groupName As String = opt.Grouping
                If groupName <> "" Then
                    If groups.ContainsKey(groupName) Then
                        For j = 0 To groups(groupName).Count - 1
                            Dim testId As Long = groups(groupName)(j).API_ID
                            RemoveByOptId(target, allowances, testId)
                        Next
                    End If
                Else
                    RemoveByOptId(target, allowances, itmId)
                End If
                target.Add(additions(i))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the first allowance whose Role equals roleName, compared case-sensitively by string
    ''' equality, or Nothing.
    ''' </summary>
    Public Function FindByRole(allowances As APIIDList(Of OptAllowance), roleName As String) As OptAllowance
        For i = 0 To allowances.Count - 1
            If allowances(i).Role = roleName Then Return allowances(i)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Rebuilds errors as a new list, then validates each input against its definition and stores
    ''' every value that passes into target through SetInputValue. Inputs whose OptId is not in
    ''' allowances are skipped silently.
    ''' </summary>
    Public Sub ValidateInputs(ByRef target As List(Of OptAllowance.Input), allowances As APIDictionaryList(Of Long, OptAllowance), inputs As List(Of OptAllowance.Input), ByRef errors As List(Of String))
        Dim allowanceList As List(Of OptAllowance) = DictionaryValues(allowances)
        If inputs Is Nothing Then inputs = New List(Of OptAllowance.Input)
        errors = New List(Of String)
        Dim errText As String = ""
        If inputs IsNot Nothing Then
            For i = 0 To inputs.Count - 1
                Dim opti As OptAllowance.Input = inputs(i)
                Dim allowance As OptAllowance = FindInDictionary(allowances, opti.OptId)
                Dim origVal As String = opti.Val
                Dim optId As Long = opti.OptId
                Dim ret As Boolean = False
                If allowance IsNot Nothing Then
                    ' Normalises On_Off values before validation: blank becomes ONOFF_BLANK_SET
                    ' and non-numeric text becomes empty. The change is made to opti, the item
                    ' taken from inputs.
                    If allowance.Ptype = AllowancePromptType.On_Off Then
                        If opti.Val = ONOFF_BLANK Then
                            opti.Val = ONOFF_BLANK_SET
                        Else
                            If Not IsNumeric(opti.Val) Then
                                opti.Val = ""
                            End If
                        End If
                        origVal = opti.Val
                        ' Validation is against target, the list being built, not against inputs.
                        ret = ValidateInputValue(target, allowanceList, optId, origVal.ToString, errText)
                    Else
                        ret = ValidateInputValue(target, allowanceList, optId, origVal.ToString, errText)
                    End If
                    If ret Then
                        ' A value can pass validation and still not be added. A non-numeric On_Off
                        ' value, emptied above, or a non-numeric Number_Input value such as "abc"
                        ' passes ValidateInputValue, but SetInputValue then only removes the
                        ' group's existing inputs and adds nothing.
                        SetInputValue(target, allowanceList, New OptAllowance.Input With {
                                    .OptId = optId,
                                    .Val = origVal.ToString
                                })
                    Else
                        errors.Add(errText)
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' allowances must contain newInput.OptId, because allowance is used without a Nothing check.
    ''' Group members are removed first, as in AddOrReplaceInput. After that, an On_Off value is
    ''' added only when it is non-empty and numeric, and any other type only when it is numeric.
    ''' </summary>
    Public Sub SetInputValue(ByRef inputs As List(Of OptAllowance.Input), allowances As List(Of OptAllowance), newInput As OptAllowance.Input)
        If allowances Is Nothing Then Throw New Exception("Software Error. Data Model Error (1)")
        Dim itemId As Long = newInput.OptId
        Dim allowance As OptAllowance = FindInListById(allowances, itemId)
        Dim myg As String = allowance.Grouping
        Dim grouplists As SortedDictionary(Of String, List(Of OptAllowance)) = GroupByGrouping(allowances)
        If myg <> "" Then
            Dim thelist As List(Of OptAllowance) = grouplists(myg)
            For i = 0 To thelist.Count - 1
                Dim innerIdd As Long = thelist(i).API_ID
                Dim idx As Integer = IndexOfOptId(inputs, innerIdd)
                If idx >= 0 Then inputs.RemoveAt(idx)
            Next
        End If
        If allowance.Ptype = AllowancePromptType.On_Off Then
            If newInput.Val <> "" AndAlso IsNumeric(newInput.Val) Then inputs.Add(newInput)
        Else
            If IsNumeric(newInput.Val) Then inputs.Add(newInput)
        End If
    End Sub
    ''' <summary>
    ''' Keeps roles whose IsOptAllow flag is False and returns the same RoleInfo objects.
    ''' </summary>
    Public Function RolesWithoutOptAllow(roles As List(Of WelroDex.RosterStripAPIv2_0.RoleInfo)) As List(Of WelroDex.RosterStripAPIv2_0.RoleInfo)
        Dim rtn As List(Of WelroDex.RosterStripAPIv2_0.RoleInfo) = New List(Of WelroDex.RosterStripAPIv2_0.RoleInfo)
        For Each item In roles
            If item.IsOptAllow = False Then rtn.Add(item)
        Next
        Return rtn
    End Function
    Public Function RolesWithOptAllow(roles As List(Of WelroDex.RosterStripAPIv2_0.RoleInfo)) As List(Of WelroDex.RosterStripAPIv2_0.RoleInfo)
        Dim rtn As List(Of WelroDex.RosterStripAPIv2_0.RoleInfo) = New List(Of WelroDex.RosterStripAPIv2_0.RoleInfo)
        For Each item In roles
            If item.IsOptAllow Then rtn.Add(item)
        Next
        Return rtn
    End Function
    ''' <summary>
    ''' Keeps roles whose OptAllow.Set is False, adding the result of BridatoAPIClone for each one
    ''' in place of the role itself. OptAllowRoles is the complement.
    ''' </summary>
    Public Function NonOptAllowRoles(roles As List(Of Role)) As List(Of Role)
        Dim rtn As List(Of Role) = New List(Of Role)
        For i = 0 To roles.Count - 1
            If roles(i).OptAllow.Set = False Then
                rtn.Add(WelroDex._comodMain.BridatoAPIClone(Of Role)(roles(i)))
            End If
        Next
        Return rtn
    End Function
    Public Function OptAllowRoles(roles As List(Of Role)) As List(Of Role)
        Dim rtn As List(Of Role) = New List(Of Role)
        For i = 0 To roles.Count - 1
            If roles(i).OptAllow.Set Then
                rtn.Add(WelroDex._comodMain.BridatoAPIClone(Of Role)(roles(i)))
            End If
        Next
        Return rtn
    End Function
    ''' <summary>
    ''' Returns the pay group's roles flagged IsOptAllowance, whichever pay groups they apply to.
    ''' GetApplicableOptAllowanceRoles, by contrast, also filters on ApplicGroups.
    ''' </summary>
    Public Function GetOptAllowanceGroupRoles(payGroup As WelroDex.clGroups.clPayGroup) As List(Of WelroDex.clGroups.clRole)
        Dim rtn As List(Of WelroDex.clGroups.clRole) = New List(Of WelroDex.clGroups.clRole)
        For i = 0 To payGroup.Roles.Count - 1
            If payGroup.Roles(i).IsOptAllowance Then rtn.Add(payGroup.Roles(i))
        Next
        Return rtn
    End Function
End Module
End Namespace
