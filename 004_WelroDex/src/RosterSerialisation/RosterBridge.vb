' Adapts roster lookups for callers. The support check reports no support for any value, and the
' adjacent-day lookup passes the form, date range and filter choice to a _comodSerialise routine
' that finds the days around that range.
Imports WelroDex


Namespace RosterSerialisation
Module RosterBridge


    ''' <summary>
    ''' Returns False for every input, including Nothing or an empty string, so a caller branching
    ''' on it always sees the unsupported case.
    ''' </summary>
    Public Function IsSupported(ByVal d_Value As String) As Boolean
        Return False
    End Function
  


    Public Sub GetAdjacentRosterDays(ByVal d_Form As Form, ByVal d_Staff As clStaff, ByVal d_StaffList As ObsaTo.Core.StaffList,
                                     ByVal d_StartDate As Date, ByVal d_EndDate As Date,
                                     ByRef d_FirstDayOfPrevRoster As clRoster.clDay, ByRef d_FirstDayOfNextRoster As clRoster.clDay,
                                     ByRef d_WLFirstDayOfPrevRoster As SolriNia.Core.RosterDay, ByRef d_WLFirstDayOfNextRoster As SolriNia.Core.RosterDay,
                                     ByRef d_FirstDayOfPrevRoster_PureAPI As ObsaTo.Core.Roster.Day, ByRef d_FirstDayOfNextRoster_PureAPI As ObsaTo.Core.Roster.Day,
                                     Optional ByVal d_UseActiveFilters As Boolean = True)
        ' Only the PureAPI day pair is handed to the routine, along with the date range and the
        ' filter flag, which stays True unless the caller passes False.
        Call _comodSerialise.GetLastDayOfPrevRosterOrTSAndFirstDayOfNextRosterOrTS_PureAPI(d_Form, d_StartDate, d_EndDate,
                                                                      d_FirstDayOfPrevRoster_PureAPI, d_FirstDayOfNextRoster_PureAPI, d_UseActiveFilters)
    End Sub

     
End Module
End Namespace
