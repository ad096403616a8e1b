' Builds a CSV export of submitted timesheets. Each export starts with a quoted header row holding
' the creation time, the period end date and an effective date, all formatted as dd/MM/yyyy h:mm
' tt. Process and ProcessAPI then append one text block per timesheet and flag each item as
' successful. They write the file only when an output path is given. The shared helpers below wrap
' casts and calls into other project types so callers can pass plain Object values.
Imports System.IO
Imports WelroDex.clSettings.enumCloudFileUpload

Namespace WelroDex
Partial Public Class clDalsaLio

    Public ExceptionReport As clPrintData
    ''' <summary>
    ''' Columns in output order; this must be set before GetCSVHeadings runs, because reading Count
    ''' on Nothing throws.
    ''' </summary>
    Private _csvColumns As List(Of CsvColumn)

#Region "Events"

    Public Event GetStaffFile As GetStaffFileEventHandler

#End Region

#Region "Main Process Logic"
    Public Function GetCSVHeadings() As String

        Dim mCSVHeadings As String = ""

        ' Each column's FirstText is expected to carry its own trailing comma, so the headings
        ' join with no separator added here.
        For i As Integer = 0 To (_csvColumns.Count - 1)
            mCSVHeadings += _csvColumns(i).FirstText
        Next

        ' The match needs the trailing comma, so a heading "ABN Number" in the last column without
        ' a comma is left unchanged.
        If mCSVHeadings.Contains("ABN Number,") Then
            mCSVHeadings = mCSVHeadings.Replace("ABN Number,", "External Reference,")
        End If

        ' The whole joined row is wrapped in one pair of quotes; for example, "Name," + "ABN
        ' Number," gives "Name,External Reference,".
        Return String.Concat("""", mCSVHeadings, """")

    End Function

    Public Function Process(Form As Form, EndDate As Date, ByRef ForTimesheets As List(Of clSubmittedItem), Optional OutputFile As String = "") As Boolean

        Dim csvFile As String = String.Concat("""Creation Time:""", ",""", Format(Now(), "dd/MM/yyyy h:mm tt"), """")
        'Master File Format :: Month Ending Date:,Effective Date:
        csvFile += String.Concat(",""", Format(EndDate, "dd/MM/yyyy h:mm tt"), """")
        ' Now() is read a second time here, separately from the creation time above.
        csvFile += String.Concat(",""", Format(Now(), "dd/MM/yyyy h:mm tt"), """")
        For i As Integer = 0 To (ForTimesheets.Count - 1)
            csvFile += BuildExceptionText(ForTimesheets(i), EndDate)
            ' Success is set while the text is built, before any write, so the flags stay True
            ' even if the file write below fails.
            ForTimesheets(i).Success = True
        Next

        ' Legacy Method
        If OutputFile = "" Then
            'we're being called from a tester
            Return True
        Else

            Try
                ' Passing False for append overwrites any existing file, and ASCII encoding turns
                ' any non-ASCII character into '?'.
                My.Computer.FileSystem.WriteAllText(OutputFile, csvFile, False, System.Text.Encoding.ASCII)
            Catch ex As Exception
                ' A failure is shown to the user in a message box rather than thrown, and the
                ' caller receives only False.
                Call MsgBox("Error: " & ex.Message)
                Return False
            End Try

            Return True

        End If

    End Function

    Public Function ProcessAPI(ByVal PayrollSiteCode As String, PayrollGarviDex As ObsaTo.Core.GarviDexSettings,
                               ByVal SiteStaffLists As SortedList(Of String, ObsaTo.Core.StaffList),
                               ByVal EndDate As Date, ByRef ForTimesheets As List(Of clSubmittedItem),
                               Optional ByVal OutputFile As String = "",
                               Optional ByRef outError As String = "") As Boolean


        Dim csvFile As String = ""

        ' One timestamp is taken so the creation time and the effective date stamp always match.
        Dim mCreationTime As Date = Now()

        ' Opening quotes here are closed by the """" at the start of the next two appends, so the
        ' row reads "Creation Time:","date","end","date".
        csvFile = """Creation Time:""" & ",""" & Format(mCreationTime, "dd/MM/yyyy h:mm tt")
        'Master File Format :: Month Ending Date:,Effective Date:
        csvFile += """" & ",""" & Format(EndDate, "dd/MM/yyyy h:mm tt")
        csvFile += """" & ",""" & Format(mCreationTime, "dd/MM/yyyy h:mm tt") & """"

        For i As Integer = 0 To (ForTimesheets.Count - 1)
            Dim mSL As New ObsaTo.Core.StaffList
            ' A site missing from SiteStaffLists gets a new, empty StaffList instead of an error.
            If SiteStaffLists.ContainsKey(ForTimesheets(i).SiteName) Then
                mSL = SiteStaffLists.Item(ForTimesheets(i).SiteName)
            End If
            csvFile += ProcessTimesheetAPI(PayrollSiteCode, PayrollGarviDex, mSL, ForTimesheets(i), EndDate)
            ForTimesheets(i).Success = True
        Next

        ' Legacy Method
        If OutputFile = "" Then
            'we're being called from a tester
            Return True
        Else

            Try
                My.Computer.FileSystem.WriteAllText(OutputFile, csvFile, False, System.Text.Encoding.ASCII)
            Catch ex As Exception
                ' Unlike Process, no dialog is shown; the message comes back through outError for
                ' the caller to report.
                outError = "Error: " & ex.Message
                Return False
            End Try

            Return True

        End If

    End Function

#End Region

    Friend Shared Function GetLocalizedText(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function ConcatStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    Friend Shared Function ConcatThreeStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return Global.WelroDex.clsSiteFiles.ConcatThreeStrings(first, second, third)
    End Function

    Friend Shared Function FindSiteIndex(ByVal sites As Object, ByVal siteName As Object) As Integer
        ' DirectCast throws InvalidCastException when sites is not a clSites instance.
        Return DirectCast(sites, Global.WelroDex.clGarviDexSettings.clSites).IndexOf(CStr(siteName))
    End Function

    Friend Shared Function GetEntryCount(ByVal list As Object) As Integer
        ' This works for any collection that implements the non-generic ICollection.
        Return DirectCast(list, ICollection).Count
    End Function

    Friend Shared Function WasTerminatedBefore(ByVal staffEntry As Object, ByVal beforeDate As Date) As Boolean
        Return DirectCast(staffEntry, clStaff.Entry).WasTerminatedBefore(beforeDate)
    End Function

    Friend Shared Function IsTimeAfter(ByVal time As Object, ByVal other As Object) As Boolean
        ' The comparison uses the > operator that clTime defines.
        Return DirectCast(time, clTime) > DirectCast(other, clTime)
    End Function

    ''' <summary>
    ''' The day's paid minutes in one role; overtime splits count only when IncludeOverTime is set.
    ''' </summary>
    Friend Shared Function GetDayRoleMinutes(ByVal day As Object, ByVal roleName As String, ByVal includeOverTime As Boolean) As Integer
        Dim minutes As Integer = 0
        For Each split As clSubmitted.clPaidSplit In DirectCast(day, clSubmitted.clDay).PaidSplits
            ' For example, a 30-minute regular split and a 60-minute overtime split in the role
            ' give 30 when includeOverTime is False and 90 when it is True.
            If split.RoleType = roleName AndAlso (includeOverTime OrElse Not split.IsOT) Then minutes += split.Span.Minutes
        Next
        Return minutes
    End Function
End Class
End Namespace
