' Wraps calls to a remote API for one client account, covering access, accruals, availability, the
' business name and customised awards, plus a private HMAC signing helper. Each method builds a
' Query and passes it to SendAPIQuery with a resource name, returns its success flag and leaves
' any error in outError. Editable data follows a get, edit, save order: a Get method fills an
' original and a working copy, the caller edits the copy, and an Update method sends only the JSON
' diff between the two. Replace methods send the whole serialised object instead. The shared
' FASTER flag picks how the second copy is produced, and write methods that test
' mbDoNotChangeDataOnServer return True without sending anything when it is set.
Imports System.Security.Cryptography
Imports System.Text
Imports Newtonsoft.Json

Partial Public Class Core

    ''' <summary>
    ''' Signs ToSign with HMAC-SHA256 and returns the 32-byte hash as Base64, which is always 44
    ''' characters with padding. HashKey must itself be Base64, because Convert.FromBase64String
    ''' throws a FormatException on anything else. The text is hashed as UTF-8 bytes, so the same
    ''' string always gives the same signature for a given key.
    ''' </summary>
    Private Shared Function GetHMACSHASignature(ByVal ToSign As String, ByVal HashKey As String) As String
        Using hmac As System.Security.Cryptography.HMACSHA256 = New System.Security.Cryptography.HMACSHA256(Convert.FromBase64String(HashKey))
            Dim byteSign As Byte() = Encoding.UTF8.GetBytes(ToSign)
            Return Convert.ToBase64String(hmac.ComputeHash(byteSign))
        End Using
    End Function

#Region "Access"

    ''' <summary>
    ''' Loads the access info. To save changes, edit outAccessToChange
    ''' and pass both copies to UpdateAccess.
    ''' </summary>
    ''' <param name="Client">Your API client ID.</param>
    ''' <param name="outOrigAccess">Loads the original version of the access info.</param>
    ''' <param name="outAccessToChange">Loads a clone (a copy) of outOrigAccess, into which you 
    ''' can make your changes. It exists purely for making easy comparisons between the original 
    ''' info, and the info you want to save to the database.
    ''' 
    ''' If you don't need to update the access info, you don't need to bother with outAccessToChange.</param>
    ''' <param name="outError">If GetAccess succeeds, you won't need this. If it fails, you'll find
    ''' out why in this variable.</param>
    ''' <returns>True if GetAccess succeeded, false otherwise.</returns>
    Public Function GetAccess(ByVal Client As String, ByRef outOrigAccess As Access, ByRef outAccessToChange As Access, ByRef outError As String) As Boolean

        Dim bResult As Boolean

        ' When FASTER is set, both out variables go to SendAPIQuery in one call. Otherwise only
        ' the original is requested, and the working copy is built below.
        If FASTER = True Then
            bResult = SendAPIQuery(Of Access)(RequestType.GET, "", Client, "Access", outOrigAccess, outAccessToChange, New Query(), outError)
        Else
            bResult = SendAPIQuery(Of Access)(RequestType.GET, "", Client, "Access", outOrigAccess, New Query(), outError)
            If bResult = True Then
                ' The working copy is made by serialising the original and deserialising the
                ' result, and only when the request succeeded; on failure outAccessToChange keeps
                ' whatever the caller passed in.
                outAccessToChange = JSONDeserialise(Of Access)(JSONSerialise(outOrigAccess))
            End If
        End If

        Return bResult

    End Function

    ''' <summary>
    ''' Call this to change access info for WageLoch users.
    ''' You must GetAccess(), edit the returned data, then use UpdateAccess
    ''' to save your changes.
    ''' </summary>
    ''' <param name="AuditDescription">This description will be entered against your WageLoch
    ''' user in the Audit Trail. Keep it short and meaningful.
    ''' Typical entries might be "changed X to Y" or "deleted user".</param>
    ''' <param name="Client">Your API Client ID.</param>
    ''' <param name="OrigAccess">The original access variable you got back from GetAccess.</param>
    ''' <param name="UpdatedAccess">The changed version of the Access data.</param>
    ''' <param name="RefreshLocalCopies">Set .DoRefresh to refresh the local copies after the
    ''' update. If the refresh failed, .RefreshFailed is set and the reason is in .FailReason</param>
    ''' <returns>True if there was nothing to change or the update succeeded,
    ''' false otherwise.</returns>
    Public Function UpdateAccess(ByVal AuditDescription As String,
                                 ByVal Client As String,
                                 ByRef OrigAccess As Access,
                                 ByRef UpdatedAccess As Access,
                                 ByRef RefreshLocalCopies As LocalCopyRefresh,
                                 ByRef outWarnings As List(Of String),
                                 ByRef outError As String) As Boolean

        ' While this flag is set the method reports success at once: nothing is sent, outWarnings
        ' is not assigned and neither copy changes.
        If mbDoNotChangeDataOnServer = True Then Return True

        Dim result As New Result(Of Access)
        ' The diff holds only the members that differ between the two copies, so an unedited copy
        ' costs no request.
        Dim jsonDiff As String = GetJSONDiff(Of Access)(OrigAccess, UpdatedAccess)

        ' Only spaces are stripped before the comparison, so a diff written as "{ }" also counts
        ' as no change.
        If jsonDiff.Replace(" ", "") = "{}" Then
            If RefreshLocalCopies.DoRefresh = True Then
                ' With nothing to send but a refresh requested, both copies are reloaded through
                ' GetAccess and its result is returned; outWarnings is left untouched on this
                ' path.
                Return GetAccess(Client, OrigAccess, UpdatedAccess, outError)
            Else
                Return True
            End If
        End If

        ' There are some changes...
        Dim q As New Query("Update", jsonDiff)
        If RefreshLocalCopies.DoRefresh = True Then
            ' The Refresh parameter goes with the update so the response can carry the saved item
            ' in result.ReadItem, which the block below reads back into the copies.
            q.Parameters.Add(New QueryParameter("Refresh", "True"))
        End If
        Dim bResult As Boolean = SendAPIQuery(Of Result(Of Access))(Core.RequestType.POST, AuditDescription,
                    Client, "Access", result, q, outError)

        outWarnings = New List(Of String)
        ' Warnings are copied whether or not the request succeeded, so the caller may get warnings
        ' alongside a False result.
        For i = 0 To result.Warnings.Count - 1
            outWarnings.Add(result.Warnings(i))
        Next

        If bResult = True AndAlso RefreshLocalCopies.DoRefresh = True Then
            ' The local copies are replaced only when the server could read the item back;
            ' otherwise they keep the caller's edited state.
            If result.ReadItemFailed = False Then
                If FASTER = True Then
                    OrigAccess = APIClone(result.ReadItem, UpdatedAccess)
                Else
                    ' Each copy gets its own serialise and deserialise round trip, so OrigAccess
                    ' and UpdatedAccess are built as two separate objects rather than one shared
                    ' instance.
                    OrigAccess = JSONDeserialise(Of Access)(JSONSerialise(result.ReadItem))
                    UpdatedAccess = JSONDeserialise(Of Access)(JSONSerialise(result.ReadItem))
                End If
            End If
            ' The refresh outcome is recorded only inside this branch, so after a failed request
            ' RefreshFailed and FailReason keep their earlier values.
            RefreshLocalCopies.RefreshFailed = result.ReadItemFailed
            RefreshLocalCopies.FailReason = result.ReadItemFailReason
        End If

        Return bResult

    End Function

    ''' <summary>
    ''' Replaces an access entry in the database with the access entry
    ''' passed into this method.
    ''' </summary>
    ''' <param name="AuditDescription">This description will be entered against your WageLoch
    ''' user in the Audit Trail. Keep it short and meaningful.
    ''' Typical entries might be "changed X to Y" or "deleted user".</param>
    ''' <param name="Client">Your API Client ID.</param>
    ''' <param name="Replacement">The access entry to save. If a refresh is asked for, it is
    ''' reloaded from the server afterwards.</param>
    ''' <param name="RefreshLocalCopy">Set .DoRefresh to reload Replacement after the replacement.
    ''' If the refresh failed, .RefreshFailed is set and the reason is in .FailReason</param>
    ''' <param name="outError">Set if there's a problem with the API.</param>
    ''' <returns>True if the replacement succeeded, false otherwise.</returns>
    Public Function ReplaceAccess(ByVal AuditDescription As String,
                                 ByVal Client As String,
                                 ByRef Replacement As Access,
                                 ByRef RefreshLocalCopy As LocalCopyRefresh,
                                 ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer = True Then Return True

        Dim result As New Result(Of Access)
        ' Unlike UpdateAccess, no diff is taken: the whole Replacement is serialised and sent,
        ' even when nothing in it changed.
        Dim json As String = JSONSerialise(Replacement)

        ' There are some changes...
        Dim q As New Query("Replace", json)
        If RefreshLocalCopy.DoRefresh = True Then
            q.Parameters.Add(New QueryParameter("Refresh", "True"))
        End If
        Dim bResult As Boolean = SendAPIQuery(Of Result(Of Access))(Core.RequestType.POST, AuditDescription,
                    Client, "Access", result, q, outError)

        ' The refresh is applied only when the request succeeded, as in the update calls.
        If bResult AndAlso RefreshLocalCopy.DoRefresh = True Then
            ' Replacement is overwritten only when the server returned a readable item; otherwise
            ' it keeps what was sent.
            If result.ReadItemFailed = False Then
                If FASTER = True Then
                    Replacement = APIClone(result.ReadItem)
                Else
                    Replacement = JSONDeserialise(Of Access)(JSONSerialise(result.ReadItem))
                End If
            End If
            RefreshLocalCopy.RefreshFailed = result.ReadItemFailed
            RefreshLocalCopy.FailReason = result.ReadItemFailReason
        End If

        Return bResult

    End Function

#End Region

#Region "Accruals"


    ''' <summary>
    ''' Makes one GET on the Accruals resource with four flags, and the combined response is split
    ''' into the four out values. The out values are assigned only when the request succeeds.
    ''' </summary>
    Public Function GetAccrualBalancesAtEndDateOfLastTSProcessedAndStaffAndGarviDexSettings(ByVal Client As String, ByRef outBalances As SiteAccrualBalances,
                                                          ByRef outEndDateOfLastTSProcessed As Date,
                                                          ByRef outStaff As StaffList,
                                                          ByRef outGarviDex As GarviDexSettings,
                                                          ByRef outError As String) As Boolean

        Dim Result As New SiteAccrualBalancesWithExtras()
        Dim bResult As Boolean

        ' Query arguments alternate name and value, so this asks for balances together with the
        ' staff list, settings and the end date of the last processed timesheet.
        bResult = SendAPIQuery(Of SiteAccrualBalancesWithExtras)(Core.RequestType.GET, "", Client, "Accruals", Result, New Query("Balances", True,
                            "StaffAlso", True, "GarviDexAlso", True, "EndDateOfLastTSAlso", True), outError)

        If bResult = True Then
            outBalances = Result.SiteAccrualBalances
            outStaff = Result.Staff
            ' The staff list is reordered by SortTerminatedLast before the caller receives it.
            outStaff.SortTerminatedLast()
            outGarviDex = Result.GarviDex
            outEndDateOfLastTSProcessed = Result.EndDateOfLastTSProcessed
        End If

        Return bResult

    End Function

    ''' <summary>
    ''' Does the same as the method above but leaves out the staff and settings flags, so only
    ''' balances and the date are requested and assigned.
    ''' </summary>
    Public Function GetAccrualBalancesAtEndDateOfLastTSProcessed(ByVal Client As String, ByRef outBalances As SiteAccrualBalances,
                                                          ByRef outEndDateOfLastTSProcessed As Date,
                                                          ByRef outError As String) As Boolean

        Dim Result As New SiteAccrualBalancesWithExtras()
        Dim bResult As Boolean

        bResult = SendAPIQuery(Of SiteAccrualBalancesWithExtras)(Core.RequestType.GET, "", Client, "Accruals", Result, New Query("Balances", True,
                            "EndDateOfLastTSAlso", True), outError)

        If bResult = True Then
            outBalances = Result.SiteAccrualBalances
            outEndDateOfLastTSProcessed = Result.EndDateOfLastTSProcessed
        End If

        Return bResult

    End Function

    ''' <summary>
    ''' Sets balances effective at the end of EffectiveAtEndOfDay and returns any server warnings.
    ''' Returns True without a request when nothing is to be set.
    ''' </summary>
    Public Function SetAccrualBalances(ByVal AuditDescription As String,
                                       ByVal Client As String, ByVal EffectiveAtEndOfDay As Date, ByVal SetTo As SiteAccrualBalances,
                                                          ByRef outWarnings As List(Of String),
                                                          ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer = True Then Return True

        Dim result As New Result(Of SiteAccrualBalances)

        ' No original copy exists here, so the diff is taken with Nothing as the original. A
        ' result of "{}" returns True before any Query is built, leaving outWarnings unassigned.
        Dim jsonDiff As String = GetJSONDiff(Of SiteAccrualBalances)(Nothing, SetTo)
        If jsonDiff.Replace(" ", "") = "{}" Then Return True

        ' The date goes as text in year-month-day order with a four-digit year and two-digit month
        ' and day, the same format used by every dated query in this class.
        Dim q As New Query("SetBalances", jsonDiff, "AtEndOfDay", Format(EffectiveAtEndOfDay, "yyyy-MM-dd"))

        Dim bResult As Boolean = SendAPIQuery(Of Result(Of SiteAccrualBalances))(Core.RequestType.POST, AuditDescription,
                    Client, "Accruals", result, q, outError)

        outWarnings = New List(Of String)
        For i = 0 To result.Warnings.Count - 1
            outWarnings.Add(result.Warnings(i))
        Next

        Return bResult

    End Function


    ''' <summary>
    ''' AcrossAllSites is True here, unlike GetAccrualsToUpdateForStaffMember, which asks with False
    ''' for the copies it returns for editing.
    ''' </summary>
    Public Function GetAccrualsForDisplayForStaffMember(ByVal Client As String, ByVal StaffId As Long,
                                       ByRef outAccrualsForDisplay As AccrualsListItem,
                                       ByRef outError As String) As Boolean

        Return SendAPIQuery(Of AccrualsListItem)(Core.RequestType.GET, "", Client, "Accruals", outAccrualsForDisplay, New Query("StaffId", StaffId, "AcrossAllSites", True), outError)

    End Function

    ''' <summary>
    ''' Returns an original and a working copy of one staff member's accruals for editing; the copy
    ''' is produced either by SendAPIQuery or by a JSON round trip, depending on FASTER.
    ''' </summary>
    Public Function GetAccrualsToUpdateForStaffMember(ByVal Client As String, ByVal StaffId As Long,
                                                                   ByRef outOrigAccruals As AccrualsListItem,
                                                                   ByRef outAccrualsToChange As AccrualsListItem,
                                                                   ByRef outError As String) As Boolean
        Dim bResult As Boolean

        If FASTER = True Then
            bResult = SendAPIQuery(Of AccrualsListItem)(Core.RequestType.GET, "", Client, "Accruals", outOrigAccruals, outAccrualsToChange, New Query("StaffId", StaffId, "AcrossAllSites", False), outError)
            If bResult = True Then
                ' StaffId is written onto both copies after loading, so they carry the requested
                ' id whatever the response held, and a later ReplaceAccrualsForStaffMember sends
                ' it with the data.
                outOrigAccruals.StaffId = StaffId
                outAccrualsToChange.StaffId = StaffId
            End If
        Else
            bResult = SendAPIQuery(Of AccrualsListItem)(Core.RequestType.GET, "", Client, "Accruals", outOrigAccruals, New Query("StaffId", StaffId, "AcrossAllSites", False), outError)
            If bResult = True Then
                ' The copy is made before StaffId is set, so StaffId is assigned to each object
                ' separately on the next two lines.
                outAccrualsToChange = JSONDeserialise(Of AccrualsListItem)(JSONSerialise(outOrigAccruals))
                outOrigAccruals.StaffId = StaffId
                outAccrualsToChange.StaffId = StaffId
            End If
        End If

        Return bResult

    End Function

    ''' <summary>
    ''' Sends the whole AccrualsListItem, including the StaffId set at load time, and reloads it
    ''' from ReadItem when a refresh is requested and the request succeeds.
    ''' </summary>
    Public Function ReplaceAccrualsForStaffMember(ByVal AuditDescription As String,
                                       ByVal Client As String,
                                       ByRef Replacement As AccrualsListItem,
                                       ByRef RefreshLocalCopy As LocalCopyRefresh,
                                       ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer = True Then Return True

        Dim result As New Result(Of AccrualsListItem)
        Dim json As String = JSONSerialise(Replacement)

        ' There are some changes...
        Dim q As New Query("Replace", json)
        If RefreshLocalCopy.DoRefresh = True Then
            q.Parameters.Add(New QueryParameter("Refresh", "True"))
        End If
        Dim bResult As Boolean = SendAPIQuery(Of Result(Of AccrualsListItem))(Core.RequestType.POST, AuditDescription,
                    Client, "Accruals", result, q, outError)

        If bResult AndAlso RefreshLocalCopy.DoRefresh = True Then
            If result.ReadItemFailed = False Then
                If FASTER = True Then
                    Replacement = APIClone(result.ReadItem)
                Else
                    Replacement = JSONDeserialise(Of AccrualsListItem)(JSONSerialise(result.ReadItem))
                End If
            End If
            RefreshLocalCopy.RefreshFailed = result.ReadItemFailed
            RefreshLocalCopy.FailReason = result.ReadItemFailReason
        End If

        Return bResult

    End Function

    ''' <summary>
    ''' This overload returns one staff member's balances; the overload below drops StaffId and
    ''' returns balances for the whole site on the same date.
    ''' </summary>
    Public Function GetAccrualBalancesAtDate(ByVal Client As String, ByVal StaffId As Long, ByVal AtEndOfDay As Date,
                                       ByRef outBalances As StaffAccrualBalances,
                                       ByRef outError As String) As Boolean

        Return SendAPIQuery(Of StaffAccrualBalances)(Core.RequestType.GET, "", Client, "Accruals", outBalances, New Query("Balances", True, "AtEndOfDay", Format(AtEndOfDay, "yyyy-MM-dd"), "StaffId", StaffId), outError)

    End Function

    Public Function GetAccrualBalancesAtDate(ByVal Client As String, ByVal AtEndOfDay As Date,
                                       ByRef outBalances As SiteAccrualBalances,
                                       ByRef outError As String) As Boolean

        Return SendAPIQuery(Of SiteAccrualBalances)(Core.RequestType.GET, "", Client, "Accruals", outBalances, New Query("Balances", True, "AtEndOfDay", Format(AtEndOfDay, "yyyy-MM-dd")), outError)

    End Function

    ''' <summary>
    ''' Asks the server to undo accrual entries for the timesheet ending on TimesheetEndDate. The
    ''' string response is read into a local and discarded; only the success flag is returned.
    ''' </summary>
    Public Function ReverseAccrualEntriesFromTimesheet(ByVal AuditDescription As String,
                                       ByVal Client As String, ByVal TimesheetEndDate As Date, ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer = True Then Return True

        Dim result As String = ""
        Return SendAPIQuery(Of String)(Core.RequestType.POST, AuditDescription, Client, "Accruals", result, New Query("ReverseTimesheet", Format(TimesheetEndDate, "yyyy-MM-dd")), outError)

    End Function

    ''' <summary>
    ''' Entries are serialised in full into the Timesheet parameter and sent with the timesheet end
    ''' date; as with the reverse call, only the success flag is returned.
    ''' </summary>
    Public Function WriteAccrualEntriesFromTimesheet(ByVal AuditDescription As String,
                                       ByVal Client As String, ByVal TimesheetEndDate As Date, ByVal Entries As AccrualsList, ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer = True Then Return True

        Dim result As String = ""
        Return SendAPIQuery(Of String)(Core.RequestType.POST, AuditDescription, Client, "Accruals", result, New Query("Timesheet", JSONSerialise(Entries), "EndDate", Format(TimesheetEndDate, "yyyy-MM-dd")), outError)

    End Function

#End Region

    ''' <summary>
    ''' BusinessDescription must not be Nothing, because Trim is called on it before sending;
    ''' leading and trailing whitespace is removed from the stored name.
    ''' </summary>
    Public Function UpdateBusinessDescription(ByVal AuditDescription As String,
                                              ByVal Client As String, ByVal BusinessDescription As String,
                                              ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer = True Then Return True

        Dim result As String = ""
        Dim q As New Query("UpdateBusinessName", True, "Description", BusinessDescription.Trim())

        Return SendAPIQuery(Of String)(Core.RequestType.POST, AuditDescription, Client, "APIUsers", result, q, outError)

    End Function

#Region "Availability"


    ''' <summary>
    ''' Loads all availability with an empty Query and returns an original and an editable copy,
    ''' built in the same two ways as GetAccess.
    ''' </summary>
    Public Function GetAvailability(ByVal Client As String,
                                ByRef outOrigAvailability As AvailabilityList,
                                ByRef outAvailabilityToChange As AvailabilityList,
                                ByRef outError As String) As Boolean
        Dim bResult As Boolean

        If FASTER = True Then
            bResult = SendAPIQuery(Of AvailabilityList)(Core.RequestType.GET, "", Client, "Availability", outOrigAvailability, outAvailabilityToChange, New Query(), outError)
        Else
            bResult = SendAPIQuery(Of AvailabilityList)(Core.RequestType.GET, "", Client, "Availability", outOrigAvailability, New Query(), outError)
            If bResult = True Then
                outAvailabilityToChange = JSONDeserialise(Of AvailabilityList)(JSONSerialise(outOrigAvailability))
            End If
        End If

        Return bResult

    End Function

    ''' <summary>
    ''' ExcludeEndDatesBefore is sent under the parameter name EndDate in year-month-day form, so
    ''' the server filters the list before it is returned.
    ''' </summary>
    Public Function GetAvailability(ByVal Client As String,
                            ByVal ExcludeEndDatesBefore As Date,
                            ByRef outOrigAvailability As AvailabilityList,
                            ByRef outAvailabilityToChange As AvailabilityList,
                            ByRef outError As String) As Boolean
        Dim bResult As Boolean

        If FASTER = True Then
            bResult = SendAPIQuery(Of AvailabilityList)(Core.RequestType.GET, "", Client, "Availability", outOrigAvailability, outAvailabilityToChange, New Query("EndDate", Format(ExcludeEndDatesBefore, "yyyy-MM-dd")), outError)
        Else
            bResult = SendAPIQuery(Of AvailabilityList)(Core.RequestType.GET, "", Client, "Availability", outOrigAvailability, New Query("EndDate", Format(ExcludeEndDatesBefore, "yyyy-MM-dd")), outError)
            If bResult = True Then
                outAvailabilityToChange = JSONDeserialise(Of AvailabilityList)(JSONSerialise(outOrigAvailability))
            End If
        End If

        Return bResult

    End Function

    ''' <summary>
    ''' Follows the same pattern as UpdateAccess; its copies are ByRef, so refreshed data
    ''' reaches the caller.
    ''' </summary>
    Public Function UpdateAvailability(ByVal AuditDescription As String,
                                ByVal Client As String,
                                ByRef OrigAvailability As AvailabilityList,
                                ByRef UpdatedAvailability As AvailabilityList,
                                ByRef RefreshLocalCopies As LocalCopyRefresh,
                                ByRef outWarnings As List(Of String),
                                ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer = True Then Return True

        Dim result As New Result(Of AvailabilityList)
        Dim jsonDiff As String = GetJSONDiff(Of AvailabilityList)(OrigAvailability, UpdatedAvailability)

        If jsonDiff.Replace(" ", "") = "{}" Then
            If RefreshLocalCopies.DoRefresh = True Then
                ' The reload uses the unfiltered overload, so after a no-change refresh the copies
                ' hold all availability even if they first came from the date-filtered
                ' GetAvailability.
                Return GetAvailability(Client, OrigAvailability, UpdatedAvailability, outError)
            Else
                Return True
            End If
        End If

        ' There are some changes...
        Dim q As New Query("Update", jsonDiff)
        If RefreshLocalCopies.DoRefresh = True Then
            q.Parameters.Add(New QueryParameter("Refresh", "True"))
        End If
        Dim bResult As Boolean = SendAPIQuery(Of Result(Of AvailabilityList))(Core.RequestType.POST, AuditDescription,
                    Client, "Availability", result, q, outError)

        outWarnings = New List(Of String)
        For i = 0 To result.Warnings.Count - 1
            outWarnings.Add(result.Warnings(i))
        Next

        If bResult = True AndAlso RefreshLocalCopies.DoRefresh = True Then
            If result.ReadItemFailed = False Then
                If FASTER = True Then
                    ' OrigAvailability takes the value APIClone returns; UpdatedAvailability is
                    ' passed in as well, and on the other branch both copies are rebuilt from
                    ' ReadItem.
                    OrigAvailability = APIClone(result.ReadItem, UpdatedAvailability)
                Else
                    OrigAvailability = JSONDeserialise(Of AvailabilityList)(JSONSerialise(result.ReadItem))
                    UpdatedAvailability = JSONDeserialise(Of AvailabilityList)(JSONSerialise(result.ReadItem))
                End If
            End If
            RefreshLocalCopies.RefreshFailed = result.ReadItemFailed
            RefreshLocalCopies.FailReason = result.ReadItemFailReason
        End If

        Return bResult

    End Function

#End Region

#Region "CustomisedAwards"

    ''' <summary>
    ''' The server answers with a list, and only its first item is used; any further items are
    ''' ignored.
    ''' </summary>
    Public Function GetCustomisedAwards(ByVal Client As String, ByRef outCustomisedAwards As CustomisedAwards, ByRef outError As String) As Boolean
        Dim rlResult As New ResultList(Of CustomisedAwards)
        Dim bResult As Boolean = SendAPIQuery(Of ResultList(Of CustomisedAwards))(Core.RequestType.GET, "", Client, "CustomisedAwards", rlResult, New Query(), outError)
        If bResult Then
            ' An empty list still counts as success, and the caller gets a new empty
            ' CustomisedAwards instead of Nothing.
            If rlResult.ReadItem.Items.Count = 0 Then
                outCustomisedAwards = New CustomisedAwards()
                Return bResult
            Else
                outCustomisedAwards = rlResult.ReadItem.Items(0)
            End If
        End If
        Return bResult

    End Function

    ''' <summary>
    ''' Each item returned with the Batches flag is placed in Items under its own Batch value. When
    ''' two items share a Batch value, the one later in the list is the one kept.
    ''' </summary>
    Public Function GetCustomisedAwardBatches(ByVal Client As String, ByRef outCustomisedAwardBatches As CustomisedAwardBatches, ByRef outError As String) As Boolean
        Dim rlResult As New ResultList(Of CustomisedAwards)
        Dim bResult As Boolean = SendAPIQuery(Of ResultList(Of CustomisedAwards))(Core.RequestType.GET, "", Client, "CustomisedAwards", rlResult, New Query("Batches", True), outError)
        If bResult Then
            ' The result object is created only on success, so on failure
            ' outCustomisedAwardBatches keeps whatever the caller passed in.
            outCustomisedAwardBatches = New CustomisedAwardBatches()
            For i = 0 To rlResult.ReadItem.Items.Count - 1
                Dim batch As CustomisedAwards = rlResult.ReadItem.Items(i)
                outCustomisedAwardBatches.Items(batch.Batch) = rlResult.ReadItem.Items(i)
            Next
        End If
        Return bResult
    End Function

    ''' <summary>
    ''' Sends the whole CustomisedAwards for replacement and returns only the success flag.
    ''' </summary>
    Public Function ReplaceCustomisedAwards(ByVal AuditDescription As String, ByVal Client As String, ByVal CustomisedAwards As CustomisedAwards, ByRef outError As String) As Boolean
        Dim result As Result(Of CustomisedAwards) = New Result(Of CustomisedAwards)()
        Return SendAPIQuery(Of Result(Of CustomisedAwards))(Core.RequestType.POST, AuditDescription, Client, "CustomisedAwards", result, New Query("Replace", JSONSerialise(CustomisedAwards)), outError)
    End Function
    Public Function ReplaceCustomisedAwards(ByVal AuditDescription As String, ByVal Client As String, ByVal SiteNames As List(Of String), ByVal CustomisedAwards As CustomisedAwards, ByRef outError As String) As Boolean
        Dim result As Result(Of CustomisedAwards) = New Result(Of CustomisedAwards)()
        Dim s As String = ""
        For i = 0 To SiteNames.Count - 1
            ' Site names are joined with tab characters and no tab at either end, so three names
            ' give name1, tab, name2, tab, name3. An empty list sends an empty Sites value.
            s &= If(i = 0, "", vbTab) & SiteNames(i)
        Next
        Return SendAPIQuery(Of Result(Of CustomisedAwards))(Core.RequestType.POST, AuditDescription, Client, "CustomisedAwards", result, New Query("Replace", JSONSerialise(CustomisedAwards), "Sites", s), outError)
    End Function
    Public Function ReplaceCustomisedAwardBatches(ByVal AuditDescription As String, ByVal Client As String, ByVal CustomisedAwardBatches As CustomisedAwardBatches, ByRef outError As String) As Boolean
        Dim result As Result(Of CustomisedAwardBatches) = New Result(Of CustomisedAwardBatches)()
        ' The Batches flag goes with Replace so the server treats the payload as the whole set of
        ' batches.
        Return SendAPIQuery(Of Result(Of CustomisedAwardBatches))(Core.RequestType.POST, AuditDescription, Client, "CustomisedAwards", result, New Query("Batches", True, "Replace", JSONSerialise(CustomisedAwardBatches)), outError)
    End Function

    Public Function UpdateCustomisedAwards(ByVal auditDescription As String, ByVal client As String, ByVal origCustomisedAwards As CustomisedAwards, ByVal updatedCustomisedAwards As CustomisedAwards, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then
            Return True
        End If
        Dim rResult As Result(Of CustomisedAwards) = New Result(Of CustomisedAwards)
        Dim jsonDiff As String = Me.GetJSONDiff(Of CustomisedAwards)(origCustomisedAwards, updatedCustomisedAwards)
        ' A request is sent only when the diff is not empty; on the no-change path the method
        ' returns True and outWarnings is left as the caller passed it.
        If Not (jsonDiff.Replace(" ", "") = "{}") Then
            Dim q As Query = New Query("Update", jsonDiff)
            Dim bResult As Boolean = SendAPIQuery(Of Result(Of CustomisedAwards))(RequestType.POST, auditDescription, client, "CustomisedAwards", rResult, q, outError)
            outWarnings = New List(Of String)
            ' Warnings are copied even when bResult is False, as in the other update methods.
            For i = 0 To rResult.Warnings.Count - 1
                outWarnings.Add(rResult.Warnings(i))
            Next
            Return bResult
        End If
        Return True
    End Function
#End Region

End Class
