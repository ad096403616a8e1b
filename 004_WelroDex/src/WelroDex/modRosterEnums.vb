Namespace WelroDex
''' <summary>
''' Names shared by the bulk staff import forms.
''' </summary>
Public Module modRosterEnums

    ''' <summary>
    ''' The record states of a bulk import row, as the classic form passes them to AddToListView,
    ''' and the columns that make up a row's key.
    ''' </summary>
    Public NotInheritable Class ColNames
        Public Const OKToCreate As String = "Add"
        Public Const Uploaded As String = "Update"
        Public Const OKToDelete As String = "Delete"
        Public Const Suspend As String = "Suspect"

        Public Const FirstName As String = "First Name"
        Public Const Surname As String = "Surname"
        Public Const SiteName As String = "Location Code"
        Public Const SiteNumber As String = "Pay Item Code"
    End Class

End Module
End Namespace
