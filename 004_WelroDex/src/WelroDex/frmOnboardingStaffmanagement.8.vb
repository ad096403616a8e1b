Namespace WelroDex
Partial Public Class frmOnboardingStaffManagement
    Inherits Form

    ''' <summary>
    ''' Records which screen opened this form.
    ''' </summary>
    Public Enum eFormEntryMode
        FromOnboardingMenu
        FromOnboardingStaffList
        FromStaffEdit
    End Enum

    ''' <summary>
    ''' Whether staff are being added, edited or reviewed.
    ''' </summary>
    Public Enum eEditmodes
        Adding_Staff
        Editing_Staff
        Reviewing_Staff
    End Enum

    Public Delegate Sub InformationChangedEventHandler()


End Class
End Namespace
