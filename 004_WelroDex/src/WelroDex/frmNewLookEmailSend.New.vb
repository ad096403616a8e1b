Namespace WelroDex
Partial Public Class frmNewLookEmailSend

    ''' <summary>
    ''' The email form for the roster starting StartDate: Roster is the roster being published,
    ''' Differences the staff whose shifts changed since the last publish (Nothing for a first
    ''' publish). The departments offered are the user's own (loadNewCboDepts), not the
    ''' editor's DepartmentFilter.
    ''' </summary>
    Public Sub New(ByVal StartDate As Date, ByVal Roster As clRoster, ByVal Differences As SortedList(Of String, String), ByVal RosterType As modEnums.enumRosterType, ByVal DepartmentFilter As String)
        Me.New()
        NewLookMtStartDate = StartDate
        NewLookRosterObjectPassedIn = Roster
        ListOfChangedStaffCodes = Differences
        ShowDiffList = (Differences IsNot Nothing)
        Me.RosterType = RosterType
        PublishedDepartments = New List(Of String)
        PublishedStaff = New List(Of String)
    End Sub

End Class
End Namespace
