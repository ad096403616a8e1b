' Defines small holder types nested in the roster form: a shift keyed by staff code and date,
' whose default indexed property yields a split record holding a department, a role and a start
' and end time.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Util

Namespace WelroDex
Partial Public Class RetroRoster
    Inherits System.Windows.Forms.Form

    Public Class clGShifthelper
        Public StaffCode As String
        Public RosterDate As DateTime

        ''' <summary>
        ''' Each read ignores all three arguments and returns a new split with default field values,
        ''' and an assignment stores nothing, so changes made through one read are not seen by the
        ''' next.
        ''' </summary>
        Default Public Property SplitFor(ByVal WhichGrid As C1FlexGrid, ByVal StaffCode As String, ByVal RosterDate As DateTime) As clGSplitHelper
            Get
                Return New clGSplitHelper()
            End Get
            Set(ByVal value As clGSplitHelper)
            End Set
        End Property

        Public Class clGSplitHelper
            Public Department As String
            Public Role As String
            Public StartTime As DateTime
            Public EndTime As DateTime
        End Class

    End Class

End Class

End Namespace
