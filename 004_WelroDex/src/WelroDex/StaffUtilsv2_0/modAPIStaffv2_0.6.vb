' Wraps staff reads, writes and member replacement against BridaToAPIv2_0. Each public function
' fills a request object (AuditRequest for reads, SiteRemovalRequest for writes and replacement)
' and passes it to DoProcess along with a worker routine. It then reads the returned request: a
' Nothing result fails quietly here, and a failed flag shows the returned error text in a message
' box. Writes can ask for a local-copy refresh; if that refresh fails, the user can retry by
' re-reading through Read until a read succeeds or they decline. Writes and replacement show any
' RemovedCodes as a message with one line per code, yet still return True.
Imports ObsaTo
Imports WelroDex.MessageBox

Namespace WelroDex.StaffUtilsv2_0
    Partial Public Module modAPIStaffv2_0

#Region "Read Staff"
        Public Function Read(ByVal Form As Form, ByVal SiteName As String, ByVal StaffId As Long, ByRef outOrigStaff As ObsaTo.Core.StaffListItem, ByRef outStaffToChange As ObsaTo.Core.StaffListItem, ByVal ReadDetailAsWell As Boolean, ByRef outOrigDetail As ObsaTo.Core.StaffDetailListItem, ByRef outDetailToChange As ObsaTo.Core.StaffDetailListItem, ByRef outOrigNotes As String, ByRef outNotesToChange As String, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean


            Dim _ReadStaffParams As New AuditRequest
            Dim oReadStaffResult As AuditRequest

            Read = False

            _ReadStaffParams.SiteCode = SiteName   'SiteName
            _ReadStaffParams.StaffId = StaffId    'StaffId
            ' The same ReadDetailAsWell flag later decides whether the detail outputs are filled,
            ' so the request and the copy-back stay in step.
            _ReadStaffParams.IsRemoved = ReadDetailAsWell
            _ReadStaffParams.CoreApi = BridaToAPIv2_0

            ' DoProcess runs QueryStaffItemWithNotes on the request and hands back the resulting
            ' AuditRequest, which this function then inspects.
            oReadStaffResult = DoProcess(Form, AddressOf QueryStaffItemWithNotes, _ReadStaffParams, "", "", False, ReEnableControlsOnSuccess, False)

            ' A Nothing result returns False with no message from this function, and every ByRef
            ' output keeps the value the caller passed in.
            If oReadStaffResult Is Nothing Then
                Return False
            End If

            ' IsSaved is the success flag on a read result. When it is False, its ErrorMessage is
            ' shown, and the outputs are again left untouched.
            If oReadStaffResult.IsSaved = False Then
                Call modMessageBox.Show(Form, oReadStaffResult.ErrorMessage, My.Application.Info.AssemblyName)
                Return False
            End If

            outOrigStaff = oReadStaffResult.OriginalStaffItem
            outStaffToChange = oReadStaffResult.UpdatedStaffItem
            ' When details were not requested, outOrigDetail and outDetailToChange are not
            ' assigned, so they hold whatever the caller supplied.
            If ReadDetailAsWell = True Then
                outOrigDetail = oReadStaffResult.OriginalDetailItem
                outDetailToChange = oReadStaffResult.UpdatedDetailItem
            End If
            ' The two notes outputs are taken from the result's DepartmentName and PayGroupName
            ' fields, in that order.
            outOrigNotes = oReadStaffResult.DepartmentName
            outNotesToChange = oReadStaffResult.PayGroupName

            Return True

        End Function

#End Region

#Region "Read Staff Details"
        Public Function ReadDetail(ByVal Form As Form, ByVal SiteName As String, ByVal ExcludeStaffTerminatedBefore As Date, ByRef outStaffDetail As ObsaTo.Core.StaffDetailList, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

            Dim _ReadStaffDetailParams As New AuditRequest
            Dim oReadStaffDetailResult As AuditRequest

            ReadDetail = False

            _ReadStaffDetailParams.SiteCode = SiteName   'SiteName
            ' The cutoff date travels in EffectiveDate. QueryStaffDetail receives it along with
            ' the site code, and no staff id is set.
            _ReadStaffDetailParams.EffectiveDate = ExcludeStaffTerminatedBefore
            _ReadStaffDetailParams.CoreApi = BridaToAPIv2_0

            oReadStaffDetailResult = DoProcess(Form, AddressOf QueryStaffDetail, _ReadStaffDetailParams, "", "", False, ReEnableControlsOnSuccess, False)

            If oReadStaffDetailResult Is Nothing Then
                ReadDetail = False
                Exit Function
            End If

            If oReadStaffDetailResult.IsSaved = False Then
                Call modMessageBox.Show(Form, oReadStaffDetailResult.ErrorMessage, My.Application.Info.AssemblyName)
                ReadDetail = False
                Exit Function
            End If

            ' outStaffDetail is assigned only on this success path. Both failure paths above leave
            ' it unchanged.
            outStaffDetail = oReadStaffDetailResult.StaffDetails
            ReadDetail = True

        End Function
#End Region

#Region "Write Staff"
        Public Function Write(ByVal Form As Form, _
                              ByVal SiteName As String, _
                              ByVal RefreshLocalCopies As Boolean, _
                              ByRef OrigStaff As ObsaTo.Core.StaffListItem, _
                              ByRef ChangedStaff As ObsaTo.Core.StaffListItem, _
                              ByVal WriteDetailAsWell As Boolean, _
                              ByRef OrigDetail As ObsaTo.Core.StaffDetailListItem, _
                              ByRef DetailToChange As ObsaTo.Core.StaffDetailListItem, _
                              ByRef OrigNotes As String, _
                              ByRef ChangedNotes As String, _
                              Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
            Dim _WriteStaffParams As New SiteRemovalRequest
            Dim oWriteResult As SiteRemovalRequest

            Write = False

            _WriteStaffParams.SiteName3 = SiteName
            ' The before/after pairs and both notes strings go into the request, so the same
            ' fields can be read back from the result when the refresh succeeds.
            _WriteStaffParams.DetailAfter = DetailToChange
            _WriteStaffParams.SiteCodeFilter = OrigNotes
            _WriteStaffParams.StaffCodeFilter = ChangedNotes
            _WriteStaffParams.StaffItemAfter = ChangedStaff
            ' IsValid carries the WriteDetailAsWell flag to SaveStaffItemWithNotes.
            _WriteStaffParams.IsValid = WriteDetailAsWell
            _WriteStaffParams.StaffItemBefore = OrigStaff
            _WriteStaffParams.DetailBefore = OrigDetail

            _WriteStaffParams.CoreSession = BridaToAPIv2_0
            ' LocalRefresh is only created when a refresh is requested. The branch below reads
            ' LocalRefresh from the result only under the same condition.
            If RefreshLocalCopies = True Then
                _WriteStaffParams.LocalRefresh = New ObsaTo.Core.LocalCopyRefresh(True)
            End If

            oWriteResult = DoProcess(Form, AddressOf SaveStaffItemWithNotes, _WriteStaffParams, "", "", False, ReEnableControlsOnSuccess, False)

            If oWriteResult Is Nothing Then
                Return False
            End If

            ' If RefreshLocalCopies is False, none of the ByRef arguments are reassigned on
            ' success; the caller keeps the objects it passed in.
            If oWriteResult.Succeeded = True Then
                If RefreshLocalCopies = True Then
                    If oWriteResult.LocalRefresh.RefreshFailed = True Then
                        ' The retry re-reads by ChangedStaff.Mongo_Id, so it only applies when
                        ' that id is positive. With an id of 0 or below, the fail reason is shown
                        ' and False is returned, even though the write itself succeeded.
                        If ChangedStaff.Mongo_Id > 0 Then
                            If PromptForRetry(Form, oWriteResult.LocalRefresh.FailReason) = True Then
                                ' Each failed Read shows its own message, after which the user is
                                ' asked again with an empty reason. Declining at any prompt exits
                                ' the loop, and the function still returns True. A successful Read
                                ' overwrites all eight ByRef values.
                                Do While Read(Form, SiteName, ChangedStaff.Mongo_Id, OrigStaff, ChangedStaff, WriteDetailAsWell, OrigDetail, DetailToChange, OrigNotes, ChangedNotes, ReEnableControlsOnSuccess) = False
                                    If PromptForRetry(Form, "") = False Then
                                        Exit Do
                                    End If
                                Loop
                            End If
                        Else
                            Call modMessageBox.Show(Form, oWriteResult.LocalRefresh.FailReason, _
                                                    My.Application.Info.AssemblyName)
                            Return False
                        End If
                    Else
                        ' A successful refresh returns fresh before/after copies, so a later Write
                        ' compares against the saved state. Notes come back through SiteCodeFilter
                        ' (original) and StaffCodeFilter (changed).
                        OrigStaff = oWriteResult.StaffItemBefore
                        ChangedStaff = oWriteResult.StaffItemAfter
                        OrigDetail = oWriteResult.DetailBefore
                        DetailToChange = oWriteResult.DetailAfter
                        OrigNotes = oWriteResult.SiteCodeFilter
                        ChangedNotes = oWriteResult.StaffCodeFilter
                    End If
                End If

                oWriteResult.Succeeded = True
                ' The codes are joined with vbCrLf, adding a separator only before the second and
                ' later entries. Two codes become two lines with no trailing break.
                If oWriteResult.RemovedCodes.Count > 0 Then
                    Dim sFailReason As String = ""
                    Dim FCFRountine As Integer
                    For FCFRountine = 0 To (oWriteResult.RemovedCodes.Count - 1)
                        If sFailReason <> "" Then
                            sFailReason &= vbCrLf
                        End If
                        sFailReason &= oWriteResult.RemovedCodes(FCFRountine)
                    Next
                    Call modMessageBox.Show(Form, sFailReason, _
                                            My.Application.Info.AssemblyName)
                End If
                ' True here means the server write succeeded, whether or not the refresh was
                ' retried or declined.
                Write = True
            Else
                ' Write was set to False at the start, so this branch returns False after showing
                ' ErrorText.
                Call modMessageBox.Show(Form, oWriteResult.ErrorText, _
                                        My.Application.Info.AssemblyName)
            End If
        End Function

        ''' <summary>
        ''' List-based variant of Write. The site-level department, clock point and clock location
        ''' flags are not sent with the write; they are only passed to Read during a refresh retry.
        ''' </summary>
        Public Function Write(ByVal Form As Form, _
                              ByVal SiteName As String, _
                              ByVal UsingSiteLevelDepartments As Boolean, _
                              ByVal OnlyReadStaffSetToThisClockPoint As Boolean, _
                              ByVal UseClockLocations As Boolean, _
                              ByVal RefreshLocalCopies As Boolean, _
                              ByRef OrigStaff As ObsaTo.Core.StaffList, _
                              ByRef ChangedStaff As ObsaTo.Core.StaffList, _
                              Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
            Dim _WriteStaffParams As New SiteRemovalRequest
            Dim oWriteResult As SiteRemovalRequest

            Write = False

            _WriteStaffParams.SiteName3 = SiteName
            ' The whole lists are sent as before/after state for UpdateStaffRecord to apply.
            _WriteStaffParams.StaffListBefore = OrigStaff
            _WriteStaffParams.StaffListAfter = ChangedStaff

            _WriteStaffParams.CoreSession = BridaToAPIv2_0
            If RefreshLocalCopies = True Then
                _WriteStaffParams.LocalRefresh = New ObsaTo.Core.LocalCopyRefresh(True)
            End If

            oWriteResult = DoProcess(Form, AddressOf UpdateStaffRecord, _WriteStaffParams, "", "", False, ReEnableControlsOnSuccess, False)

            If oWriteResult Is Nothing Then
                Return False
            End If

            If oWriteResult.Succeeded = True Then
                If RefreshLocalCopies = True Then
                    If oWriteResult.LocalRefresh.RefreshFailed = True Then
                        ' Unlike the single-item Write, no id check comes first: any refresh
                        ' failure leads straight to the retry prompt.
                        If PromptForRetry(Form, oWriteResult.LocalRefresh.FailReason) = True Then
                            ' On success this Read overwrites OrigStaff and ChangedStaff. If every
                            ' attempt fails or the user declines, both keep the values passed in.
                            Do While Read(Form, SiteName, UsingSiteLevelDepartments, OnlyReadStaffSetToThisClockPoint, UseClockLocations, OrigStaff, ChangedStaff, ReEnableControlsOnSuccess, False, False, False) = False
                                If PromptForRetry(Form, "") = False Then
                                    Exit Do
                                End If
                            Loop
                        End If
                    Else
                        ' Without a refresh failure, the lists returned by the process replace the
                        ' caller's lists.
                        OrigStaff = oWriteResult.StaffListBefore
                        ChangedStaff = oWriteResult.StaffListAfter
                    End If
                End If

                ' This runs after the refresh or retry, so the local copy receives ChangedStaff as
                ' it stands after those steps. It only runs when SiteName matches the stored
                ' credentials' username.
                If SiteName = _comodFiles.AppCredentials.Username Then
                    StaffListStorage.StaffListFile.Write(Form, ChangedStaff)
                End If

                oWriteResult.Succeeded = True
                If oWriteResult.RemovedCodes.Count > 0 Then
                    Dim sFailReason As String = ""
                    Dim FCFRountine As Integer
                    For FCFRountine = 0 To (oWriteResult.RemovedCodes.Count - 1)
                        If sFailReason <> "" Then
                            sFailReason &= vbCrLf
                        End If
                        sFailReason &= oWriteResult.RemovedCodes(FCFRountine)
                    Next
                    Call modMessageBox.Show(Form, sFailReason, _
                                            My.Application.Info.AssemblyName)
                End If
                ' Returns True once the update succeeds, even if the local file was not written or
                ' removed codes were reported.
                Write = True
            Else
                Call modMessageBox.Show(Form, oWriteResult.ErrorText, _
                                        My.Application.Info.AssemblyName)
            End If
        End Function

#End Region

#Region "Config string conversion"
        ''' <summary>
        ''' Replaces staff for SiteName with ReplacementMembers through ReplaceSelectedStaff. No
        ''' local-copy refresh or retry is involved.
        ''' </summary>
        Public Function ReplaceSelectedMembers(ByVal Form As Form, _
                                               ByVal SiteName As String, _
                                               ByVal ReplacementMembers As ObsaTo.Core.StaffList, _
                                               Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
            Dim _ReplaceMembersParams As New SiteRemovalRequest
            Dim oReplaceMembersResult As SiteRemovalRequest

            ReplaceSelectedMembers = False

            ' The replacement list goes in StaffListResult, not in the before/after list fields
            ' that the list Write uses.
            _ReplaceMembersParams.StaffListResult = ReplacementMembers
            _ReplaceMembersParams.SiteName3 = SiteName
            _ReplaceMembersParams.CoreSession = BridaToAPIv2_0

            oReplaceMembersResult = DoProcess(Form, AddressOf ReplaceSelectedStaff, _ReplaceMembersParams, "", "", False, ReEnableControlsOnSuccess, False)

            If oReplaceMembersResult Is Nothing Then
                Return False
            End If

            ' Failure shows ErrorText and returns False. Nothing is written back to the caller,
            ' since the only list argument is ByVal.
            If oReplaceMembersResult.Succeeded = False Then
                Call modMessageBox.Show(Form, oReplaceMembersResult.ErrorText, _
                                        My.Application.Info.AssemblyName)
                Return False
            End If

            ' Removed codes are shown in the same one-per-line form as in Write. Reporting them
            ' does not make the call fail.
            If oReplaceMembersResult.RemovedCodes.Count > 0 Then
                Dim FCFRountine As Integer
                Dim sFailReason As String = ""

                For FCFRountine = 0 To (oReplaceMembersResult.RemovedCodes.Count - 1)
                    If sFailReason <> "" Then
                        sFailReason &= vbCrLf
                    End If
                    sFailReason &= oReplaceMembersResult.RemovedCodes(FCFRountine)
                Next

                Call modMessageBox.Show(Form, sFailReason, _
                                        My.Application.Info.AssemblyName)
            End If

            Return True

        End Function
#End Region

    End Module
End Namespace
