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

    ''' <summary>
    ''' Fixed entries of the form: the first item of the department and pay group lists, which
    ''' stands for none, and the empty page the preview browser starts on.
    ''' </summary>
    Private NotInheritable Class ResString
        Public Const AddNewDepartment As String = ""
        Public Const Blank As String = "about:blank"
    End Class


End Class
End Namespace

Namespace WelroDex.Cloud
    Friend Module CloudMessages
        ''' <summary>Prefix of the errors the cloud forms raise, naming where they came from.</summary>
        Friend Const strModule As String = "WelroDex.Cloud: "
    End Module
End Namespace
