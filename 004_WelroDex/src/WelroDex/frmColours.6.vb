' Copies the colour choices held in the form's lists into the shared _comodFiles.Colours settings,
' then calls JustBeforeSaveAndClose once every copy is done.
Imports System.ServiceModel
Imports MG = WelroDex.GlobalFunctionsModule
Imports System.Drawing.Printing


Namespace WelroDex
Partial Public Class frmColours
    Inherits System.Windows.Forms.Form

#Region "Form Events"

#End Region

#Region " Functions "

    ''' <summary>
    ''' Runs five copies in a fixed order and ends with JustBeforeSaveAndClose, so that call runs
    ''' only after all settings are applied.
    ''' </summary>
    Private Sub ApplyColourSettings()
        Dim colourgb As detColour
        ' Entries of AllowColours go through SetDeptColours, each keyed by its Title.
        For i As Integer = 0 To AllowColours.Count - 1
            colourgb = AllowColours(i)
            _comodFiles.Colours.SetDeptColours(colourgb.Title, colourgb.FGColour, colourgb.BGColour)
            colourgb = Nothing
        Next
        For i As Integer = 0 To RoleColours.Count - 1
            Dim rle As detColour = RoleColours(i)
            _comodFiles.Colours.SetRoleColours(rle.Title, rle.FGColour, rle.BGColour)
            rle = Nothing
        Next

        ' Standard colours are read by fixed position, so StandardColours needs at least nine
        ' entries (0 to 8); each Color is stored as its ARGB integer through ToArgb.
        With _comodFiles.Colours.Standard
            .StandardShiftTextColour = StandardColours(0).FGColour.ToArgb
            .StandardShiftFillColour = StandardColours(0).BGColour.ToArgb
            .ErrorShiftTextColour = StandardColours(1).FGColour.ToArgb
            .ErrorShiftFillColour = StandardColours(1).BGColour.ToArgb
            ' For entries 2 and 5 to 8 only the background colour is stored, and their foreground
            ' is never read.
            .AlternateRowBackColour = StandardColours(2).BGColour.ToArgb
            .ReportGenViewTotalBackColor = StandardColours(3).BGColour.ToArgb
            .ReportGenViewTotalTextColor = StandardColours(3).FGColour.ToArgb
            .ReportGenPrintTotalBackColor = StandardColours(4).BGColour.ToArgb
            .ReportGenPrintTotalTextColor = StandardColours(4).FGColour.ToArgb
            .ClockInLineColor = StandardColours(5).BGColour.ToArgb
            .ClockOutLineColor = StandardColours(6).BGColour.ToArgb
            .ManualClockLineColor = StandardColours(7).BGColour.ToArgb
            .NewLookAltBackColor = StandardColours(8).BGColour.ToArgb
        End With

        For i As Integer = 0 To GroupColours.Count - 1
            Dim grp As detColour = GroupColours(i)
            _comodFiles.Colours.SetPayGroupColColours(grp.Title, grp.FGColour, grp.BGColour)
            grp = Nothing
        Next
        ' The bound comes from GetColourListCount rather than Count, and DepartmentColours entries
        ' are applied through SetQualificationColours.
        For i As Integer = 0 To GetColourListCount(DepartmentColours) - 1
            Dim qua As detColour = DepartmentColours(i)
            _comodFiles.Colours.SetQualificationColours(qua.Title, qua.FGColour, qua.BGColour)
            qua = Nothing
        Next

        JustBeforeSaveAndClose()
    End Sub

#End Region

End Class
End Namespace
