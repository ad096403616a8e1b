' Thin shared wrappers take loosely typed Object arguments, cast them to the concrete grid, sales,
' string and window types, and forward to the matching call. A wrong runtime type makes DirectCast
' throw InvalidCastException. The delegate types define the signatures for the control's change
' and info-loaded events.
Imports C1.Win.C1FlexGrid
Imports Renci.SshNet

Namespace WelroDex
Partial Public Class uctSales
    Inherits System.Windows.Forms.UserControl

    Friend Shared Function FindGridRow(grid As Object, searchText As Object, startRow As Integer, col As Integer, caseSensitive As Boolean, fullMatch As Boolean, wrap As Boolean) As Integer
        Return DirectCast(grid, C1FlexGridBase).FindRow(DirectCast(searchText, String), startRow, col, caseSensitive, fullMatch, wrap)
    End Function

    Friend Shared Function HasSalesOfType(sales As Object, ForWhatInterface As modEnums.enmSalesType) As Boolean
        ' Reads clSales's default indexed property, keyed by the sales type.
        Return DirectCast(sales, clSales)(ForWhatInterface)
    End Function

    Friend Shared Function LoadSalesForDay(sales As Object, ForWhatInterface As modEnums.enmSalesType, currentDate As DateTime, daysIndex As Integer) As Object
        Return DirectCast(sales, clSales).LoadSales(ForWhatInterface, currentDate, daysIndex)
    End Function

    Friend Shared Function DecimalToSingle(value As Decimal) As Single
        ' Single keeps about seven significant digits, so 1234567.89D becomes roughly 1234568.
        Return CSng(value)
    End Function

    Friend Shared Function DivideDecimal(dividend As Decimal, divisor As Decimal) As Decimal
        ' Decimal division throws DivideByZeroException when the divisor is zero.
        Return dividend / divisor
    End Function

    Friend Shared Function ShowMessageBox(owner As Object, messageText As Object, caption As Object, buttons As MessageBoxButtons) As DialogResult
        Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), DirectCast(messageText, String), DirectCast(caption, String), buttons)
    End Function

#Region "Delegates"
    Public Delegate Sub ChangedEventHandler()
    ''' <summary>
    ''' Both values arrive already formatted as strings.
    ''' </summary>
    Public Delegate Sub InfoLoadedEventHandler(ProjWagesValue As String, CostPerLabourHour As String)
#End Region

End Class
End Namespace
