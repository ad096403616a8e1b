' Loads a template or a numbered rotating roster into the editor, either from a roster passed in
' or from storage. Both loaders follow the same sequence. They set the week for the roster type,
' obtain CurrentRoster and GeneratedRoster, and add user permissions to the read-only flag. They
' then initialise the view while refresh calls are blocked, and set mbChangedForNewLook according
' to where the roster came from.
Imports ObsaTo.Core
Imports WelroDex
Imports WelroDex._comodFiles

Namespace RosterForms2
    Partial Friend Class RosterEditor
        Inherits WelroDex.uctRosterAPIv2_0

        Public Function LoadTemplate(ByVal templateName As String, Optional ByVal sourceRoster As Roster = Nothing) As Boolean
            SetRosterWeek(modEnums.enumRosterType.TEMPLATE, Now())
            Dim isReadOnly As Boolean = False
            If sourceRoster IsNot Nothing Then
                _isEditable = True
                If FASTER Then
                    ' The copy comes from APIClone when FASTER is set; otherwise it comes from a
                    ' JSON serialise and deserialise round trip.
                    CurrentRoster = APIClone(Of Roster)(sourceRoster)
                Else
                    CurrentRoster = JSONDeserialise(Of Roster)(JSONSerialise(sourceRoster, New String() {}))
                End If
                ' GeneratedRoster starts as a new Roster spanning the copied roster's start and
                ' end dates.
                GeneratedRoster = New Roster(CurrentRoster.StartDate, CurrentRoster.EndDate)
            Else
                Dim ownerForm As Form = Me.ParentForm
                ' When ReadTemplate returns False, the method returns False before refresh is
                ' blocked or anything is initialised, so no block is left unmatched.
                If Not _comodSerialise.ReadTemplate(ownerForm, App.RosterHelpers.RosterDate, templateName, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Nothing, Nothing, GeneratedRoster, CurrentRoster, Nothing, True, True, isReadOnly, True, True) Then
                    Return False
                End If
            End If
            ' Read-only is also forced for a non-admin user for whom Access.Allowed reports
            ' DENY_MODIFY_ROSTERS. Being admin skips only this check, not a read-only result
            ' already set by loading.
            isReadOnly = isReadOnly OrElse (Not _comodFiles.Access.IsAdmin() AndAlso _comodFiles.Access.Allowed(enumUserPerm.DENY_MODIFY_ROSTERS))
            ' Refresh calls stay blocked until UnblockCallsToRefreshMe at the end, spanning
            ' initialisation and every control change below.
            BlockCallsToRefreshMe()
            InitialiseRoster(modEnums.enumRosterType.TEMPLATE, isReadOnly, Nothing, templateName, True)
            ' A finalised template hides the add button and the copy-from list, disables copy and
            ' edit, and gives finalise the lock style. Delete stays shown only if it was shown and
            ' CanDelete allows it.
            If CurrentRoster.Finalised Then
                If IsShown(btnDelete) Then
                    SetShown(GetDeleteControl(Me), CanDelete(_comodFiles.Access))
                End If
                GetFinaliseButton(Me).Text = StringTable.StringTable.GetMessageText(982756)
                nlbtnFinalise.Style = NewButton.NewButtonStyle.LOCK
                SetShown(GetAddButton(Me), False)
                SetShown(cboCopyFrom, False)
                GetCopyControl(Me).Enabled = False
                GetEditControl(Me).Enabled = False
            End If
            ' The flag is True only when a source roster was copied in rather than read from
            ' storage.
            If sourceRoster Is Nothing Then
                mbChangedForNewLook = False
            Else
                mbChangedForNewLook = True
            End If
            FixSplitDepartment()
            UnblockCallsToRefreshMe(True)
            Return True
        End Function

        Public Function LoadRotatingRoster(ByVal rosterNumber As Integer, Optional ByVal sourceRoster As Roster = Nothing) As Boolean
            SetRosterWeek(modEnums.enumRosterType.ROTATING_ROSTER, Now())
            Dim isReadOnly As Boolean = False
            If sourceRoster IsNot Nothing Then
                _isEditable = True
                If FASTER Then
                    CurrentRoster = APIClone(sourceRoster)
                Else
                    CurrentRoster = JSONDeserialise(Of Roster)(JSONSerialise(sourceRoster, New String() {}))
                End If
                GeneratedRoster = New Roster(CurrentRoster.StartDate, CurrentRoster.EndDate)
            Else
                Dim ownerForm As Form = Me.ParentForm
                If Not _comodSerialise.ReadRotatingRoster(ownerForm, App.RosterHelpers.RosterDate, rosterNumber, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Nothing, Nothing, GeneratedRoster, CurrentRoster, Nothing, True, True, isReadOnly, True, True) Then
                    Return False
                End If
            End If
            isReadOnly = isReadOnly OrElse (Not _comodFiles.Access.IsAdmin() AndAlso _comodFiles.Access.Allowed(enumUserPerm.DENY_MODIFY_ROSTERS))
            BlockCallsToRefreshMe()
            ' Rotating rosters pass their number and an empty name, whereas templates pass Nothing
            ' and the template name. No finalised-state handling follows here.
            InitialiseRoster(modEnums.enumRosterType.ROTATING_ROSTER, isReadOnly, rosterNumber, "", True)
            If sourceRoster Is Nothing Then
                mbChangedForNewLook = False
            Else
                mbChangedForNewLook = True
            End If
            FixSplitDepartment()
            UnblockCallsToRefreshMe(True)
            Return True
        End Function
    End Class
End Namespace
