' Supports the sales grid of a roster screen: it formats sales cell values for display, takes the
' roster objects and site settings the control works from, and handles keys in the grid.
' ExtInitialise picks the row label and the department or cost-centre list, and
' UpdateRosterObjectRef later swaps only the roster references. The two key handlers clear a cell
' or move the editor between columns while keeping column 0 out of reach.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class uctSales
    Inherits System.Windows.Forms.UserControl

    ' Row labels of the sales lines, the formats of their values and the name of the total column
    ' that holds the projected wages (the fortnight's total on a fortnightly roster, else the week's).
    Private Const gsTXT_SALES As String = "Sales"
    Private Const gsTXT_TAKINGS As String = "Takings"
    Private Const gsTAKINGS As String = "Takings"
    Private Const gsDISPOSALS As String = "Disposals"
    Private Const MONEY_FORMAT As String = "0.00"
    Private Const gsCURRENCY_FORMAT As String = "$#,##0.00"
    Private Const gsCURRENCY_SHORT_FORMAT As String = "$#,##0"
    Private Const gsPRJLBL As String = "Total"
    Private Const gsPROLBL As String = "Total"
    ''' <summary>The product line that starts the footer of a printed sales table.</summary>
    Private ReadOnly REPORT_TRADEMARK As String = Application.ProductName & " - "

    ''' <summary>
    ''' Turns a raw cell value into display text, choosing a format from the header text in column 0
    ''' of the row. A zero value, or one that cannot be converted, gives an empty string, so such
    ''' cells show blank.
    ''' </summary>
    Private Function FormatCellValue(ByVal RowIndex As Integer, _
                                     ByVal FromValue As Object) As String
        Dim result As String

        ' Both sides of each match are upper-cased, so the header match ignores case.
        Dim sRowHeader As String = grdSales.Rows(RowIndex)(0).ToString.ToUpper
        Dim type As String = ""
        Dim uts As New Utils
        Dim val As Double

        ' These checks do not stop at the first match, so a later match overwrites the type set by
        ' an earlier one.
        If sRowHeader.Contains(gsTXT_SALES.ToUpper) Then
            type = "SALES"
        End If
        If sRowHeader.Contains(gsTAKINGS.ToUpper) Then
            type = "TAKINGS"
        End If
        If sRowHeader.Contains(gsDISPOSALS.ToUpper) Then
            type = "DISPOSALS"
        End If
        If sRowHeader.Contains("Department".ToUpper) Then
            type = "Department"
        End If
        If sRowHeader.Contains("".ToUpper) Then
            type = "NOTATIONAL"
        End If

        val = 0
        Try
            ' If the conversion throws, val stays 0 and the cell is shown blank.
            val = uts.ToDbl(FromValue)
        Catch ex As Exception
            'do nothing...
        End Try


        If val <> 0 Then
            ' Sales, disposals and takings use whole dollars: 1234.56 shows as "$1,235", while the
            ' final branch shows "$1,234.56".
            If type = "SALES" OrElse type = "DISPOSALS" OrElse type = "TAKINGS" Then
                result = Format(val, gsCURRENCY_SHORT_FORMAT)
            ElseIf type = "Department" Then
                result = Format(val, "0")
            ElseIf type = "NOTATIONAL" Then
                result = Format(val, gsCURRENCY_FORMAT) & ""
            Else
                result = Format(val, gsCURRENCY_FORMAT)
            End If
        Else
            result = ""
        End If
        FormatCellValue = result
    End Function

    ''' <summary>
    ''' Swaps in new roster objects without redoing the label, size or department setup that
    ''' ExtInitialise performs.
    ''' </summary>
    Public Sub UpdateRosterObjectRef(ByRef Roster As clRoster,
                                     ByRef RosterAPIv1_0 As SolriNia.Core.Roster,
                                     ByRef RosterAPIv2_0 As ObsaTo.Core.Roster)
        mRoster = Roster
        mRosterAPIv1_0 = RosterAPIv1_0
        mRosterAPIv2_0 = RosterAPIv2_0
    End Sub

    Public Sub ExtInitialise(ByRef Roster As clRoster,
                             ByRef RosterAPIv1_0 As SolriNia.Core.Roster,
                             ByRef RosterAPIv2_0 As ObsaTo.Core.Roster,
                             ByVal Width As Integer,
                             ByVal Height As Integer)
        ' Chooses whether the sales lines are labelled "Sales" or "Takings".
        If SiteSettings.UseSales = True Then
            SALES_TXT = gsTXT_SALES
        Else
            SALES_TXT = gsTXT_TAKINGS
        End If

        mRoster = Roster
        mRosterAPIv1_0 = RosterAPIv1_0
        mRosterAPIv2_0 = RosterAPIv2_0
        miWidth = Width - 6
        miHeight = Height - 6

        ' Sales are split per column when the site reports sales by department, or when cost
        ' centres are in use and sales are forced onto them.
        mbSplitSales = SiteSettings.SiteLevelSalesByDepartment OrElse _
                       (GarviDex.UseCostCentres AndAlso GarviDex.ForceSalesByCostCentre)

        ' This is the same cost-centre condition as above, so when it holds the split uses cost
        ' centres instead of department names.
        If GarviDex.UseCostCentres AndAlso GarviDex.ForceSalesByCostCentre Then
            sDepts = Clone(Of List(Of String))(GarviDex.CostCentres)
        Else
            sDepts = Clone(Of List(Of String))(GarviDex.GetAllDepartmentNames())
        End If
    End Sub

    Private Sub grdSales_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim grd As C1.Win.C1FlexGrid.C1FlexGrid
        Dim key As System.Windows.Forms.Keys

        grd = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

        ' Clearing is allowed only when both the row and the column permit editing.
        If grd.Rows(grd.Row).AllowEditing Then
            If grd.Cols(grd.Col).AllowEditing Then
                key = e.KeyCode

                If (key = Keys.Back) OrElse _
                 (key = Keys.Delete) Then
                    grd.Item(grd.Row, grd.Col) = ""
                    Dim rcea As RowColEventArgs
                    rcea = New RowColEventArgs(grd.Row, grd.Col)
                    ' Calls the after-edit handler directly, so a cell cleared by key goes through
                    ' the same processing as a typed edit.
                    grd_AfterEdit(sender, rcea)
                End If
            End If
        End If

        grd = Nothing
    End Sub

    Private Sub grdSales_KeyDownEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs)
        Dim tbx As TextBox

        tbx = grdSales.Editor
        ' Leaves the editor only when there is no selection and the caret sits at an edge of the
        ' text, so arrow keys still move within the text otherwise.
        If tbx.SelectionLength = 0 Then
            If tbx.SelectionStart = Len(tbx.Text) Then
                If e.KeyData = Keys.Right Then
                    If e.Col < grdSales.Cols.Count - 1 Then
                        grdSales.Select(e.Row, e.Col + 1)
                    Else
                        grdSales.Select(e.Row, e.Col) 'keep it where it is
                        ' At the last column the cell is selected again and editing restarts, so
                        ' the editor stays open.
                        grdSales.StartEditing()
                    End If
                End If
            End If
            If tbx.SelectionStart = 0 Then
                If e.KeyData = Keys.Left Then
                    ' Column 0 holds the row headers, so Left stops at column 1.
                    If e.Col > 1 Then
                        grdSales.Select(e.Row, e.Col - 1)
                    Else
                        grdSales.Select(e.Row, e.Col) 'keep it where it is
                        grdSales.StartEditing()
                    End If
                End If
            End If
        End If
    End Sub

End Class
End Namespace
