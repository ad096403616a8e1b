' Partial report form that checks each tab's input before moving on and defines the shape of the
' result table. ValidTabInfo checks the site selection on tab 0 and the date range on tab 1, and
' shows any messages in one dialog. MakeDataTable builds ResultTable, whose columns depend on
' chkGroupByPeriod and rdall, so those controls must be set before it is called.
Namespace WelroDex
Partial Public Class frmRGExceptions
    Inherits frmRGBaseReport

#Region " Variables "

#End Region

#Region " Validation "

    ''' <summary>
    ''' Collects error messages for the given tab and returns True only when none were added; tab
    ''' indexes other than 0 and 1 pass without checks.
    ''' </summary>
    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean

        ' Must return 'True' only if the tab info is complete

        Dim bolOK As Boolean
        Dim colErrorMessages As List(Of String)
        Dim intActiveItem As Integer
        Dim strErrorMessage As String
        Dim strMessage As String

        bolOK = True
        colErrorMessages = New List(Of String)

        intActiveItem = TabIndex
        Select Case intActiveItem

            Case 0            ' Site Selection

                ' A count of zero from SiteListSelection is treated as no site chosen.
                If SiteListSelection(False) = 0 Then
                    colErrorMessages.Add(StringTable.StringTable.GetMessageText(549002))
                    bolOK = False
                End If

            Case 1            ' Date Range Or Pay Period Selection

                ' Validate dates

                bolOK = (DateRangeOrPeriodSelection.dtpStart.Value <= DateRangeOrPeriodSelection.dtpEnd.Value)

                If Not bolOK Then
                    colErrorMessages.Add(StringTable.StringTable.GetMessageText(549072))
                    bolOK = False
                End If

        End Select

        ' The result is recomputed from the message count, so it overrides the earlier assignments
        ' to bolOK.
        bolOK = (colErrorMessages.Count = 0)

        strErrorMessage = ""
        ' Each message is followed by vbCrLf, so the dialog lists one message per line.
        For Each strMessage In colErrorMessages
            strErrorMessage = strErrorMessage & strMessage & vbCrLf
        Next

        If strErrorMessage <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, strErrorMessage, MsgBoxStyle.Exclamation, Nothing)
        End If

        ValidTabInfo = bolOK

    End Function

#End Region

#Region " Data "

    ''' <summary>
    ''' Replaces ResultTable with a new table on each call, taking column captions from the string
    ''' table; columns added without a type default to String.
    ''' </summary>
    Public Sub MakeDataTable()
        ' Create the data table to save the data

        ResultTable = New DataTable
        With ResultTable
            .Columns.Add(StringTable.StringTable.GetMessageText(319492))
            .Columns.Add(StringTable.StringTable.GetMessageText(272256))
            .Columns.Add(StringTable.StringTable.GetMessageText(321076), GetType(Decimal))
            .Columns.Add(StringTable.StringTable.GetMessageText(44968))
            ' The optional date column sits before the next date column, so every later column
            ' shifts one position when grouping is on.
            If chkGroupByPeriod.Checked Then
                .Columns.Add(StringTable.StringTable.GetMessageText(561716), GetType(Date))
            End If
            .Columns.Add(StringTable.StringTable.GetMessageText(131624), GetType(Date))
            .Columns.Add(StringTable.StringTable.GetMessageText(561746))
            .Columns.Add(StringTable.StringTable.GetMessageText(561772), GetType(Decimal))
            .Columns.Add(StringTable.StringTable.GetMessageText(561800), GetType(Decimal))
            .Columns.Add(StringTable.StringTable.GetMessageText(523120))
            .Columns.Add(StringTable.StringTable.GetMessageText(561838), GetType(Decimal))
            .Columns.Add(StringTable.StringTable.GetMessageText(561864), GetType(Decimal))
            .Columns.Add(StringTable.StringTable.GetMessageText(561900))
            .Columns.Add(StringTable.StringTable.GetMessageText(561922), GetType(Decimal))
            .Columns.Add(StringTable.StringTable.GetMessageText(561946), GetType(Decimal))
            .Columns.Add(StringTable.StringTable.GetMessageText(304398))
            ' rdall adds six decimal columns instead of two, giving between 19 columns (neither
            ' option) and 24 (grouped with rdall).
            If rdall.Checked Then
                .Columns.Add(StringTable.StringTable.GetMessageText(561980), GetType(Decimal))
                .Columns.Add(StringTable.StringTable.GetMessageText(562042), GetType(Decimal))
                .Columns.Add(StringTable.StringTable.GetMessageText(562114), GetType(Decimal))
                .Columns.Add(StringTable.StringTable.GetMessageText(562182), GetType(Decimal))
                .Columns.Add(StringTable.StringTable.GetMessageText(562260), GetType(Decimal))
                .Columns.Add(StringTable.StringTable.GetMessageText(562330), GetType(Decimal))
            Else
                .Columns.Add(StringTable.StringTable.GetMessageText(562410), GetType(Decimal))
                .Columns.Add(StringTable.StringTable.GetMessageText(562442), GetType(Decimal))
            End If
            .Columns.Add(StringTable.StringTable.GetMessageText(67442))
            .Columns.Add(StringTable.StringTable.GetMessageText(43298))
        End With

    End Sub

#End Region

End Class
End Namespace
