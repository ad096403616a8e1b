' Swaps the roster editor shown in the form's main panel and loads it from one of four sources: a
' roster date, a template folder, a rotating roster for a site, or the copy dialog raised by the
' roster list. Each loader follows the same sequence under a waiting overlay. It closes the side
' form, clears the main panel, discards the previous editor, creates a fresh one wired to
' RefreshAlerts, docks it to fill and then asks it to load. A failed load skips the state updates
' and only calls LoadMainView. A successful one first records in _alertLoadState which kind of
' roster is showing.
Imports System.ServiceModel
Imports WelroDex.Cloud.Session
Imports ObsaTo.Common.Reports
Imports ObsaTo.Core.DataSets
Imports SolriNia
Imports Reporting = ObsaTo.Common.Reports
Imports WelroDex.Cloud.Client.ClientBase
Imports WelroDex.Cloud.DataContracts.Enumerations
Imports ObsaTo
Imports ObsaTo.DataContracts.MobileRests
Imports ObsaTo.DataContracts.Enumerations
Imports ObsaTo.DataContracts.Requests
Imports ObsaTo.Core
Imports Rest_V2 = ObsaTo.Core.DataSets
Imports WelroDex.Cloud.DataContracts.Router
Imports App

Namespace WelroDex
Partial Public Class frmNewLookMain
   Inherits System.Windows.Forms.Form

#Region "Controls"
#End Region


   Public Sub DisposeOldUCTRosterControl()
      ' Cleanup runs when a roster view is registered or the leave template list returns a
      ' reference-typed object, so the stale control is released before a replacement is created.
      If GetRosterView() IsNot Nothing OrElse IsReferenceType(GetLeaveTemplateList(Me)) Then
         Dim ctl As Object = GetLeaveTemplateList(Me)
         RemoveControls(ctl)
         ' ConfigureRoster gets the control first and then Nothing, so the form holds no roster
         ' reference once the old control has been removed.
         ConfigureRoster(Me, ctl)
         ConfigureRoster(Me, Nothing)

         Try
            ' Any exception from the collection call is swallowed, so this cleanup step cannot
            ' stop a roster from loading.
            CollectGarbage()
         Catch ex As Exception

         End Try
      End If
   End Sub

   Public Sub GetUCTRosterControl()
      SetRosterView(New RosterForms2.RosterEditor())
      ' A fresh editor is built on every load, so the UpdateAlerts handler is attached once per
      ' editor instance.
      AddHandler CType(GetRosterView(), RosterForms2.RosterEditor).UpdateAlerts, AddressOf RefreshAlerts
   End Sub

#Region "Main Menu"

   Private Sub RefreshRoster(dte As Date, useWorkingRoster As Boolean)
      ' The overlay is disposed when the Using block exits, including through the early Return
      ' after a failed load.
      Using waitBox As New AppSettings.ControlHelpers.WaitingOverlay(Me)
         If GetPayrollButton(Me) IsNot Nothing Then
            CloseForm(GetPayrollButton(Me))
         End If
         OpenRosterList(Me, Nothing)
         ClearControls(GetControls(GetMainPanel(Me)))
         DisposeOldUCTRosterControl()
         GetUCTRosterControl()
         AddControl(GetControls(GetMainPanel(Me)), GetRosterView())
         SetDock(GetRosterView(), DockStyle.Fill)
         Dim ctlnew As RosterForms2.RosterEditor = CType(GetLeaveTemplateList(Me), RosterForms2.RosterEditor)
         RefreshView(ctlnew)
         ' The working roster _rosterV2 is passed only when useWorkingRoster is True, and
         ' otherwise the editor gets Nothing. If initialisation returns False, _alertLoadState
         ' keeps its previous value.
         If ctlnew.InitialiseRoster(dte, If(useWorkingRoster, _rosterV2, Nothing)) = False Then
            LoadMainView(Date.MinValue, Date.MinValue)
            Return
         End If
         SetVisible(GetLeaveTemplateList(Me), True)
         _alertLoadState = AlertLoadState.DateRoster
         LoadMainView(Date.MinValue, Date.MinValue)
      End Using
   End Sub

   Private Sub LoadRosterFile(ByVal folder As String, historic As Boolean)
      Using waitBox As New AppSettings.ControlHelpers.WaitingOverlay(Me)
         If GetRosterList(Me) IsNot Nothing Then
            GetTemplateListForm().Close()
         End If
         SetTemplateListForm(Nothing)
         ClearControls(CType(GetMainPanel(Me), Control).Controls)
         DisposeOldUCTRosterControl()
         GetUCTRosterControl()
         pnlMain.Controls.Add(CType(GetLeaveTemplateList(Me), Control))
         GetRosterView().Dock = DockStyle.Fill
         Dim ctl As RosterForms2.RosterEditor = CType(GetLeaveTemplateList(Me), RosterForms2.RosterEditor)
         ctl.LoadDepartmentFilters()
         ' historic decides whether _rosterV2 is handed to the template load, in the same way
         ' useWorkingRoster does in RefreshRoster.
         If ctl.LoadTemplate(folder, If(historic, _rosterV2, Nothing)) = False Then
            LoadMainView(Date.MinValue, Date.MinValue)
            Return
         End If
         SetVisible(GetLeaveTemplateList(Me), True)
         Me._alertLoadState = AlertLoadState.TemplateRoster
         ' The folder name is kept in _loggedInUser only after the template loads successfully.
         Me._loggedInUser = folder
         LoadMainView(Date.MinValue, Date.MinValue)
      End Using
   End Sub

   Private Sub ShowRosterMonth(ByVal site As Integer, historic As Boolean)
      Using waitBox As New AppSettings.ControlHelpers.WaitingOverlay(Me)
         If GetRotationList(Me) IsNot Nothing Then
            CloseForm(GetRotationList(Me))
         End If
         SetRotationListForm(Nothing)
         ClearControls(GetControls(pnlMain))
         DisposeOldUCTRosterControl()
         GetUCTRosterControl()
         CType(GetControls(GetMainPanel(Me)), Control.ControlCollection).Add(CType(GetLeaveTemplateList(Me), Control))
         SetDock(GetLeaveTemplateList(Me), DockStyle.Fill)
         Dim ctl As RosterForms2.RosterEditor = CType(GetRosterView(), RosterForms2.RosterEditor)
         ctl.LoadDepartmentFilters()
         If ctl.LoadRotatingRoster(site, If(historic, _rosterV2, Nothing)) = False Then
            LoadMainView(Date.MinValue, Date.MinValue)
            Return
         End If
         SetVisible(GetRosterView(), True)
         Me._alertLoadState = AlertLoadState.RotatingRoster
         ' The site number is kept in _retryCount only after the rotating roster loads
         ' successfully.
         Me._retryCount = site
         LoadMainView(Date.MinValue, Date.MinValue)
      End Using
   End Sub

   Private Sub ReloadRosterData(copyShifts As Boolean, copyLeave As Boolean, copyBreaks As Boolean, copyNotes As Boolean, useWorkingRoster As Boolean) Handles RosterListForm.CreateClicked
      Dim dlg As New Models.RosterCopyForm(_comodMain.GetRosterFileDates(Me, RosterHelpers.RosterDate, RosterHelpers.IsLocked, False, False, False, modSession.enumStatus.ALL, True, False, Nothing),
                                          RosterHelpers.GetTemplateNames(Me, True), False,
                                          copyShifts, copyLeave, copyBreaks, copyNotes, useWorkingRoster)
      ShowDialogWithOwner(dlg, Me)
      ' When the dialog's _proceedWithSave flag is set, the handler returns before touching the
      ' current roster or the panel.
      If dlg._proceedWithSave Then
         Return
      End If

      Using waitBox As New AppSettings.ControlHelpers.WaitingOverlay(Me)
         If GetPayrollButton(Me) IsNot Nothing Then
            CloseForm(GetRosterListForm())
         End If
         OpenRosterList(Me, Nothing)
         ClearControls(GetControls(GetMainPanel(Me)))
         DisposeOldUCTRosterControl()
         GetUCTRosterControl()
         ' Refresh calls are blocked before the editor joins the panel. They are unblocked only
         ' after leave, undo history and the API push are done, so intermediate states are not
         ' redrawn.
         CType(GetLeaveTemplateList(Me), RosterForms.RosterForm.ILeaveView).BlockCallsToRefreshMe()
         AddControl(pnlMain.Controls, CType(GetLeaveTemplateList(Me), Control))
         SetDock(GetRosterView(), DockStyle.Fill)
         If _comodFiles.Access.LoadAllSites Then
            ' With LoadAllSites, the shared RosterEntries list is replaced by an empty one before
            ' rosters for the chosen start date load, so entries from an earlier date don't carry
            ' over.
            RosterHelpers.RosterEntries = New List(Of RosterHelpers.RosterEntry)
            LoadRostersForDate(dlg.SelectedStartDate)
         End If
         Dim ctl As RosterForms2.RosterEditor = CType(GetLeaveTemplateList(Me), RosterForms2.RosterEditor)
         RefreshView(ctl)
         If ctl.LoadRosterForDate(dlg.SelectedStartDate, dlg._resetNames, dlg.PreviousRosterDate, dlg.CopyNames, dlg._templateRadioSelected, dlg.TemplateName, useWorkingRoster) = False Then
            LoadMainView(Date.MinValue, Date.MinValue)
            Return
         End If
         ' Leave is requested for the start date's year as text, so a start date in year 2025
         ' passes "2025".
         _comodMain.LoadLeaveDates(RosterHelpers.CurrentStaff, Nothing, dlg.SelectedStartDate.Year.ToString(), False, False)
         CType(GetLeaveTemplateList(Me), RosterForms.RosterForm.ILeaveView).populateLeave()
         ' Undo history is cleared so earlier edits cannot be undone into the newly loaded roster.
         _comodMain.rstUndoRedo.Reset()
         SendRosterToApi()
         GetRosterView().UnblockCallsToRefreshMe(True)
         SetVisible(GetLeaveTemplateList(Me), True)
      End Using
      ' Unlike the other loaders, this handler sets the alert state and updates the main view
      ' after the overlay has been disposed.
      _alertLoadState = AlertLoadState.DateRoster
      LoadMainView(Date.MinValue, Date.MinValue)
   End Sub

#End Region

End Class
End Namespace
