Imports System.Environment
Imports System.Linq
Imports System.ServiceModel
Imports System.Xml.XPath
Imports C1.C1Pdf
Imports C1.Win.C1Chart
Imports C1.Win.C1FlexGrid

Imports ObsaTo

Namespace WelroDex
Partial Public Class uctSales
    Inherits System.Windows.Forms.UserControl

#Region " Calculation Routines "

    ''' <summary>
    ''' Returns 0 when Sales is zero. For example, 250 / 1000 gives 25.
    ''' </summary>
    Private Function CalculateWagePercentage(Wage As Double, Sales As Double) As Double
        Dim result As Double = 0.0
        If (Sales <> 0I) Then
            Try
                result = ((Wage / Sales) * 100I)
                Return result
            Catch ex As Exception
                Return 100
            End Try
        Else
            Return result
        End If
    End Function

    Public Sub ShowTotalLabel()
        'Shows the total $ and hrs along their labels
        Dim intRow As Integer
        Dim intProjWagesCol As Integer
        Dim intProjWagesRow As Integer
        Dim intRostWagesRow As Integer
        Dim sngProjWagesFig As Single
        Dim sngRostWagesFig As Single

        If mbSplitSales = True Then
            ' With split sales, the totals block is the last LINES_PER_DEPARTMENT rows of the
            ' grid.
            intRow = CType(grdSales, C1FlexGrid).Rows.Count - LINES_PER_DEPARTMENT
        Else
            intRow = 1
        End If

        If _comodFiles.GarviDex.FortnightlyRoster Then
            intProjWagesCol = CType(grdSales, C1FlexGrid).Cols.IndexOf(gsPRJLBL)
        Else
            intProjWagesCol = CType(grdSales, C1FlexGrid).Cols.IndexOf(gsPROLBL)
        End If
        intProjWagesRow = intRow + PROJ_WAGES_LINE_OFFSET
        intRostWagesRow = intRow + ROSTER_HRS_LINE_OFFSET

        ' An empty cell counts as 0. Non-numeric text makes CSng throw.
        If grdSales(intProjWagesRow, intProjWagesCol) <> "" Then
            sngProjWagesFig = CSng(grdSales(intProjWagesRow, intProjWagesCol))
        Else
            sngProjWagesFig = 0
        End If
        If grdSales(intRostWagesRow, intProjWagesCol) <> "" Then
            sngRostWagesFig = CSng(grdSales(intRostWagesRow, intProjWagesCol))
        Else
            sngRostWagesFig = 0
        End If

        Dim tempPercentage As Single
        If sngRostWagesFig > 0 Then
            ' This is a plain ratio, not multiplied by 100. For example, 500 / 2000 = 0.25. It is
            ' 0 when the rostered figure is zero or negative.
            tempPercentage = sngProjWagesFig / sngRostWagesFig
        Else
            tempPercentage = 0
        End If

        RaiseEvent InfoLoaded(Format(Math.Round(sngProjWagesFig, 2), GetResourceString(552036)), Format(tempPercentage, GetResourceString(552036)))

    End Sub

    Public Sub NewLookSetGridStyle()
        Dim fontGridExtra As Single = 12
        FontApplier.GridStyler.ApplyGridStyle(Me.ParentForm, CType(grdSales, C1FlexGrid), lblCalc.Font, fontGridExtra)

    End Sub

    Private Sub mSubmittedInfo_ProgressChanged(Percentage As Integer)
        ' Maps 0–100 onto the first third of the bar (0–33).
        pbrCalc.Value = CInt(Percentage / 3)
        pbrCalc.Refresh()
        Me.Refresh()
        Application.DoEvents()
    End Sub

#End Region

#Region "Progress bar updating"

    ''' <summary>
    ''' Used to coordinate updates of progress to the progress bar in a macro-workflow that 
    ''' consists of multiple sub-workflows each of which call their own report progress 
    ''' at their own scales. The function calling this function should call this before 
    ''' any activity occurs that reports progress and then again once it has compelted 
    ''' reporting sub-progress.
    ''' </summary>
    ''' <param name="Percentage">An integer representing the progress value at the end of each sub-workflow call.</param>
    Private Sub ProgressChanged(Percentage As Integer)

        UpdateProgress(Percentage)

    End Sub

    Private Sub UpdateProgress(Percentage As Integer)
        If Percentage > 100 Then
            Percentage = 100
        End If

        ' The first sweep covers 0–50 and the second covers 50–100, so mbFirstSweep must be set
        ' before each sweep reports.
        If mbFirstSweep = True Then
            Percentage = CInt(Percentage / 2)
        Else
            Percentage = CInt(50 + (Percentage / 2))
        End If

        ' Progress from here fills the upper two thirds of the bar, above the third used by
        ' mSubmittedInfo_ProgressChanged. For example, 100 in the first sweep becomes 50, then
        ' 33.33 + 33.33 = 67; 50 in the second sweep becomes 75, then 83.
        pbrCalc.Value = CInt(33.333333333333336 + (((Percentage * 2) / 3)))
        pbrCalc.Refresh()
        Me.Refresh()
        Application.DoEvents()

    End Sub

#End Region

End Class

End Namespace
