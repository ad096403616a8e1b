' Declares a nested enumeration with five named values inside the partial form class.
Imports ClickSend
Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core
Imports ObsaTo.SharedCore


Namespace WelroDex
Partial Public Class frmNewLookMessageCentre
    Inherits Form

    ''' <summary>
    ''' Values are implicit and follow declaration order, so Email is 0 and Mobile_Clocking_Notes is
    ''' 4.
    ''' </summary>
    Public Enum enTabs
        Email
        SMS
        Time_Clocking_Notes
        Staff_Portal_Notifications
        Mobile_Clocking_Notes
    End Enum

End Class
End Namespace
