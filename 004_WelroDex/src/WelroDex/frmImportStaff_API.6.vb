' Reads staff data into two staff lists and passes one of them to ImportStaffRows along with a new
' staff object and two counters. It then writes both lists back under an owner chosen from the
' payroll settings. A copy of the location-exclusive list is stored in _comodFiles.StaffAPI, and a
' message reports the counters.
Namespace WelroDex
Partial Public Class frmImportStaff_API
    Inherits Form

    Private Sub ImportStaff()
        ' Both counters start at zero, so if ReadStaff returns False the message below still shows
        ' a row count of 0.
        Dim lStaffRow As Integer = 0
        Dim lColumn As Integer = 0
        Dim lStaffAPI As New ObsaTo.Core.StaffList
        Dim lExclusiveToLocationAPI As New ObsaTo.Core.StaffList

        If ReadStaff(Me, gbUsingSiteLevelDepartments, False, GarvidexSettings.Sites(SiteIndex).SiteName, Nothing, lStaffAPI, lExclusiveToLocationAPI, False, False, False, False, True, False, True, Nothing, False) Then

            Dim p_Staff As New clStaffExt
            ImportStaffRows(lExclusiveToLocationAPI, p_Staff, lStaffRow, lColumn)

            If GarvidexSettings.CentralisedPayrollBureau AndAlso GarvidexSettings.ThisLocationIsPayrollBureau Then
                Dim lStaffOwner As String = GarvidexSettings.Sites(SiteIndex).SiteName
                ' GetSiteIndex can return -1, which the next check guards against before Sites is
                ' indexed.
                Dim lSiteIndex As Integer = GetSiteIndex(GarvidexSettings.Sites, lStaffOwner)

                'does this site have its own payroll
                If lSiteIndex <> -1 AndAlso GarvidexSettings.Sites(lSiteIndex).SeparatePayrollForMainSite <> "" Then
                    ' The owner switches to the separate payroll site only if that site name is
                    ' itself found in Sites; otherwise the current site stays the owner.
                    If GarvidexSettings.Sites.IndexOf(GarvidexSettings.Sites(lSiteIndex).SeparatePayrollForMainSite) <> -1 Then
                        'this site has a separate payroll so the staff belong to the payroll site
                        lStaffOwner = GarvidexSettings.Sites(lSiteIndex).SeparatePayrollForMainSite
                    End If
                End If

                WriteStaffAPI2_0(Me, lStaffOwner, False, lStaffAPI, lExclusiveToLocationAPI, True, False)
            Else
                ' Outside the payroll bureau case, the session username is passed in place of a
                ' site name as the owner.
                WriteStaffAPI2_0(Me, Cloud.Session.modSession.Username, False, lStaffAPI, lExclusiveToLocationAPI, True, False)
            End If

            If ObsaTo.Core.FASTER Then
                _comodFiles.StaffAPI = ObsaTo.Core.APIClone(Of ObsaTo.Core.StaffList)(lExclusiveToLocationAPI)
            Else
                ' Serialising and then deserialising builds a new list object, so the stored
                ' StaffAPI is separate from the local list.
                _comodFiles.StaffAPI = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.StaffList)(ObsaTo.Core.JSONSerialise(lExclusiveToLocationAPI, New String() {}))
            End If
        End If

        ' A non-zero column count selects the longer message that includes both counters.
        If lColumn > 0 Then
            Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(lStaffRow) & CStr(GetResourceItem(348724)) & CStr(lColumn) & Global.StringTable.StringTable.GetMessageText(348798), MsgBoxStyle.OkOnly, Nothing)
        Else
            Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(lStaffRow) & CStr(GetResourceItem(348858)), MsgBoxStyle.OkOnly, Nothing)
        End If

    End Sub

End Class
End Namespace
