Imports System.Drawing.Printing

Namespace RosterPrinting
Partial Friend Class RosterPrintForm
    Inherits Form

    ''' <summary>
    ''' For forms built on this one: creates this form's own controls and leaves the derived form
    ''' to add its layout and call InitializeForm.
    ''' </summary>
    Protected Sub New()
        InitializeComponent()
    End Sub

    Friend Function GetPrintDocument() As PrintDocument
        Return PrintDocument1
    End Function

    Friend Shared Function GetPrintOptions(ByVal target As Object) As Object
        Return DirectCast(target, RosterPrintForm).PrintDocument1
    End Function

    Friend Shared Function GetLoadedRoster(ByVal target As Object) As Object
        Return DirectCast(target, RosterPrintForm).PrintDialog1
    End Function

    Friend Shared Function GetDepartmentsCheckList(ByVal target As Object) As CheckedListBox
        Return DirectCast(target, RosterPrintForm).chkDepartmentsList
    End Function

    ''' <summary>The index one past the last page button, so every page up to the end is taken.</summary>
    Friend Shared Function GetPageIndex(ByVal panel As Object) As Integer
        Return DirectCast(panel, ClientControls.ButtonListPanel).ItemCount
    End Function

    Friend Function GetPrintMonitor() As Image
        Return AppResources.ImageResources.PrintMonitor
    End Function

End Class
End Namespace
