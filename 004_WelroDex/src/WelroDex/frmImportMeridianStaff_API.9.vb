' Finds where each required staff-import field sits in a row of header strings by matching each
' header against a set of expected header names. It stores the matched position in a per-field
' column index and tracks the furthest matched position in LastMatchedIndex. After the scan it
' checks the column fields in a fixed order, and the first one still at -1 produces a message
' naming the missing header and a False result. A separate handler closes the form.
Imports SolriNia.BridaToAPI

Namespace WelroDex
Partial Public Class frmImportMeridianStaff_API
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    ''' <summary>
    ''' Header text that marks the gender column. ParseArguments compares headers against it like
    ''' the other header names and puts it in the missing-column message.
    ''' </summary>
    Private GenderArgument As String
    Private pclsSettings As clGarviDexSettings

#End Region

    ''' <summary>
    ''' Returns True only when every required column was found. On failure it shows one message for
    ''' the first missing header and returns False, and any indices already found stay set.
    ''' </summary>
    Private Function ParseArguments(ByVal headers As String()) As Boolean
        Dim intCol As Integer
        Dim strHeader As String
        Dim intLast As Integer

        ' An empty header array skips the scan, so every column field keeps its earlier value and
        ' the FlagIndex check below decides the result.
        If headers.Length > 0 Then
            intLast = headers.Length - 1
            For intCol = 0 To intLast
                strHeader = headers(intCol)
                ' The ElseIf chain gives each header to at most one column. If the same header
                ' appears twice, the later position overwrites the earlier one; for example,
                ' ModeArgument at positions 1 and 4 leaves FlagIndex = 4.
                If strHeader = ModeArgument Then
                    FlagIndex = intCol
                    ' LastMatchedIndex only ever grows here, so after the scan it holds the
                    ' highest position of any recognised header. For example, matches at 0, 3 and
                    ' 7 leave it at 7 if it started lower.
                    If intCol > LastMatchedIndex Then
                        LastMatchedIndex = intCol
                    End If
                ElseIf strHeader = SourceArgument Then
                    FileIndex = intCol
                    If intCol > LastMatchedIndex Then
                        LastMatchedIndex = intCol
                    End If
                ElseIf strHeader = ReportArgument Then
                    FirstNameColumn = intCol
                    If intCol > LastMatchedIndex Then
                        LastMatchedIndex = intCol
                    End If
                ElseIf strHeader = ExportArgument Then
                    SurnameColumn = intCol
                    If intCol > LastMatchedIndex Then
                        LastMatchedIndex = intCol
                    End If
                ElseIf strHeader = StaffArgument Then
                    BirthDateColumn = intCol
                    If intCol > LastMatchedIndex Then
                        LastMatchedIndex = intCol
                    End If
                ElseIf strHeader = LimitArgument Then
                    EmailColumn = intCol
                    If intCol > LastMatchedIndex Then
                        LastMatchedIndex = intCol
                    End If
                ElseIf strHeader = DateArgument Then
                    PayGroupColumn = intCol
                    If intCol > LastMatchedIndex Then
                        LastMatchedIndex = intCol
                    End If
                ElseIf strHeader = RegionArgument Then
                    PayLevelColumn = intCol
                    If intCol > LastMatchedIndex Then
                        LastMatchedIndex = intCol
                    End If
                ElseIf strHeader = GenderArgument Then
                    GenderColumn = intCol
                    If intCol > LastMatchedIndex Then
                        LastMatchedIndex = intCol
                    End If
                ElseIf strHeader = ArchiveArgument Then
                    StartDateColumn = intCol
                    If intCol > LastMatchedIndex Then
                        LastMatchedIndex = intCol
                    End If
                ElseIf strHeader = OutputArgument Then
                    TerminationDateColumn = intCol
                    If intCol > LastMatchedIndex Then
                        LastMatchedIndex = intCol
                    End If
                ElseIf strHeader = ImportArgument Then
                    HourlyRateColumn = intCol
                    If intCol > LastMatchedIndex Then
                        LastMatchedIndex = intCol
                    End If
                End If
            Next
        End If

        ' These checks rely on each column field holding -1 before the call, because a header that
        ' is never seen leaves its field untouched. They run in this order, not the scan order, so
        ' when several headers are missing the user is told only about the first one in this list.
        If FlagIndex = -1 Then
            ' The message is built from a lead-in text, the expected header name, then a closing
            ' text, with a shared caption. Each missing-column check below follows the same
            ' pattern.
            MessageBox.modMessageBox.Show(Me, StringResources2.StringTable.GetMessageText(343680) & ModeArgument & StringResources2.StringTable.GetMessageText(343716), StringResources2.StringTable.GetMessageText(143256))
            Return False
        End If

        If FileIndex = -1 Then
            MessageBox.modMessageBox.Show(Me, StringResources2.StringTable.GetMessageText(343680) & SourceArgument & StringResources2.StringTable.GetMessageText(343716), StringResources2.StringTable.GetMessageText(143256))
            Return False
        End If

        If SurnameColumn = -1 Then
            MessageBox.modMessageBox.Show(Me, StringResources2.StringTable.GetMessageText(343680) & ExportArgument & StringResources2.StringTable.GetMessageText(343716), StringResources2.StringTable.GetMessageText(143256))
            Return False
        End If

        If FirstNameColumn = -1 Then
            MessageBox.modMessageBox.Show(Me, StringResources2.StringTable.GetMessageText(343680) & ReportArgument & StringResources2.StringTable.GetMessageText(343716), StringResources2.StringTable.GetMessageText(143256))
            Return False
        End If

        If HourlyRateColumn = -1 Then
            MessageBox.modMessageBox.Show(Me, StringResources2.StringTable.GetMessageText(343680) & ImportArgument & StringResources2.StringTable.GetMessageText(343716), StringResources2.StringTable.GetMessageText(143256))
            Return False
        End If

        If BirthDateColumn = -1 Then
            MessageBox.modMessageBox.Show(Me, StringResources2.StringTable.GetMessageText(343680) & StaffArgument & StringResources2.StringTable.GetMessageText(343716), StringResources2.StringTable.GetMessageText(143256))
            Return False
        End If

        If TerminationDateColumn = -1 Then
            MessageBox.modMessageBox.Show(Me, StringResources2.StringTable.GetMessageText(343680) & OutputArgument & StringResources2.StringTable.GetMessageText(343716), StringResources2.StringTable.GetMessageText(143256))
            Return False
        End If

        If PayGroupColumn = -1 Then
            MessageBox.modMessageBox.Show(Me, StringResources2.StringTable.GetMessageText(343680) & DateArgument & StringResources2.StringTable.GetMessageText(343716), StringResources2.StringTable.GetMessageText(143256))
            Return False
        End If

        ' The pay level column is required only under this payroll format. For any other format a
        ' missing pay level header is accepted and PayLevelColumn may stay -1.
        If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.FLAREHR Then
            If PayLevelColumn = -1 Then
                MessageBox.modMessageBox.Show(Me, StringResources2.StringTable.GetMessageText(343680) & RegionArgument & StringResources2.StringTable.GetMessageText(343716), StringResources2.StringTable.GetMessageText(143256))
                Return False
            End If
        End If

        If EmailColumn = -1 Then
            MessageBox.modMessageBox.Show(Me, StringResources2.StringTable.GetMessageText(343680) & LimitArgument & StringResources2.StringTable.GetMessageText(343716), StringResources2.StringTable.GetMessageText(143256))
            Return False
        End If

        If GenderColumn = -1 Then
            MessageBox.modMessageBox.Show(Me, StringResources2.StringTable.GetMessageText(343680) & GenderArgument & StringResources2.StringTable.GetMessageText(343716), StringResources2.StringTable.GetMessageText(143256))
            Return False
        End If

        If StartDateColumn = -1 Then
            MessageBox.modMessageBox.Show(Me, StringResources2.StringTable.GetMessageText(343680) & ArchiveArgument & StringResources2.StringTable.GetMessageText(343716), StringResources2.StringTable.GetMessageText(143256))
            Return False
        End If

        ' At this point every column field holds a position, except that PayLevelColumn may still
        ' be -1 under other payroll formats.
        Return True
    End Function

    ''' <summary>
    ''' Ignores its sender and event arguments and closes this form.
    ''' </summary>
    Private Sub OnCloseRequested(ByVal sender As Object, ByVal e As System.EventArgs)
        Close()
    End Sub

End Class
End Namespace
