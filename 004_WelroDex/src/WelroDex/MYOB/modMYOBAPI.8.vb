' Loads paged payroll lists from the remote API (employee payroll details, standard pay,
' non-header jobs, wage-type payroll categories and wage categories) and sends single-record
' updates back. Each getter starts a fresh output list and makes a first request through
' ExecuteWithFormLock with its own query. It appends that page's Items, then follows NextPageLink
' until a page comes back without one. Any failed request returns False at once, with outError
' filled by that call and the output list holding only the pages gathered so far. The form is
' given back (wait cursor off, enabled) only after full success, and only when
' ReenableFormOnSuccess is True.
Imports System.ServiceModel

Imports WelroDex
Imports System.Security.Cryptography
Imports System.Web
Imports Renci.SshNet
Imports WelroDex.ASR
Imports System.Math
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Net.Mail

Namespace WelroDex.MYOB


    Partial Public Module modMYOBAPI
        ''' <summary>
        ''' Returns employees whose terminationDate is on or after TerminatedAfter, sorted by
        ''' LastName, across every page the server offers; ge means a termination exactly at
        ''' TerminatedAfter is included.
        ''' </summary>
        Public Function GetEmployeePayrollDetails(Form As System.Windows.Forms.Form, PayrollFormat As modEnums.enmPayrollFormat, TerminatedAfter As Date,
                                        ByRef outEmployeePayrollDetails As List(Of _EmployeePayrollDetailsList.Item),
                                        ByRef outError As String, Optional ReenableFormOnSuccess As Boolean = True) As Boolean
            Dim d As _EmployeePayrollDetailsList, NextPageLinkParam As String = ""

            d = New _EmployeePayrollDetailsList

            outEmployeePayrollDetails = New List(Of _EmployeePayrollDetailsList.Item)

            ' The timestamp is written as date, a literal T, then 24-hour time inside
            ' DateTime'...'. Only this first request carries the filter and ordering; later pages
            ' rely on the next-page link instead.
            If ExecuteWithFormLock(Of _EmployeePayrollDetailsList)(Form, PayrollFormat, "EmployeePayrollDetails", "?$orderby=LastName&$filter=terminationDate ge DateTime'" & Format(TerminatedAfter, "yyyy-MM-dd") & "T" & Format(TerminatedAfter, "HH:mm:ss") & "'", False, d, outError, False, False) Then
                outEmployeePayrollDetails.AddRange(d.Items)
                ' The same d is passed to every request and its NextPageLink is read after each
                ' one, so the loop stops only when a page arrives without a link.
                While (d.NextPageLink IsNot Nothing)
                    ' Everything up to and including the last slash of the link is dropped. The
                    ' remaining segment is passed as the query for the same resource, so the
                    ' link's query part must not itself contain a slash.
                    NextPageLinkParam = d.NextPageLink.ToString.Substring(d.NextPageLink.ToString.LastIndexOf("/") + 1)

                    If ExecuteWithFormLock(Of _EmployeePayrollDetailsList)(Form, PayrollFormat, "EmployeePayrollDetails",
                                                            NextPageLinkParam, False, d, outError, False, False) = False Then
                        ' On a mid-paging failure the form is not restored here, and the caller
                        ' keeps the partial list already built.
                        GetEmployeePayrollDetails = False
                        Exit Function
                    End If

                    outEmployeePayrollDetails.AddRange(d.Items)

                End While

                ' A Nothing form is allowed; restoring it is skipped so callers chaining several
                ' loads can keep the form locked until the last one.
                If (ReenableFormOnSuccess = True) Then
                    If Form IsNot Nothing Then
                        Form.UseWaitCursor = False
                        Form.Enabled = True
                    End If

                End If
            Else
                GetEmployeePayrollDetails = False
                Exit Function
            End If

            GetEmployeePayrollDetails = True
        End Function

        ''' <summary>
        ''' Same paging pattern as the payroll-details load, but the first request has an empty
        ''' query, so every standard-pay record is fetched.
        ''' </summary>
        Public Function GetEmployeeStandardPay(Form As System.Windows.Forms.Form, PayrollFormat As modEnums.enmPayrollFormat, ByRef outEmployeeStandardPay As List(Of _EmployeeStandardPayList.Item), ByRef outError As String, Optional ReenableFormOnSuccess As Boolean = True) As Boolean
            Dim d As _EmployeeStandardPayList
            Dim NextPageLinkParam As String

            d = New _EmployeeStandardPayList

            outEmployeeStandardPay = New List(Of _EmployeeStandardPayList.Item)

            ' A False here skips the form restore as well, leaving that to the caller.
            If ExecuteWithFormLock(Of _EmployeeStandardPayList)(Form, PayrollFormat, "EmployeeStandardPay", "", False, d, outError, False, False) = True Then
                outEmployeeStandardPay.AddRange(d.Items)
                While (d.NextPageLink IsNot Nothing)
                    ' Only the segment after the final slash of the link is reused as the next
                    ' query.
                    NextPageLinkParam = d.NextPageLink.ToString.Substring(d.NextPageLink.ToString.LastIndexOf("/") + 1)

                    If ExecuteWithFormLock(Of _EmployeeStandardPayList)(Form, PayrollFormat, "EmployeeStandardPay", NextPageLinkParam, False, d, outError, False, False) = True Then
                        outEmployeeStandardPay.AddRange(d.Items)
                    Else
                        GetEmployeeStandardPay = False
                        Exit Function
                    End If
                End While

                If (ReenableFormOnSuccess = True) Then
                    If Form IsNot Nothing Then
                        Form.UseWaitCursor = False
                        Form.Enabled = True
                    End If

                End If

            Else
                GetEmployeeStandardPay = False
                Exit Function
            End If

            GetEmployeeStandardPay = True
        End Function

        ''' <summary>
        ''' Loads only detail (non-header) jobs. The form restore sits after the If block, but it is
        ''' reached only on success because both failure paths exit first.
        ''' </summary>
        Public Function GetDetailJobs(Form As System.Windows.Forms.Form, PayrollFormat As modEnums.enmPayrollFormat, ByRef outJobs As List(Of _JobList.Item), ByRef outError As String, Optional ReenableFormOnSuccess As Boolean = True) As Boolean
            Dim j As _JobList
            Dim NextPageLinkParam As String

            j = New _JobList

            outJobs = New List(Of _JobList.Item)

            ' The IsHeader eq false filter is sent only with the first request; later pages are
            ' fetched from the server's next-page link.
            If ExecuteWithFormLock(Of _JobList)(Form, PayrollFormat, "DetailJobs", "?$filter=IsHeader eq false", False, j, outError, False, False) = True Then

                outJobs.AddRange(j.Items)
                While (j.NextPageLink IsNot Nothing)
                    NextPageLinkParam = j.NextPageLink.ToString.Substring(j.NextPageLink.ToString.LastIndexOf("/") + 1)
                    If ExecuteWithFormLock(Of _JobList)(Form, PayrollFormat, "DetailJobs", NextPageLinkParam, False, j, outError, False, False) = True Then
                        outJobs.AddRange(j.Items)
                    Else
                        GetDetailJobs = False
                        Exit Function
                    End If
                End While

            Else
                GetDetailJobs = False
                Exit Function
            End If

            If (ReenableFormOnSuccess = True) Then
                If Form IsNot Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If

            End If

            GetDetailJobs = True
        End Function

        ''' <summary>
        ''' Overloaded by the element type of the output list: this version reads PayrollCategories
        ''' restricted to Type 'Wages', and the overload below reads WageCategories. Which one runs
        ''' depends on the list type the caller passes.
        ''' </summary>
        Public Function GetWagePayrollCategories(Form As System.Windows.Forms.Form, PayrollFormat As modEnums.enmPayrollFormat, ByRef outPayrollCategories As List(Of _PayrollCategoryList.Item), ByRef outError As String, Optional ReenableFormOnSuccess As Boolean = True) As Boolean
            Dim d As _PayrollCategoryList
            Dim NextPageLinkParam As String

            d = New _PayrollCategoryList

            outPayrollCategories = New List(Of _PayrollCategoryList.Item)

            ' The filter compares Type to the literal 'Wages', so the server decides which
            ' categories match.
            If ExecuteWithFormLock(Of _PayrollCategoryList)(Form, PayrollFormat, "PayrollCategories", "?$filter=Type eq 'Wages'", False, d, outError, False, False) = True Then
                outPayrollCategories.AddRange(d.Items)
                While (d.NextPageLink IsNot Nothing)
                    NextPageLinkParam = d.NextPageLink.ToString.Substring(d.NextPageLink.ToString.LastIndexOf("/") + 1)
                    If ExecuteWithFormLock(Of _PayrollCategoryList)(Form, PayrollFormat, "PayrollCategories", NextPageLinkParam, False, d, outError, False, False) = True Then
                        outPayrollCategories.AddRange(d.Items)
                    Else
                        GetWagePayrollCategories = False
                        Exit Function
                    End If
                End While

            Else
                GetWagePayrollCategories = False
                Exit Function
            End If

            If (ReenableFormOnSuccess = True) Then
                If Form IsNot Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If

            End If

            GetWagePayrollCategories = True
        End Function

        ''' <summary>
        ''' Overload filled from the WageCategories resource with no filter, returning every wage
        ''' category over all pages.
        ''' </summary>
        Public Function GetWagePayrollCategories(Form As System.Windows.Forms.Form, PayrollFormat As modEnums.enmPayrollFormat, ByRef outPayrollCategories As List(Of _WageCategoryList.Item), ByRef outError As String, Optional ReenableFormOnSuccess As Boolean = True) As Boolean
            Dim d As _WageCategoryList
            Dim NextPageLinkParam As String

            d = New _WageCategoryList

            outPayrollCategories = New List(Of _WageCategoryList.Item)

            If ExecuteWithFormLock(Of _WageCategoryList)(Form, PayrollFormat, "WageCategories", "", False, d, outError, False, False) = True Then
                outPayrollCategories.AddRange(d.Items)
                While (d.NextPageLink IsNot Nothing)
                    NextPageLinkParam = d.NextPageLink.ToString.Substring(d.NextPageLink.ToString.LastIndexOf("/") + 1)

                    ' As in the other loaders, a failed page ends the call with False and the
                    ' partial list already in the output parameter.
                    If ExecuteWithFormLock(Of _WageCategoryList)(Form, PayrollFormat, "WageCategories", NextPageLinkParam, False, d, outError, False, False) = True Then
                        outPayrollCategories.AddRange(d.Items)
                    Else
                        GetWagePayrollCategories = False
                        Exit Function
                    End If
                End While

            Else
                GetWagePayrollCategories = False
                Exit Function
            End If

            If (ReenableFormOnSuccess = True) Then
                If Form IsNot Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If

            End If

            GetWagePayrollCategories = True
        End Function

        ''' <summary>
        ''' Sends one standard-pay record to its own resource path built from the record's UID. The
        ''' result and outError come straight from SendWithUiLock, and ReenableFormOnSuccess is
        ''' passed through so that call decides whether the form is restored.
        ''' </summary>
        Public Function UpdateEmployeeStandardPay(Form As System.Windows.Forms.Form, PayrollFormat As modEnums.enmPayrollFormat, EmployeeStandardPay As _EmployeeStandardPayList.Item, ByRef outError As String, Optional ReenableFormOnSuccess As Boolean = True) As Boolean
            ' UID.ToString is used directly in the path, so the record must already carry the UID
            ' the server assigned.
            Return SendWithUiLock(Of _EmployeeStandardPayList.Item)(Form, PayrollFormat, "EmployeeStandardPay/" & EmployeeStandardPay.UID.ToString, EmployeeStandardPay, False, "", outError, True, ReenableFormOnSuccess)
        End Function

        ''' <summary>
        ''' Same as the standard-pay update, but for one payroll-details record addressed by its UID
        ''' under EmployeePayrollDetails.
        ''' </summary>
        Public Function UpdateEmployeePayrollDetails(Form As System.Windows.Forms.Form, PayrollFormat As modEnums.enmPayrollFormat, EmployeePayrollDetails As _EmployeePayrollDetailsList.Item, ByRef outError As String, Optional ReenableFormOnSuccess As Boolean = True) As Boolean
            Return SendWithUiLock(Of _EmployeePayrollDetailsList.Item)(Form, PayrollFormat, "EmployeePayrollDetails/" & EmployeePayrollDetails.UID.ToString, EmployeePayrollDetails, False, "", outError, True, ReenableFormOnSuccess)
        End Function

    End Module

End Namespace
