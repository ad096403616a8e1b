' Formats a numeric value for display in one row of the sales grid. It picks a number format by
' testing the row's first-column text against a series of looked-up labels, then applies that
' format to the value.
Namespace WelroDex
Partial Public Class uctSales
    Inherits System.Windows.Forms.UserControl

#Region "Form Functions"

    Public Function FormattedCellValue(ByVal RowIndex As Integer, ByVal FromValue As Object) As String
        Dim retVal As String
        Dim dblValue As Double
        ' Both sides of each Contains test are uppercased, so the label match ignores case.
        Dim cellText As String = Me.grdSales.Row(RowIndex)(0).ToString.ToUpper
        Dim dataType As String = ""
        Dim util As New Utils

        ' These checks have no Else, so they all run; when the cell text holds several labels, the
        ' last matching check sets the data type.
        If cellText.Contains(StringResources2.StringTable.GetMessageText(191182).ToUpper) Then
            dataType = StringResources2.StringTable.GetMessageText(880556)
        End If
        If cellText.Contains(StringResources2.StringTable.GetMessageText(581082).ToUpper) Then
            dataType = StringResources2.StringTable.GetMessageText(1008682)
        End If
        If cellText.Contains(StringResources2.StringTable.GetMessageText(581298).ToUpper) Then
            dataType = StringResources2.StringTable.GetMessageText(1008698)
        End If
        If cellText.Contains(StringResources2.StringTable.GetMessageText(217854).ToUpper) Then
            dataType = StringResources2.StringTable.GetMessageText(880570)
        End If
        If cellText.Contains(StringResources2.StringTable.GetMessageText(1008712).ToUpper) Then
            dataType = StringResources2.StringTable.GetMessageText(1008728)
        End If

        dblValue = 0
        ' A conversion failure is swallowed and leaves dblValue at 0.
        Try
            dblValue = util.ToDbl(FromValue)
        Catch ex As Exception
        End Try

        ' Zero and unconvertible input both come back blank rather than as a formatted zero.
        If dblValue = 0 Then
            retVal = ""
        Else
            Select Case dataType
                ' These three data types share one format.
                Case StringResources2.StringTable.GetMessageText(880556), StringResources2.StringTable.GetMessageText(1008698), StringResources2.StringTable.GetMessageText(1008682)
                    retVal = Format(dblValue, StringResources2.StringTable.GetMessageText(552036))
                Case StringResources2.StringTable.GetMessageText(880570)
                    retVal = Format(dblValue, StringResources2.StringTable.GetMessageText(496520))
                Case StringResources2.StringTable.GetMessageText(1008728)
                    ' The same format as the default case, with an extra looked-up text appended
                    ' after the number.
                    retVal = Format(dblValue, StringResources2.StringTable.GetMessageText(17134)) & StringResources2.StringTable.GetMessageText(1008740)
                Case Else
                    ' This case is reached when no label matched the row's text.
                    retVal = Format(dblValue, StringResources2.StringTable.GetMessageText(17134))
            End Select
        End If

        Return retVal
    End Function

#End Region

End Class
End Namespace
