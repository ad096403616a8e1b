' Declares three delegate signatures on the print options form for print, preview and page setup
' actions, each taking print data ByRef so the handler can replace it.
Namespace DepartmentPrinting
Partial Friend Class PrintOptionsForm
    Inherits System.Windows.Forms.Form

    Public Delegate Sub PrintRequestedHandler(Form As System.Windows.Forms.Form, ByRef NewPrintData As WelroDex.clPrintData, SelectedDepartments As List(Of String), isMgmnt As Boolean, isOptData2 As Boolean, isOptData1 As Boolean, PrintAllShifts As Boolean, siteCustomisedAward As ObsaTo.Core.CustomisedAward)

    ''' <summary>
    ''' Landscape is also ByRef, so a preview handler can change orientation for the caller.
    ''' </summary>
    Public Delegate Sub PreviewPrintAction(IsCompact As Boolean, IsManagement As Boolean, SelectedDepartments As List(Of String), ByRef NewPrintData As WelroDex.clPrintData, DoNotPrintRosterNames As Boolean, RosterByDepartment As Boolean, ByRef Landscape As Boolean)

    ''' <summary>
    ''' Takes the department list and roster-by-department flag along with the print data.
    ''' </summary>
    Public Delegate Sub PageSetupAction(ByRef NewPrintData As WelroDex.clPrintData, RosterByDepartment As Boolean, Departments As List(Of String))

End Class
End Namespace
