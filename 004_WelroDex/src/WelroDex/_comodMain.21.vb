' Holds shared helpers: one turns underscore-separated payroll format names into dropdown labels,
' one decides whether the new look is forced, and two overloads choose which customised award
' applies to a timesheet. The label helper works in two passes: it title-cases each segment, then
' corrects known words and maps whole names to fixed labels. The award overloads share the same
' logic and never return Nothing.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Module _comodMain

    Public Function FixGarvidexPayrollFormatNameForDropdown(StringName As String) As String
        Dim NewFormatName As String = ""

        ' Each segment must hold at least one character, or the Substring calls below throw.
        Dim PayrollFormatNames() As String = StringName.Split("_"c)

        For counter As Integer = 0 To PayrollFormatNames.Count - 1
            If counter > 0 Then NewFormatName += " "
            ' Segments are title-cased and joined with spaces, so "PR_QPAY_XML" becomes "Pr Qpay
            ' Xml".
            NewFormatName += PayrollFormatNames(counter).Substring(0, 1).ToUpper + PayrollFormatNames(counter).Substring(1, PayrollFormatNames(counter).Length - 1).ToLower
        Next

        ' Only the first matching branch runs, so a name holding both "Paycode" and "Xml" keeps
        ' "Xml". The Velocity 7 checks come before the plain "Xml" check so that suffix is
        ' removed.
        With NewFormatName
            If .Contains("Pr Qpay Xml") Then
                NewFormatName = NewFormatName.Replace("Pr Qpay Xml", "PR QPay")
            ' "XML_VELOCITY_7" becomes "Xml Velocity 7", then "XML" here, and "XML File" in the
            ' next block.
            ElseIf .Contains("Xml") AndAlso .Contains(" Velocity 7") Then
                NewFormatName = NewFormatName.Replace("Xml", "XML")
                NewFormatName = NewFormatName.Replace(" Velocity 7", "")
            ElseIf .Contains(" Velocity 7") Then
                NewFormatName = NewFormatName.Replace(" Velocity 7", "")
            ElseIf .Contains("E10") Then
                NewFormatName = NewFormatName.Replace("Pr E10 Money", "PR E10 Money")
            ElseIf .Contains("Q10") Then
                NewFormatName = NewFormatName.Replace("Pr Q10 Money", "PR Q10 Money")
            ElseIf .Contains("Paycode") Then
                NewFormatName = NewFormatName.Replace("Paycode", "PayCode")
            ElseIf .Contains("Xml") Then
                NewFormatName = NewFormatName.Replace("Xml", "XML")
            ElseIf .Contains("Payrate") Then
                NewFormatName = NewFormatName.Replace("Payrate", "PayRate")
            ElseIf .Contains("Payshift") Then
                NewFormatName = NewFormatName.Replace("Payshift", "PayShift")
            ElseIf .Contains("Purchaseorder") Then
                NewFormatName = NewFormatName.Replace("Purchaseorder", "PurchaseOrder")
            ElseIf .Contains("Costcentre") Then
                NewFormatName = NewFormatName.Replace("Costcentre", "CostCentre")
            ElseIf .Contains("Employeeid") Then
                NewFormatName = NewFormatName.Replace("Employeeid", "EmployeeID")
            ElseIf .Contains("Timesheet") Then
                NewFormatName = NewFormatName.Replace("Timesheet", "TimeSheet")
            End If
        End With

        ' These branches only match when the whole name equals one of these words, so "CSV"
        ' becomes "Csv" and then "CSV File".
        If NewFormatName = "Template" Then
            NewFormatName = NewFormatName.Replace("Template", "«No Payroll»")
        ElseIf NewFormatName = "XML" Then
            NewFormatName = "XML File"
        ElseIf NewFormatName = "Custom" Then
            NewFormatName = "Custom..."
        ElseIf NewFormatName = "Csv" Then
            NewFormatName = "CSV File"
        ElseIf NewFormatName = "Txt" Then
            NewFormatName = "Text File"
        ElseIf NewFormatName = "Generic" Then
            NewFormatName = "Generic Export"
        ElseIf NewFormatName = "Excel" Then
            NewFormatName = "Excel File"
        ElseIf NewFormatName = "None" Then
            NewFormatName = "«None»"
        End If

        Return NewFormatName
    End Function

    Public Function ForceNewLook() As Boolean
        ' Date drops the time of day, so the new look starts at midnight on the cutoff day.
        Dim CurrentDate As DateTime = DateTime.Now.Date
        Dim OriginalDate As New DateTime(2023, 12, 11)

        ' A debugger, any command-line argument, or a system engineer login turns the forced look
        ' off, whatever the date.
        If Debugger.IsAttached Then Return False

        'Override for testing
        If My.Application.CommandLineArgs.Count > 0 Then Return False

        If Access.IsSystemEngineer Then Return False

        Return CurrentDate >= OriginalDate
    End Function

    'Two functions for getting the custmised award for either a Timesheet or a clSubmitted.
    Public Function UseCustomisedAwardFromTimesheetOrServer(timesheet As Timesheet, siteCustomisedAward As CustomisedAward) As CustomisedAward
        ' A submitted timesheet uses its own award, and any other timesheet uses the site award.
        Dim returnValue As CustomisedAward = siteCustomisedAward

        If timesheet IsNot Nothing AndAlso timesheet.IsSubmitted Then
            ' A submitted timesheet without an award gets a new empty award, not the site award.
            If timesheet.CustomisedAward Is Nothing Then Return New CustomisedAward
            returnValue = timesheet.CustomisedAward
        End If

        ' Callers always get an object back, even when no site award is given.
        If returnValue Is Nothing Then Return New CustomisedAward

        Return returnValue

    End Function
    ''' <summary>
    ''' Uses the same selection as the Timesheet overload, reading IsSubmitted and CustomisedAward
    ''' from clSubmitted.
    ''' </summary>
    Public Function UseCustomisedAwardFromTimesheetOrServer(timesheet As clSubmitted, siteCustomisedAward As CustomisedAward) As CustomisedAward
        Dim returnValue As CustomisedAward = siteCustomisedAward

        If timesheet IsNot Nothing AndAlso timesheet.IsSubmitted Then
            If timesheet.CustomisedAward Is Nothing Then Return New CustomisedAward
            returnValue = timesheet.CustomisedAward
        End If

        If returnValue Is Nothing Then Return New CustomisedAward

        Return returnValue

    End Function
End Module
End Namespace
