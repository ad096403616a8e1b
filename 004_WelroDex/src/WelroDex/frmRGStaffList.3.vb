' Validates one tab of the staff-list report form. Hidden tabs pass, tab 0 fails when
' SRSites(False) returns zero, and tab 2 checks each range gated by its check call. Each failure
' queues a localized message, and the queued messages are shown together in one warning box. The
' tab is valid only when nothing was queued.
Imports SolriNia.API
Imports SolriNia.API.RosterGenServices
Imports SolriNia.API.RosterGenServices.WSRosterGen
Imports SolriNia.BridaTo.Utils
Imports MessageDialogs

Namespace WelroDex
Partial Public Class frmRGStaffList
  Inherits frmRGBaseReport

  Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
    Dim vResult As Boolean
    Dim infoString As String
    Dim vHasRequiredInformation As Boolean
    Dim vList As List(Of String)

    vHasRequiredInformation = True
    vList = New List(Of String)

    ' A hidden tab is accepted at once, with no checks and no message.
    If Not C1TabControl.TabPages(TabIndex).TabVisible Then
      vResult = True
      Return vResult
    End If

    ' Tabs other than 0 and 2 queue nothing, so they always pass.
    Select Case TabIndex

      Case 0
        vHasRequiredInformation = SRSites(False) <> 0
        If Not vHasRequiredInformation Then
          vList.Add(StringTable.StringTable.GetMessageText(549002))
          vHasRequiredInformation = False
        End If

      Case 2
        If DobGroupCheck(False) Then
          ' Compare returns zero or less when the start is on or before the end, so equal dates
          ' pass and a start later than its end queues the message.
          vHasRequiredInformation = (DateTime.Compare(dtpdobstart.Value, dtpDobEnd.Value) <= 0)
          If (Not vHasRequiredInformation) Then
            vList.Add(CStr(GetLocalizedText(585478)))
            vHasRequiredInformation = False
          End If
        End If
        If _chkStartdate(False) Then
          vHasRequiredInformation = (DateTime.Compare(dtpStartDateStart.Value, dtpstartdateend.Value) <= 0)
          If (Not vHasRequiredInformation) Then
            vList.Add(CStr(GetLocalizedText(585604)))
            vHasRequiredInformation = False
          End If
        End If
        If _chktermdate(False) Then
          vHasRequiredInformation = (DateTime.Compare(dtptermdatestart.Value, dtpTermDateEnd.Value) <= 0)
          If (Not vHasRequiredInformation) Then
            vList.Add(CStr(GetLocalizedText(585742)))
            vHasRequiredInformation = False
          End If
        End If

    End Select

    ' The result comes from the list count, not the last check, so a failed range is not masked by
    ' a later one that passes.
    vHasRequiredInformation = (vList.Count = 0)
    infoString = ""

    For Each info As String In vList
      infoString &= info
      ' Message 30732 is appended after every entry, including the last.
      infoString &= StringTable.StringTable.GetMessageText(30732)
    Next

    If (infoString <> "") Then
      MessageBoxCompat.ShowMessage(Me, infoString, MsgBoxStyle.Exclamation, Nothing)
    End If
    vResult = vHasRequiredInformation
    Return vResult
  End Function

End Class
End Namespace
