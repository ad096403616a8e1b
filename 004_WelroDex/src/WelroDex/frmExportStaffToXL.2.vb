' On construction the form builds its controls; on load it fills sites, then the fields to
' display, then a data table, and finally picks a default save type. Its grids, tabs, check boxes
' and buttons are WithEvents fields so that Handles clauses can bind their events.
Namespace WelroDex
Partial Public Class frmExportStaffToXL
    Inherits System.Windows.Forms.Form

    ''' <summary>Builds the form's controls (BuildLayout is its designer part).</summary>
    Public Sub New()
        BuildLayout()
    End Sub

    ''' <summary>
    ''' Assigning a different control to a WithEvents field moves any Handles-bound handlers to the
    ''' new control.
    ''' </summary>
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents grdsites As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents chkSelSites As System.Windows.Forms.CheckBox
    Friend WithEvents SiteTabs As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents grdFields As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpstaff As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents chkboxes As System.Windows.Forms.CheckedListBox
    Friend WithEvents butRefresh As System.Windows.Forms.Button
    Friend WithEvents grdStaff As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents butSave As System.Windows.Forms.Button
    Friend WithEvents cmbSaveType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents butExit As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button

    ''' <summary>
    ''' Load is raised once, after the constructor and before the form is first shown.
    ''' </summary>
    Private Sub HandleFormLoad(sender As Object, e As EventArgs) Handles MyBase.Load
        ' This Shared setting turns off the cross-thread check for every control in the process,
        ' not only this form.
        CheckForIllegalCrossThreadCalls = False
        ' Moves the form 10000 pixels up, far above the visible screen area.
        Me.Top -= 10000

        LoadSites()
        LoadFieldsToDisplay()
        MakeDatatable()
        ' This throws ArgumentOutOfRangeException if the combo has no items at this point;
        ' otherwise it selects the first item.
        cmbSaveType.SelectedIndex = 0

    End Sub

End Class
End Namespace
