' Adds to the partial form class an enumeration of four leave-related categories plus All.
Imports WelroDex
Imports C1.Win.C1FlexGrid
Namespace WelroDex
Partial Public Class frmSportalLeaveRequestRestrictions
    Inherits System.Windows.Forms.Form

    Public Enum eWhatAcctivity
        LeaveDateRestrictions
        LeaveMaxCounts
        LeaveEmailAddress
        LeaveVisibility
        ''' <summary>
        ''' With no explicit values, All is 4, after the four specific members.
        ''' </summary>
        All
    End Enum

End Class
End Namespace
