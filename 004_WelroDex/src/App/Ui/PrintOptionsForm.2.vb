' Sets up a landscape print-options form for one staff member's timesheets. The constructor reads
' page margins and the timesheet mode from the shared _comodFiles settings. It then stores the
' staff member, the first site and the staff list it was given, and calls LoadTimesheets last. The
' Load event only applies the skin and fits the form to the screen.
Imports WelroDex

Namespace App.Ui
Partial Friend Class PrintOptionsForm

    Inherits System.Windows.Forms.Form

    Friend WithEvents PrintDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog As System.Windows.Forms.PrintDialog
    Friend WithEvents OutputDialog As System.Windows.Forms.FolderBrowserDialog
    Private _isEvenPage As Boolean = False
    Private _closeRequested As Boolean = True
    ''' <summary>
    ''' The constructor replaces both of these default instances with its arguments.
    ''' </summary>
    Public SelectedStaff As clStaff = New clStaff
    Public StaffItems As ObsaTo.Core.StaffList = New ObsaTo.Core.StaffList
    Private _isDisposing As Boolean = False

    Public Sub New(ByVal currentStaff As clStaff, ByVal suppliedGarviDexStaffList As ObsaTo.Core.StaffList)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.PrintDocument.DefaultPageSettings.Margins.Left = _comodFiles.LocOpts.Printing.LeftMargin * 39.37
        Me.PrintDocument.DefaultPageSettings.Margins.Top = _comodFiles.LocOpts.Printing.TopMargin * 39.37
        Me.PrintDocument.DefaultPageSettings.Margins.Right = _comodFiles.LocOpts.Printing.RightMargin * 39.37
        Me.PrintDocument.DefaultPageSettings.Margins.Bottom = _comodFiles.LocOpts.Printing.BottomMargin * 39.37
        Me.PrintDocument.DefaultPageSettings.Landscape = True
        Me.PrintDocument.DocumentName = StringTable.StringTable.GetMessageText(225988)

        ' The label wording depends on whether the timesheet spans a fortnight.
        If _comodFiles.GarviDex.FortnightlyTimesheet Then
            Me.lblInstruct.Text = "Timesheet Ending"
        Else
            Me.lblInstruct.Text = "Week 1 Ending"
        End If

        SelectedStaff = currentStaff
        SelectedSite = Clone(_comodFiles.GarviDex.Sites(0))
        StaffItems = suppliedGarviDexStaffList
        LoadTimesheets()
    End Sub

    Private Sub OnFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

End Class
End Namespace
