' Declares three delegate signatures on the roster print form, each taking a department list and a
' clPrintData passed ByRef, so a handler can replace the caller's instance.
Namespace RosterPrinting
    Partial Friend Class RosterPrintForm
        Inherits System.Windows.Forms.Form

        Public Delegate Sub PrintRequestHandler(ByRef EmployeeData As WelroDex.clPrintData, SelectedDepartments As List(Of String), frm As Form, EmployeeCode As String)

        ''' <summary>
        ''' Landscape is also ByRef, so a handler can pass the chosen page orientation back to its
        ''' caller.
        ''' </summary>
        Public Delegate Sub ExportHandler(IsCompact As Boolean, IsManagement As Boolean, SelectedDepartments As List(Of String), ByRef NewPrintData As WelroDex.clPrintData, DoNotPrintRosterNames As Boolean, RosterByDepartment As Boolean, ByRef Landscape As Boolean)

        Public Delegate Sub PageChangedHandler(IsMgmnt As Boolean, IsCompact As Boolean, ByRef NewPrintData As WelroDex.clPrintData, SelectedDepartments As List(Of String), RosterByDepartment As Boolean, PrintHours As Boolean, OnlyInclude As Boolean)

    End Class
End Namespace
