' Keeps the number and date formats of the printed timesheet reports, a couple of staff lookup
' helpers and the order staff entries are listed in. It also holds a set of Shared accessors that
' take the form, or one of its controls, typed as Object, cast it and read or set one member.
' Because they use DirectCast, passing anything of another type throws InvalidCastException rather
' than returning Nothing.
Imports WelroDex

Namespace App.Ui
Partial Friend Class PrintOptionsForm
    Inherits System.Windows.Forms.Form

    ' Number and text formats of the printed timesheet reports.
    Private Const gFMTDblTime As String = ObsaTo.Core.csDecimalTimeFormat
    ''' <summary>
    ''' Two-digit day, then two-digit month, then four-digit year, separated by slashes.
    ''' </summary>
    Private Const gDateFormat As String = "dd/MM/yyyy"
    Private Const gcTAB As String = vbTab
    Private Const mNullString As String = ""

    ''' <summary>The name printed at the head of a report: the site being printed.</summary>
    Private ReadOnly Property gCompanyName As String
        Get
            ' Read on each use, so a report heading follows the site selected when printing, not
            ' the one selected when the form opened.
            Return SelectedSite.FullSiteName
        End Get
    End Property

    ''' <summary>Minutes shown as decimal hours, as in the other columns of the report.</summary>
    Private Shared Function FormatDuration(ByVal minutes As Integer) As String
        ' The / operator divides as Double, so 90 minutes gives 1.5 before formatting; integer
        ' division would print 1.
        Return Format(minutes / 60, gFMTDblTime)
    End Function

    ''' <summary>Whether the staff member with this code is in the staff list being printed.</summary>
    Private Shared Function ShowStaffOnTimesheet(ByVal staff As Object, ByVal staffCode As Object, ByVal includeTerminated As Boolean) As Boolean
        ' IndexOf gives -1 when no staff member has this code; terminated staff count as found
        ' only when includeTerminated is True.
        Return DirectCast(staff, clStaff).IndexOf(CStr(staffCode), includeTerminated) <> -1
    End Function

    Private Shared Function RunFindOrAddEntry(ByVal grid As Object, ByVal entryName As String) As Object
        ' The grid must really be a StaffRowBuilder, or the cast throws.
        Return DirectCast(grid, StaffRowBuilder).FindOrAddEntry(entryName)
    End Function

    ''' <summary>Orders staff entries by their sort key, then by name.</summary>
    Private NotInheritable Class EntryComparer
        ''' <summary>
        ''' The comparer holds no state, so one shared instance serves every sort.
        ''' </summary>
        Public Shared ReadOnly [Default] As New EntryComparer

        ''' <summary>
        ''' Ties on the sort key, compared case-insensitively in the current culture, fall back to
        ''' the name. Entries keyed "b" named Zed and "B" named Ann therefore sort Ann first.
        ''' </summary>
        Public Function CompareEntries(ByVal x As StaffEntry, ByVal y As StaffEntry) As Integer
            Dim result As Integer = String.Compare(x.SortKey, y.SortKey, StringComparison.CurrentCultureIgnoreCase)
            If result <> 0 Then Return result
            Return String.Compare(x.Name, y.Name, StringComparison.CurrentCultureIgnoreCase)
        End Function
    End Class

    ''' <summary>
    ''' The setters from here down to ConfigureFolderBrowser each cast both the target and the
    ''' value, so a value of the wrong type throws instead of leaving Nothing in the field.
    ''' </summary>
    Friend Shared Sub AssignPreviewDialog(ByVal target As Object, ByVal value As Object)
        DirectCast(target, PrintOptionsForm).PreviewDialog = DirectCast(value, GoodPrintPreviewDialog)
    End Sub

    Friend Shared Sub BindPrintDocument(ByVal target As Object, ByVal value As Object)
        DirectCast(target, PrintOptionsForm).PrintDocument = DirectCast(value, System.Drawing.Printing.PrintDocument)
    End Sub

    Friend Shared Sub ConfigurePrintDialog(ByVal target As Object, ByVal value As Object)
        DirectCast(target, PrintOptionsForm).PrintDialog = DirectCast(value, PrintDialog)
    End Sub

    Friend Shared Sub ConfigureFolderBrowser(ByVal target As Object, ByVal value As Object)
        DirectCast(target, PrintOptionsForm).OutputDialog = DirectCast(value, FolderBrowserDialog)
    End Sub

    Friend Shared Sub SetTimesheetRadio(ByVal target As Object, ByVal value As Object)
        DirectCast(target, PrintOptionsForm).rdoPrintTimesheet = DirectCast(value, RadioButton)
    End Sub

    ''' <summary>
    ''' The getters hand back whatever the matching field holds at the time, including what the
    ''' setters above last stored.
    ''' </summary>
    Friend Shared Function GetTimesheetRadio(ByVal target As Object) As RadioButton
        Return DirectCast(target, PrintOptionsForm).rdoPrintTimesheet
    End Function

    Friend Shared Function GetDetailedRadio(ByVal target As Object) As RadioButton
        Return DirectCast(target, PrintOptionsForm).rdoPrintDetailedComparison
    End Function

    Friend Shared Function GetFileButton(ByVal target As Object) As Object
        Return DirectCast(target, PrintOptionsForm).btnToFile
    End Function

    Friend Shared Function GetFormContent(ByVal target As Object) As GoodPrintPreviewDialog
        Return DirectCast(target, PrintOptionsForm).PreviewDialog
    End Function

    Friend Shared Function GetFormHost(ByVal target As Object) As PrintDialog
        Return DirectCast(target, PrintOptionsForm).PrintDialog
    End Function

    ''' <summary>
    ''' Setters from here on cast the target to the control type, not to this form, so they work on
    ''' any control of that type.
    ''' </summary>
    Friend Shared Sub SetPrintDialogSomePages(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, PrintDialog).AllowSomePages = value
    End Sub

    Friend Shared Sub SetListFormatting(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, ListControl).FormattingEnabled = value
    End Sub

    Friend Shared Sub SetSortItemHeight(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ListBox).ItemHeight = value
    End Sub

    Friend Shared Sub SetListCompatibleImages(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, ListView).UseCompatibleStateImageBehavior = value
    End Sub

    Friend Shared Sub ResizeFormClient(ByVal target As Object, ByVal value As Size)
        DirectCast(target, Form).ClientSize = value
    End Sub

    ''' <summary>
    ''' Runs layout at once, for example after the ClientSize change above, instead of waiting for
    ''' the next layout event.
    ''' </summary>
    Friend Shared Sub RefreshControlLayout(ByVal target As Object)
        DirectCast(target, Control).PerformLayout()
    End Sub

End Class
End Namespace
