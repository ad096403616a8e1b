' Maps a header row of field titles to column positions for a staff import, then checks that the
' required columns were found. Each title is unwrapped from its enclosing characters, trimmed and
' upper-cased, then compared with the form's upper-cased argument and caption values; a match
' stores the title's position in the matching column field and raises LastMatchedIndex. The checks
' run in a fixed order, and the first missing column shows a message and stops the parse.
Imports WelroDex.MessageBox

Namespace WelroDex
Partial Public Class frmImportMeridianStaff_API
    Inherits Form

    ''' <summary>
    ''' Position of the department column; it is required only when the payroll format is 0.
    ''' </summary>
    Private DepartmentColumn As Integer
    Private _settings As clGarviDexSettings

    ''' <summary>
    ''' Returns True only when every required column was found. The checks treat -1 as "not found",
    ''' so the index fields must already be -1 before the call. The caller's array is changed in
    ''' place: enclosing characters are stripped from its entries.
    ''' </summary>
    Private Function ParseCommandLine(ByVal strTitles() As String) As Boolean

        Dim blnReturn As Boolean = True
        Dim intFieldTotal As Integer
        Dim i As Integer
        Dim strHeader As String

        ' Make Sure we have Titles.
        If strTitles.Length > 0 Then

            ' An empty array skips the loop, so the first check fails and the method returns
            ' False.
            intFieldTotal = strTitles.Length - 1

            For i = 0 To intFieldTotal

                ' Stripping happens before Trim, so a title with spaces outside its enclosing
                ' characters keeps those characters.
                If strTitles(i).StartsWith(CStr(LookupByIndex(7064))) AndAlso strTitles(i).EndsWith(CStr(LookupByIndex(7064))) Then
                    strTitles(i) = strTitles(i).Substring(1, strTitles(i).Length - 2)
                End If

                ' Both sides are upper-cased, so matching ignores case. If a title appears twice,
                ' the later position overwrites the earlier one.
                strHeader = strTitles(i).Trim().ToUpper()

                ' LastMatchedIndex keeps the highest matched position. For example, matches at 0,
                ' 5 and 3 leave it at 5.
                If strHeader = Me.ModeArgument.ToUpper() Then
                    FlagIndex = i
                    If i > LastMatchedIndex Then LastMatchedIndex = i
                ElseIf strHeader = Me.SourceArgument.ToUpper() Then
                    FileIndex = i
                    If i > LastMatchedIndex Then LastMatchedIndex = i
                ElseIf strHeader = Me.ExportArgument.ToUpper() Then
                    SurnameColumn = i
                    If i > LastMatchedIndex Then LastMatchedIndex = i
                ElseIf strHeader = Me.ReportArgument.ToUpper() OrElse strHeader = Me._captionText.ToUpper() Then
                    ' Either of two header texts fills the first-name column, and the message
                    ' below names both.
                    FirstNameColumn = i
                    If i > LastMatchedIndex Then LastMatchedIndex = i
                ElseIf strHeader = Me._footerText.ToUpper() Then
                    GroupColumn = i
                    If i > LastMatchedIndex Then LastMatchedIndex = i
                ElseIf strHeader = Me.ImportArgument.ToUpper() Then
                    HourlyRateColumn = i
                    If i > LastMatchedIndex Then LastMatchedIndex = i
                ElseIf strHeader = Me._detailText.ToUpper() Then
                    LocationCodeColumn = i
                    If i > LastMatchedIndex Then LastMatchedIndex = i
                ElseIf strHeader = Me._outputSwitch.ToUpper() Then
                    AlsatiaGroupColumn = i
                    If i > LastMatchedIndex Then LastMatchedIndex = i
                ElseIf strHeader = Me.OutputArgument.ToUpper() Then
                    TerminationDateColumn = i
                    If i > LastMatchedIndex Then LastMatchedIndex = i
                ElseIf strHeader = Me._deptSwitch.ToUpper() Then
                    DepartmentColumn = i
                    If i > LastMatchedIndex Then LastMatchedIndex = i
                ElseIf strHeader = Me.StaffArgument.ToUpper() Then
                    BirthDateColumn = i
                    If i > LastMatchedIndex Then LastMatchedIndex = i
                ElseIf strHeader = Me.ArchiveArgument.ToUpper() Then
                    StartDateColumn = i
                    If i > LastMatchedIndex Then LastMatchedIndex = i
                ElseIf strHeader = Me._rateText.ToUpper() Then
                    ExtraCodeOneColumn = i
                    If i > LastMatchedIndex Then LastMatchedIndex = i
                ElseIf strHeader = Me._endDateSwitch.ToUpper() Then
                    ExtraCodeTwoColumn = i
                    If i > LastMatchedIndex Then LastMatchedIndex = i
                ElseIf strHeader = Me._importFileName.ToUpper() Then
                    EmailColumn = i
                    If i > LastMatchedIndex Then LastMatchedIndex = i
                End If
            Next

        End If

        ' Only these columns are required. The birth date, start date, both extra code and email
        ' columns may stay at -1.
        If Me.FlagIndex = -1 Then
            modMessageBox.Show(Me, CStr(LookupByIndex(343680)) & ModeArgument & " column not identified.", "BridaTo")
            Return False
        End If

        If Me.FileIndex = -1 Then
            modMessageBox.Show(Me, CStr(LookupByIndex(343680)) & SourceArgument & " column not identified.", "BridaTo")
            Return False
        End If

        If Me.SurnameColumn = -1 Then
            modMessageBox.Show(Me, CStr(LookupByIndex(343680)) & ExportArgument & " column not identified.", "BridaTo")
            Return False
        End If

        If Me.FirstNameColumn = -1 Then
            ' Both accepted header names are joined into this message, because either one would
            ' have satisfied the match.
            modMessageBox.Show(Me, CStr(LookupByIndex(343680)) & ReportArgument & CStr(LookupByIndex(343768)) & _captionText & " column not identified.", "BridaTo")
            Return False
        End If

        If Me.GroupColumn = -1 Then
            modMessageBox.Show(Me, CStr(LookupByIndex(343680)) & _footerText & " column not identified.", "BridaTo")
            Return False
        End If

        If Me.HourlyRateColumn = -1 Then
            modMessageBox.Show(Me, CStr(LookupByIndex(343680)) & ImportArgument & " column not identified.", "BridaTo")
            Return False
        End If

        If Me.LocationCodeColumn = -1 Then
            modMessageBox.Show(Me, CStr(LookupByIndex(343680)) & _detailText & " column not identified.", "BridaTo")
            Return False
        End If

        If Me.AlsatiaGroupColumn = -1 Then
            modMessageBox.Show(Me, CStr(LookupByIndex(343680)) & _outputSwitch & " column not identified.", "BridaTo")
            Return False
        End If

        If Me.TerminationDateColumn = -1 Then
            modMessageBox.Show(Me, CStr(LookupByIndex(343680)) & OutputArgument & " column not identified.", "BridaTo")
            Return False
        End If

        ' The department column is checked only when the payroll format is 0. In every other
        ' format its absence is allowed.
        If _softwareSettings.PayrollFormat = 0 Then

            If Me.DepartmentColumn = -1 Then
                modMessageBox.Show(Me, CStr(LookupByIndex(343680)) & _deptSwitch & " column not identified.", "BridaTo")
                Return False
            End If

        End If

        ' This value never changes after it is set, so reaching this line means every check
        ' passed.
        Return blnReturn

    End Function

End Class
End Namespace
