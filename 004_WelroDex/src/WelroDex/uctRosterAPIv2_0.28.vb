' Sizes the roster's vertical scroll bar from the filtered row count and how many shift rows fit,
' hiding the bar when all rows fit.
Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl

#Region "Variable Declarations"


#End Region

#Region "Roster Scroll"

    Private Sub RecalcScrollMax()
        Dim iSaveScroll As Integer
        Dim iOffset As Integer
        Dim iVisibleRows As Integer

        ' In the hidden case this flag is cleared before Value is set to 0, so that assignment
        ' alone runs with the flag off.
        mbIgnoreScroll = True

        iSaveScroll = vscRoster.Value
        iOffset = 0
        ' With 10 rows not grouped by employee, Maximum becomes 10 - 1 + 1 + 1 = 11 and
        ' LargeChange equals the visible row count.
        iOffset = If(mbRosterByEmployee, 0, -1)

        vscRoster.Minimum = 0

        'Get Dimensions
        iVisibleRows = GetMaxVisibleShiftSelectorCount(If(AppSettings.ControlHelpers.CaptureInProgress, GetShiftControlParent().Height, Me.Height), True)

        If miFilteredRowCount < iVisibleRows + iOffset Then
            vscRoster.Visible = False
            vscRoster.Maximum = 1
            mbIgnoreScroll = False
            vscRoster.Value = 0
        Else
            'Set New Min Max and Enable and Value
            vscRoster.Maximum = miFilteredRowCount - 1 - iOffset - iOffset
            vscRoster.LargeChange = iVisibleRows - 1 - iOffset
            vscRoster.Visible = True

            ' A saved position past the new Maximum resets to 0 instead of being clamped.
            If iSaveScroll <= vscRoster.Maximum Then
                vscRoster.Value = iSaveScroll
            Else
                vscRoster.Value = 0
            End If
        End If

        mbIgnoreScroll = False
    End Sub

#End Region

End Class
End Namespace
