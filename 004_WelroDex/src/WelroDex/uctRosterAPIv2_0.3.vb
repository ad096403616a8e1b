Namespace WelroDex
Partial Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl
    Implements frmStaffSelect_API.iParent
    Implements RosterForms.RosterForm.ILeaveView
    Implements RosterDayPicker.DayPickerForm.IDayCopyTarget
    Implements ReportLibrary.DayRosterForm.IRosterCopier

    ' Repeats UpdateAlerts of uctRosterAPIv2_0.vb (line 44), the copy that is built.
#If False Then
    Public Event UpdateAlerts As RosterForms.RosterForm.ILeaveView.UpdateAlertsHandler Implements RosterForms.RosterForm.ILeaveView.UpdateAlerts
#End If

#Region "Form level variables"
#End Region

    ''' <summary>
    ''' Returns true if the roster has been finalised, otherwise false.
    ''' </summary>
    Public Function RosterIsFinalised() As Boolean
        ' When the settings do not allow finalising rosters, this always returns False, even if
        ' the roster itself is marked finalised.
        If _comodFiles.GarviDex.AllowFinalisingRosters = False Then Return False
        ' Only ROSTER and TEMPLATE types read mRoster, so mRoster must be set for them. Every
        ' other roster type reports False.
        If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER OrElse App.RosterHelpers.RosterType = modEnums.enumRosterType.TEMPLATE Then Return mRoster.Finalised Else Return False
    End Function

    ''' <summary>
    ''' Asks the host to close this user control.
    ''' </summary>
    Public Sub RaiseNeedsCloseEvent()
        ' If no handler is attached, nothing happens.
        RaiseEvent NeedsClose()
    End Sub

    Public Overridable Function GetShiftControlParent() As Control
        Return Me
    End Function

    Public Overridable Function GetCurrentDayIndex() As Integer
        Return tbcRoster.SelectedIndex
    End Function

    Public Overridable Function NewLookDayStrip() As ClientControls.ButtonListPanel
        ' The base returns Nothing, so callers must check before using the strip.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a clRoster object containing details of the roster who's day tab is currently selected.
    ''' </summary>
    Public Function GetRoster() As clRoster Implements RosterForms.RosterForm.ILeaveView.GetRoster
        GetRoster = WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(App.RosterHelpers.RosterDate, mRoster)
    End Function

    ''' <summary>
    ''' Returns a RosterAPI1_0 version of the roster.
    ''' </summary>
    Public Function GetRosterAPIv1_0() As SolriNia.Core.Roster Implements RosterForms.RosterForm.ILeaveView.GetRosterAPIv1_0
        ' This control holds no API 1.0 roster, so callers always get Nothing and must handle it.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the API 2.1 version of the current roster.
    ''' </summary>
    Public Function GetRosterAPIv2_0() As ObsaTo.Core.Roster Implements RosterForms.RosterForm.ILeaveView.GetRosterAPIv2_0
        Return mRoster
    End Function

    ''' <summary>
    ''' Getter so other classes can use the current filter.
    ''' </summary>
    Public Function GetDepartmentFilter() As System.Collections.Generic.List(Of String) Implements RosterForms.RosterForm.ILeaveView.GetDepartmentFilter
        ' Returns the list itself, so changes made by a caller also change this control's filter.
        ' It is Nothing until assigned.
        Return msNewDepartmentFilter
    End Function

    Public Sub SetParent(Parent As Control) Implements RosterForms.RosterForm.ILeaveView.SetParent
        Me.Parent = Parent
    End Sub

    Public Sub InitialiseDepartments() Implements RosterForms.RosterForm.ILeaveView.InitialiseDepartments
    End Sub

    ''' <summary>
    ''' Returns the color of the font used for the staff name buttons.
    ''' </summary>
    Private Function GetStaffButtonForeColor() As System.Drawing.Color
        ' White is used only when both the rebrand and dark mode are on. Otherwise the system text
        ' colour is kept.
        If modRebrand.ENABLE_REBRAND AndAlso _comodMain.UseRebrandDarkMode() = True Then
            Return System.Drawing.Color.White
        End If
        Return System.Drawing.SystemColors.ControlText
    End Function

    Public Sub DoBringToFront() Implements RosterForms.RosterForm.ILeaveView.DoBringToFront
        Me.BringToFront()
    End Sub

End Class
End Namespace
