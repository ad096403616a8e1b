' Sets up a new-look version of the inherited qualifications form and sizes its employee column
' widths to fit their text. The constructor copies the inherited grids' settings into the new-look
' grids and passes each inherited button, site combo and central-control checkbox to
' ReplaceControl with its new-look counterpart. When the form is shown, its size depends on
' whether this location is a payroll bureau. Employee column widths are recalculated on show and
' on every resize.
Namespace WelroDex
Public Class frmNewLookSettingsQualifications_API
    Inherits frmQualification_API

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AppSettings.ControlHelpers.CopyUctGridSettings(grdQualifications, ngrQuals, True)
        AppSettings.ControlHelpers.ReplaceControl(btnCreateQualification, nbtCreate)
        AppSettings.ControlHelpers.ReplaceControl(btnEdit, nbtEdit)
        AppSettings.ControlHelpers.ReplaceControl(btnDelete, nbtDelete)
        AppSettings.ControlHelpers.CopyUctGridSettings(grdEmployee, ngrEmployees, True)
        AppSettings.ControlHelpers.ReplaceControl(btnShowAll, nbtShowAll)
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
        AppSettings.ControlHelpers.ReplaceControl(cboSite, nlcboSite)
        AppSettings.ControlHelpers.ReplaceControl(chkCentralControl, nlchkCentralControl)
        ngrQuals.OverRideNewLookColors = True
    End Sub

#Region "'Private Subs'"
    Private Sub frmNewLookSettingsQualifications_API_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        'This is just to minimize the size of the form as it's been increased
        'to accomodate additional information on large forms
        'but sometimes results in a form that is too small
        If _comodFiles.GarviDex.ThisLocationIsPayrollBureau = False Then
            'Set form to urtList defaults 
            Me.Size = New Size(1024, 728)
            Me.MinimumSize = New Size(1024, 728)
        Else
            Me.Size = New Size(1024, 450)
            Me.MinimumSize = New Size(1024, 450)
        End If

        ' This runs after the form's size is set, so the widths are based on the final size.
        ResizeEmployeeColumns()
    End Sub
    Private Sub ResizeEmployeeColumns()
        Dim lastColumn As Integer
        Dim columnIndex As Integer
        Dim columnWidth As Integer
        Dim lastRow As Integer
        Dim cellWidth As Integer
        Dim rowIndex As Integer

        ' With no employee rows, no column is resized.
        If grdEmployee.usrRows.Count > 0 Then
            lastColumn = (grdEmployee.usrColumns.Count - 1)

            For columnIndex = 0 To lastColumn
                ' Each column's width is the widest of its header and cell texts plus 60 pixels of
                ' padding. For example, a 90-pixel header gives 150, and a 130-pixel cell raises
                ' it to 190.
                columnWidth = (Me.measureString(grdEmployee.usrColumns(columnIndex).HeaderText) + 60)
                lastRow = (grdEmployee.usrRows.Count - 1)

                For rowIndex = 0 To lastRow
                    cellWidth = (Me.measureString(CStr(grdEmployee(columnIndex, rowIndex).Value)) + 60)

                    If (cellWidth > columnWidth) Then
                        columnWidth = cellWidth
                    End If
                Next

                ' The widths are measured in grdEmployee but applied to ngrEmployees by the same
                ' index, so both grids need the same column order.
                ngrEmployees.ResizeColumn(columnWidth, columnIndex)
            Next
        End If
    End Sub

    Private Sub frmNewLookSettingsQualifications_API_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ResizeEmployeeColumns()
    End Sub
    Public Function measureString(ByVal text As String) As Integer
        Dim measureFont As Font
        Dim textSize As SizeF
        Dim measureLabel As System.Windows.Forms.Label
        Dim labelGraphics As Graphics

        ' A new label, graphics object and bold 10-point Tahoma font are created and disposed on
        ' each call.
        measureLabel = New Label
        measureFont = New Font("Tahoma", 10, FontStyle.Bold)
        textSize = New System.Drawing.SizeF

        labelGraphics = measureLabel.CreateGraphics
        textSize = labelGraphics.MeasureString(text, measureFont)
        measureLabel.Dispose()
        measureFont.Dispose()
        labelGraphics.Dispose()

        ' CInt rounds the fractional width to the nearest whole pixel.
        Return CInt(textSize.Width)
    End Function
#End Region

End Class
End Namespace
