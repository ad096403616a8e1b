Namespace RosterUi.RosterControls
''' <summary>
''' A roster view the main window can hold: it sends its roster out (printed, by department or
''' two pages wide) and fills in the staff's leave.
''' </summary>
Public Interface RosterControl
    Sub ExtSend(ByVal SendByDepartment As Boolean, ByVal TwoPagesWide As Boolean, Optional ByVal PassedForm As Form = Nothing, Optional ByVal deptList As List(Of String) = Nothing, Optional ByVal ForceShowDepartmentOptions As Boolean = False)
    Sub populateLeave()
End Interface
End Namespace
