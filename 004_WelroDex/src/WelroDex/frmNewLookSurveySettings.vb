' Fits the question grid's columns to their content, stretches the drop-down column across the
' remaining width, then resizes rows to match.
Imports System.Data.SqlClient
Imports C1.Win.C1Input
Imports C1.Win.C1FlexGrid
Imports SolriNia

Namespace WelroDex
Partial Public Class frmNewLookSurveySettings
    Inherits frmSurveySettings

    ''' <summary>
    ''' Perfom grid initialization after loading
    ''' </summary>
    Public Sub GridLoaded(ByVal Grid As C1.Win.C1FlexGrid.C1FlexGrid)
        InitializeColumLayout(grdQuestions)
        grdQuestions.Cols(0).TextAlign = TextAlignEnum.LeftTop
        grdQuestions.Cols(1).Style = grdQuestions.Styles("DropDown")
        ' With a grid width of 500 and column 0 at 120, column 1 becomes 370.
        grdQuestions.Cols(1).Width = grdQuestions.Width - 10 - grdQuestions.Cols(0).Width
        ' Rows are sized last so their heights follow the final column widths.
        AutofitGrid(grdQuestions)
    End Sub


    ''' <summary>
    ''' A non-null argument that is not a C1FlexGrid throws InvalidCastException.
    ''' </summary>
    Friend Shared Sub InitializeColumLayout(ByVal grid As Object)
        DirectCast(grid, C1FlexGrid).AutoSizeCols()
    End Sub

    Friend Shared Sub AutofitGrid(ByVal grid As Object)
        DirectCast(grid, C1FlexGrid).AutoSizeRows()
    End Sub
End Class
End Namespace
