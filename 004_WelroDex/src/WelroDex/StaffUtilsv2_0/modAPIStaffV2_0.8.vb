' Runs staff reads and writes for a site by filling a request object and passing it, with a
' handler delegate, to DoProcess, which returns the processed request or Nothing. Each function
' then turns the result into a Boolean plus outError and copies results back into its ByRef
' arguments. A True result can still come with a non-empty outError that carries newline-joined
' codes from the request, so callers must treat that as success with messages. Both Write
' overloads check the request's local copy refresh after a successful save and re-read the data
' when that refresh reports failure.
Imports ObsaTo.Core
Imports System.ServiceModel
Imports System.Collections.Generic
Imports MemCompressor

Namespace WelroDex.StaffUtilsv2_0
Partial Public Module modAPIStaffv2_0


    ''' <summary>
    ''' Saves a whole staff list by sending the before and after lists to UpdateStaffRecord, then
    ''' hands the stored lists back through OrigStaff and UpdatedStaff.
    ''' </summary>
    Public Function Write(ByVal WL As ObsaTo.Core, ByVal SiteName As String, ByRef OrigStaff As ObsaTo.Core.StaffList, ByRef UpdatedStaff As ObsaTo.Core.StaffList, ByRef outError As String) As Boolean

        Dim oWrite As New SiteRemovalRequest

        oWrite.SiteName3 = SiteName
        oWrite.StaffListBefore = OrigStaff
        oWrite.StaffListAfter = UpdatedStaff
        oWrite.CoreSession = WL
        ' The LocalRefresh object goes out with the request, and its RefreshFailed flag is checked
        ' below once the save has succeeded.
        oWrite.LocalRefresh = New ObsaTo.Core.LocalCopyRefresh(True)

        oWrite = DoProcess(Nothing, AddressOf UpdateStaffRecord, oWrite, "", "", False, True, False)

        If oWrite Is Nothing Then
            outError = gsDFTD
            Return False
        End If

        outError = ""
        If Not oWrite.Succeeded Then
            outError = oWrite.ErrorText
            Return False
        End If

        ' The save has succeeded by this point, so every path in this block returns True. outError
        ' is still "" here, so on a failed re-read the text from CreateObjectFromId becomes the
        ' whole message.
        If oWrite.LocalRefresh.RefreshFailed Then

            Dim oRead As New AuditRequest

            oRead.SiteCode = SiteName
            oRead.CoreApi = WL

            oRead = DoProcess(Nothing, AddressOf QueryStaffWithDepartments, oRead, "", "", False, True, False)

            If oRead Is Nothing Then
                outError = CStr(CreateObjectFromId(16708)) & outError
                Return True
            End If

            ' The caller's lists are replaced only when the re-read reports IsSaved; otherwise
            ' they keep the values that were sent.
            If oRead.IsSaved Then
                OrigStaff = oRead.OriginalStaffList
                UpdatedStaff = oRead.UpdatedStaffList
            Else
                outError = CStr(CreateObjectFromId(16708)) & outError
            End If

            Return True
        End If

        OrigStaff = oWrite.StaffListBefore
        UpdatedStaff = oWrite.StaffListAfter

        ' Codes are joined with a newline and no leading separator, so codes "A" and "B" give "A"
        ' newline "B".
        If oWrite.RemovedCodes.Count > 0 Then

            Dim T As Integer = oWrite.RemovedCodes.Count - 1
            For i As Integer = 0 To T
                outError &= If(outError = "", "", ControlChars.NewLine) & oWrite.RemovedCodes(i)
            Next

        End If

        Return True

    End Function

    ''' <summary>
    ''' Reads one staff item by StaffId, along with its notes and, if requested, its detail and HR
    ''' items, as original and to-change pairs.
    ''' </summary>
    Public Function Read(ByVal WL As ObsaTo.Core, ByVal SiteName As String,
                            ByVal StaffId As Long,
                            ByRef outOrigStaff As ObsaTo.Core.StaffListItem,
                            ByRef outStaffToChange As ObsaTo.Core.StaffListItem,
                            ByVal ReadDetailAsWell As Boolean,
                            ByRef outOrigDetail As ObsaTo.Core.StaffDetailListItem,
                            ByRef outDetailToChange As ObsaTo.Core.StaffDetailListItem,
                            ByVal GetHRDetail As Boolean,
                            ByRef outOrigHRDetail As ObsaTo.Core.HRStaffListItem,
                            ByRef outHRDetailToChange As ObsaTo.Core.HRStaffListItem,
                            ByRef outOrigNotes As String,
                            ByRef outNotesToChange As String,
                            ByRef outError As String) As Boolean

        ' The two request flags carry the caller's choices: IsRemoved takes ReadDetailAsWell and
        ' IsTerminated takes GetHRDetail.
        Dim oDo As New AuditRequest With {
            .SiteCode = SiteName,
            .StaffId = StaffId,
            .IsRemoved = ReadDetailAsWell,
            .CoreApi = WL,
            .IsTerminated = GetHRDetail
        }

        oDo = DoProcess(Nothing, AddressOf QueryStaffItemWithNotes, oDo, "", "", False, True, False)

        ' This path returns False without setting outError, so the caller sees whatever value it
        ' passed in.
        If oDo Is Nothing Then
            Return False
        End If

        If Not oDo.IsSaved Then
            outError = oDo.ErrorMessage
            Return False
        End If

        outOrigStaff = oDo.OriginalStaffItem
        outStaffToChange = oDo.UpdatedStaffItem
        ' The detail and HR outputs are left untouched unless their flag is set.
        If ReadDetailAsWell Then
            outOrigDetail = oDo.OriginalDetailItem
            outDetailToChange = oDo.UpdatedDetailItem
        End If
        If GetHRDetail Then
            outOrigHRDetail = oDo.OriginalHrItem
            outHRDetailToChange = oDo.UpdatedHrItem
        End If
        ' Both note strings come from the request's DepartmentName and PayGroupName properties.
        outOrigNotes = oDo.DepartmentName
        outNotesToChange = oDo.PayGroupName

        Return True

    End Function

    ''' <summary>
    ''' Saves one staff item, plus its detail and HR items and notes when flagged, through
    ''' SaveStaffItemWithNotes, and returns the stored state through the same ByRef arguments.
    ''' </summary>
    Public Function Write(ByVal WL As ObsaTo.Core, ByVal SiteName As String,
                            ByRef OrigStaff As ObsaTo.Core.StaffListItem,
                            ByRef ChangedStaff As ObsaTo.Core.StaffListItem,
                            ByVal WriteDetailAsWell As Boolean,
                            ByRef OrigDetail As ObsaTo.Core.StaffDetailListItem,
                            ByRef DetailToChange As ObsaTo.Core.StaffDetailListItem,
                            ByVal UpdateHRDetail As Boolean,
                            ByRef OrigHRDetail As ObsaTo.Core.HRStaffListItem,
                            ByRef HRDetailToChange As ObsaTo.Core.HRStaffListItem,
                            ByRef OrigNotes As String,
                            ByRef ChangedNotes As String,
                            ByRef outError As String) As Boolean

        ' IsValid carries WriteDetailAsWell and IsChanged carries UpdateHRDetail. The notes travel
        ' in SiteCodeFilter and StaffCodeFilter.
        Dim oDo As New SiteRemovalRequest With {
            .SiteName3 = SiteName,
            .StaffItemBefore = OrigStaff,
            .StaffItemAfter = ChangedStaff,
            .IsValid = WriteDetailAsWell,
            .DetailBefore = OrigDetail,
            .DetailAfter = DetailToChange,
            .IsChanged = UpdateHRDetail,
            .HrItemBefore = OrigHRDetail,
            .HrItemAfter = HRDetailToChange,
            .SiteCodeFilter = OrigNotes,
            .StaffCodeFilter = ChangedNotes,
            .CoreSession = WL,
            .LocalRefresh = New ObsaTo.Core.LocalCopyRefresh(True)
        }
        oDo = DoProcess(Nothing, AddressOf SaveStaffItemWithNotes, oDo, "", "", False, True, False)

        If oDo Is Nothing Then
            outError = gsDFTD
            Return False
        End If

        outError = ""

        If Not oDo.Succeeded Then
            outError = oDo.ErrorText
            Return False
        End If

        If oDo.LocalRefresh.RefreshFailed Then
            ' A changed item without a positive Mongo_Id cannot be re-read by id, so the refresh
            ' failure reason is returned as an error.
            If ChangedStaff.Mongo_Id <= 0 Then
                outError = oDo.LocalRefresh.FailReason
                Return False
            End If
            ' Read overwrites every ByRef argument in place. Its Boolean result is ignored, and
            ' its error text goes into a temporary made for the "" literal, so that text is lost.
            Read(WL, SiteName, ChangedStaff.Mongo_Id, OrigStaff, ChangedStaff, WriteDetailAsWell, OrigDetail, DetailToChange, UpdateHRDetail, OrigHRDetail, HRDetailToChange, OrigNotes, ChangedNotes, "")
        Else
            OrigStaff = oDo.StaffItemBefore
            ChangedStaff = oDo.StaffItemAfter
            OrigNotes = oDo.SiteCodeFilter
            ChangedNotes = oDo.StaffCodeFilter

            ' A zero Mongo_Id on a requested after-item triggers a re-read of the detail and HR
            ' pairs. VB copies ByRef property arguments back to oDo after the call, so the
            ' assignments below pick up the re-read values. The Nothing staff arguments drop the
            ' staff results.
            If (WriteDetailAsWell AndAlso oDo.DetailAfter.Mongo_Id = 0) OrElse (UpdateHRDetail AndAlso oDo.HrItemAfter.Mongo_Id = 0) Then
                Read(WL, SiteName, ChangedStaff.Mongo_Id, Nothing, Nothing, WriteDetailAsWell, oDo.DetailBefore, oDo.DetailAfter, UpdateHRDetail, oDo.HrItemBefore, oDo.HrItemAfter, OrigNotes, ChangedNotes, "")
            End If

            OrigDetail = oDo.DetailBefore
            DetailToChange = oDo.DetailAfter
            OrigHRDetail = oDo.HrItemBefore
            HRDetailToChange = oDo.HrItemAfter
        End If

        oDo.Succeeded = True

        ' Codes are appended to the empty outError with newline separators, the same way as in the
        ' list overload.
        If oDo.RemovedCodes.Count > 0 Then
            Dim T As Integer = oDo.RemovedCodes.Count - 1
            For i As Integer = 0 To T
                outError &= If(outError = "", "", ControlChars.NewLine) & oDo.RemovedCodes(i)
            Next
        End If

        Return True

    End Function

    ''' <summary>
    ''' Sends ReplacementMembers as the site's staff list result to ReplaceSelectedStaff.
    ''' </summary>
    Public Function ReplaceSelectedMembers(ByVal WL As ObsaTo.Core, ByVal SiteName As String, ByVal ReplacementMembers As ObsaTo.Core.StaffList, ByRef outError As String) As Boolean

        Dim ok As Boolean
        Dim sOrgError = ""
        Dim oDo = New SiteRemovalRequest
        With oDo
            .SiteName3 = SiteName
            .StaffListResult = ReplacementMembers
            .CoreSession = WL

            oDo = DoProcess(Nothing, AddressOf ReplaceSelectedStaff, oDo, "", "", False, True, False)
            ' The Do...Loop runs once. Exit Do serves as an early exit so that every path reaches
            ' the single Return ok.
            Do

                If oDo Is Nothing Then
                    outError = gsDFTD
                    ok = False
                    Exit Do
                End If

                If Not oDo.Succeeded Then
                    outError = oDo.ErrorText
                    ok = False
                    Exit Do
                End If

                ' T is -1 when there are no codes. The loop is then skipped, and outError keeps
                ' the value the caller passed in.
                Dim T As Integer = oDo.RemovedCodes.Count - 1
                If T >= 0 Then
                    For i As Integer = 0 To T

                        If sOrgError = "" Then
                            sOrgError = oDo.RemovedCodes(i)
                        Else
                            ' Codes here are joined with gsNL instead of ControlChars.NewLine.
                            sOrgError = sOrgError & gsNL & oDo.RemovedCodes(i)
                        End If

                    Next
                    outError = sOrgError
                End If

                ok = True

                Exit Do
            Loop
        End With

        Return ok

    End Function

    ''' <summary>
    ''' Saves the mobile clock user list lines for a site through SaveMobileStaffList.
    ''' </summary>
    Public Function UpdateMobileClockUserList(ByVal WL As ObsaTo.Core, ByVal SiteName As String, ByVal MobileStaffListFileLines As List(Of String), ByRef outError As String) As Boolean

        Dim oProc As New MobileUserListRequest
        With oProc
            ' The site name goes into the request's Title.
            .Title = SiteName
            .MobileStaffListFileLines = MobileStaffListFileLines
            .CoreApi = WL
        End With

        oProc = DoProcess(Nothing, AddressOf SaveMobileStaffList, oProc, "", "", False, True, False)

        If oProc Is Nothing Then
            outError = gsDFTD
            Return False
        End If

        Dim OK As Boolean
        ' IsActive is the success flag for this request. On success outError is reset only when
        ' codes exist; otherwise it keeps the caller's value.
        If oProc.IsActive Then
            If oProc.Codes.Count > 0 Then
                outError = ""
                For i As Integer = 0 To oProc.Codes.Count - 1
                    outError &= If(outError = "", "", vbNewLine) & oProc.Codes(i)
                Next
            End If
            OK = True
        Else
            OK = False
            ' On failure the request's Code property supplies the error text.
            outError = oProc.Code
        End If

        Return OK

    End Function
End Module
End Namespace
