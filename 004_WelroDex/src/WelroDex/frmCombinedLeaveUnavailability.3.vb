' Sets up the availability grid on the combined leave and unavailability form, which displays it
' read-only. The method first resets the grid to one fixed header row with no columns, then
' registers cell styles, then adds columns in a fixed order. That order is one Boolean column,
' three visible columns, one hidden column, seven visible weekday columns (Col0 to Col6), seven
' hidden weekday columns (Col7 to Col13) and three hidden columns. Each column's name is set equal
' to its caption, or to a generated "Col" name, so columns can be looked up by name.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form
    Implements Availability.Dialogs.AvailabilityForm.ILeaveView

#Region "Availability Functions"

    Public Sub InitAvailabilityGrid()

        With grdAvailability

            ' Setting Cols.Count to 0 and Rows.Count to 1 discards earlier columns and data rows,
            ' leaving only the fixed header row that shows the captions.
            .Cols.Fixed = 0
            .Cols.Count = 0
            .Rows.Count = 1
            .Rows.Fixed = 1

            .AllowEditing = False
            .VisualStyle = VisualStyle.System

            ' The guard stops this style from being added twice when the grid is initialised
            ' again; it derives from the base style and resets the font to regular.
            If Not .Styles.Contains(CStr(LookupString(681626))) Then
                With .Styles.Add(CStr(LookupString(681626)), CStr(LookupString(32746)))
                    .Font = New Font(.Font, FontStyle.Regular)
                End With
            End If

            ' Margins of 5 at the top and bottom of the fixed, normal and alternate styles give
            ' every row the same vertical padding.
            .Styles.Fixed.Margins.Bottom = 5
            .Styles.Fixed.Margins.Top = 5
            .Styles.Fixed.TextAlign = TextAlignEnum.CenterTop
            .Styles.Normal.Margins.Bottom = 5
            .Styles.Normal.Margins.Top = 5
            .Styles.Alternate.Margins.Bottom = 5
            .Styles.Alternate.Margins.Top = 5

            'Style colours.
            Dim StyleFixedWe As CellStyle = .Styles.Add("ColorFixedWe", CStr(LookupString(32746)))
            ' The green, red and orange styles all derive from the same base style and show
            ' centred white text on their colour.
            Dim StyleRed As CellStyle = .Styles.Add(CStr(LookupString(595532)), CStr(LookupString(32746)))
            Dim StyleOrange As CellStyle = .Styles.Add(CStr(LookupString(681646)), CStr(LookupString(32746)))
            StyleFixedWe.BackColor = Color.Green
            StyleFixedWe.ForeColor = Color.White
            StyleRed.BackColor = Color.Red
            StyleRed.ForeColor = Color.White
            StyleOrange.BackColor = Color.Orange
            StyleOrange.ForeColor = Color.White
            StyleFixedWe.TextAlign = TextAlignEnum.CenterCenter
            StyleRed.TextAlign = TextAlignEnum.CenterCenter
            StyleOrange.TextAlign = TextAlignEnum.CenterCenter

            Dim ColHere As Column
            ColHere = .Cols.Add()
            ColHere.Caption = LookupString(320574)
            ColHere.Name = ColHere.Caption
            ' With a Boolean data type, the grid shows this column as check boxes.
            ColHere.DataType = GetType(Boolean)

            ColHere = .Cols.Add()
            ColHere.Caption = LookupString(272256)
            ColHere.Name = ColHere.Caption

            ColHere = .Cols.Add()
            ColHere.Caption = LookupString(67464)
            ColHere.Name = ColHere.Caption

            ColHere = .Cols.Add()
            ColHere.Caption = LookupString(67484)
            ColHere.Name = ColHere.Caption

            ColHere = .Cols.Add()
            ColHere.Caption = LookupString(43318)
            ColHere.Name = ColHere.Caption
            ColHere.Visible = False

            ' First week: i from 0 to 6 gives visible columns Col0 to Col6, each captioned with
            ' the weekday name for that day index.
            For i = 0 To 6
                Dim Col As Column
                Col = .Cols.Add()
                Col.Caption = _comodMain.GetWeekdayNameFromGarviDexDayIndex(i, True)
                Col.Name = "Col" & i.ToString
                Col.TextAlign = TextAlignEnum.CenterTop
            Next

            ' Second week: same captions, but names are offset by 7, so j = 0 gives Col7 and j = 6
            ' gives Col13; these stay hidden.
            For j = 0 To 6
                Dim Col As Column
                Col = .Cols.Add()
                Col.Caption = _comodMain.GetWeekdayNameFromGarviDexDayIndex(j, True)
                Col.Name = "Col" & (j + 7).ToString
                Col.Visible = False
                Col.TextAlign = TextAlignEnum.CenterTop
            Next

            'Add extra hidden columns.
            ColHere = .Cols.Add()
            ' This column is hidden, so it can hold an ID for each row without showing it.
            ColHere.Caption = "ColLeavesID"
            ColHere.Name = ColHere.Caption
            ColHere.Visible = False

            ColHere = .Cols.Add()
            ColHere.Caption = LookupString(43298)
            ColHere.Name = ColHere.Caption
            ColHere.Visible = False

            ColHere = .Cols.Add()
            ColHere.Caption = LookupString(681664)
            ColHere.Name = ColHere.Caption
            ColHere.Visible = False

        End With

    End Sub

#End Region

End Class
End Namespace
