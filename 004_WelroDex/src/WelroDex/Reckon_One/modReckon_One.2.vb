' Reads leave categories, pay categories and employees from a remote payroll API and updates one
' employee's base pay rate there. Every call goes through SendApiRequest, with the endpoint paths
' and request kind taken from GetStringResource, and JSONUtils converts the JSON replies into this
' module's types. The two category readers share one paging pattern: they fetch the first page,
' then request further pages in steps of 50 by passing pgnum to SendApiRequest. Each category
' becomes a clsPayCat that holds its name, its item type as text and its id. UpdatePayDetails
' reads an employee record, changes one earning and writes the whole record back.
Imports System.Reflection
Imports WelroDex.Xero

Namespace WelroDex.Reckon_One
Partial Public Module modReckon_One

    ''' <summary>
    ''' Appends to the caller's outPayCats, which must already exist and is never cleared. It
    ''' returns False only when the first request fails, or when a later page fails while outPayCats
    ''' is still empty.
    ''' </summary>
    Function GetLeaveCats(form As Form, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outError As String) As Boolean
        Dim LoadingText As String = ""
        Dim LeaveCats1 As List(Of modReckon_One.LeaveCats)
        Dim LeaveCats2 As List(Of modReckon_One.LeaveCats)
        Dim end1 As Integer
        Dim end2 As Integer
        Dim cnt As Integer
        Dim pg2 As Boolean = False
        Dim pgnum As Integer = 0

        If Not SendApiRequest(form, CStr(GetStringResource(276406)), CStr(GetStringResource(25018)), LoadingText, False, Nothing, outError, False, 1, 0, False, False) Then
            Return False
        End If
        LeaveCats1 = JSONUtils.JSON_Deserialise(Of List(Of modReckon_One.LeaveCats))(LoadingText)

        end1 = LeaveCats1.Count - 1
        For cnt = 0 To end1
            'Add the items to list of pay rates
            outPayCats.Add(New modXero.clsPayCat(LeaveCats1(cnt).Name, CStr(LeaveCats1(cnt).LeaveItemType.Value), LeaveCats1(cnt).LeaveItemId))
        Next

        ' Paging starts when either the reply text carries the more-records flag or the first page
        ' has exactly 50 items. For example, 50 items with no flag still lead to a request at
        ' offset 50.
        If LoadingText.Contains("""MoreRecordsAvailable"":true") OrElse LeaveCats1.Count = 50 Then
            pg2 = True
            pgnum = 50
        End If

        Do While pg2
            If Not SendApiRequest(form, CStr(GetStringResource(276406)), CStr(GetStringResource(25018)), LoadingText, False, "", outError, False, 1, pgnum, True, False) Then
                ' A later page that fails ends the loop but keeps what was already added, and the
                ' method still returns True. The count includes items the caller had in the list
                ' before the call.
                If outPayCats.Count <= 0 Then Return False
                pg2 = False
                Exit Do
            End If
            LeaveCats2 = JSONUtils.JSON_Deserialise(Of List(Of modReckon_One.LeaveCats))(LoadingText)
            ' Later pages need both the flag and at least 50 items to go on. If the page at offset
            ' 50 returns 20 items, those 20 are added and the loop stops.
            If LoadingText.Contains("""MoreRecordsAvailable"":true") AndAlso LeaveCats2.Count >= 50 Then
                'MoreRecordsAvailable' is true, now turn the page.
                pgnum += 50
            Else
                pg2 = False
            End If
            end2 = LeaveCats2.Count - 1
            For cnt = 0 To end2
                'Add the items to list of pay rates
                outPayCats.Add(New modXero.clsPayCat(LeaveCats2(cnt).Name, CStr(LeaveCats2(cnt).LeaveItemType.Value), LeaveCats2(cnt).LeaveItemId))
            Next
        Loop

        Return True
    End Function
    ''' <summary>
    ''' Works the same way as GetLeaveCats, but on a different endpoint, and it reads PayItemType
    ''' and PayItemId.
    ''' </summary>
    Function GetPayCatsWithSuper(form As Form, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outError As String) As Boolean
        Dim LoadingText As String = ""
        Dim PayCats1 As List(Of modReckon_One.PayCatsWithSuper)
        Dim PayCats2 As List(Of modReckon_One.PayCatsWithSuper)
        Dim end1 As Integer
        Dim end2 As Integer
        Dim cnt As Integer
        Dim pg2 As Boolean = False
        Dim pgnum As Integer

        If Not SendApiRequest(form, CStr(GetStringResource(276446)), CStr(GetStringResource(25018)), LoadingText, False, Nothing, outError, False, 1, 0, False, False) Then
            Return False
        End If
        PayCats1 = JSONUtils.JSON_Deserialise(Of List(Of modReckon_One.PayCatsWithSuper))(LoadingText)

        end1 = PayCats1.Count - 1
        For cnt = 0 To end1
            'Add the items to list of pay rates
            outPayCats.Add(New modXero.clsPayCat(PayCats1(cnt).Name, CStr(PayCats1(cnt).PayItemType.Value), PayCats1(cnt).PayItemId))
        Next

        If LoadingText.Contains("""MoreRecordsAvailable"":true") OrElse PayCats1.Count = 50 Then
            pg2 = True
            pgnum = 50
        End If

        Do While pg2
            If Not SendApiRequest(form, CStr(GetStringResource(276446)), CStr(GetStringResource(25018)), LoadingText, False, "", outError, False, 1, pgnum, True, False) Then
                If outPayCats.Count <= 0 Then Return False
                pg2 = False
                Exit Do
            End If
            PayCats2 = JSONUtils.JSON_Deserialise(Of List(Of modReckon_One.PayCatsWithSuper))(LoadingText)
            If LoadingText.Contains("""MoreRecordsAvailable"":true") AndAlso PayCats2.Count >= 50 Then
                'MoreRecordsAvailable' is true, now turn the page.
                pgnum += 50
            Else
                pg2 = False
            End If
            end2 = PayCats2.Count - 1
            For cnt = 0 To end2
                'Add the items to list of pay rates
                outPayCats.Add(New modXero.clsPayCat(PayCats2(cnt).Name, CStr(PayCats2(cnt).PayItemType.Value), PayCats2(cnt).PayItemId))
            Next
        Loop
        Return True
    End Function
    ''' <summary>
    ''' Returns True even when a request fails. In that case outError can hold the failure while
    ''' outEmps is partial or empty.
    ''' </summary>
    Function GetEmployees(form As Form, ByRef outEmps As List(Of modReckon_One.Employees), ByRef outError As String) As Boolean
        Dim LoadingText As String = ""
        Dim EmployeesPage As modReckon_One.EmployeeList
        Dim EmployeesTotal As New modReckon_One.EmployeeList

        Dim pgnum As Integer = 0
        Dim pg2 As Boolean = True

        Do While pg2
            LoadingText = ""
            If Not SendApiRequest(form, CStr(GetStringResource(276486)), CStr(GetStringResource(25018)), LoadingText, False, "", outError, False, 1, pgnum, True, False) Then
                Exit Do
            End If
            EmployeesPage = JSONUtils.JSON_Deserialise(Of modReckon_One.EmployeeList)(LoadingText)
            ' A reply that deserialises to Nothing is treated as an empty page, so the count check
            ' below ends the loop.
            If EmployeesPage Is Nothing Then EmployeesPage = New modReckon_One.EmployeeList
            EmployeesTotal.Items.AddRange(EmployeesPage.Items)
            'A full page means there may be more, now turn the page.
            pgnum += 50
            ' Paging stops on the first page that has fewer than 50 items. With 120 employees the
            ' pages hold 50, 50 and 20. With exactly 100 employees, a third request at offset 100
            ' returns 0 items and ends the loop.
            pg2 = (EmployeesPage.Items.Count = 50)
        Loop

        For Each Employee As modReckon_One.Employee In EmployeesTotal.Items
            ' Only active employees get a detail request. A detail request that fails is skipped
            ' silently, so that employee is left out of outEmps.
            If Employee.IsActive = True Then
                LoadingText = ""
                If SendApiRequest(form, CStr(GetStringResource(276522)) & Employee.EmployeeId, CStr(GetStringResource(25018)), LoadingText, False, "", outError, False, 1, 0, False, False) Then
                    Dim EmployeeData = JSONUtils.JSON_Deserialise(Of EmployeeInfo)(LoadingText)
                    outEmps.Add(New modReckon_One.Employees With {.Employee = Employee, .EmployeeInfo = EmployeeData})
                End If
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Fetches the full employee record and checks that it has pay setup and earnings. It sets the
    ''' new rate on the earning whose id matches and then sends the whole serialised record back.
    ''' </summary>
    Function UpdatePayDetails(form As Form, EmployeeID As String, PayDetailsID As String, NewRate As Double, ByRef outError As String) As Boolean
        Dim LoadingText As String = ""
        Dim EmployeeData As modReckon_One.EmployeeInfo
        Dim EmployeeDetails As String
        Dim end1 As Integer
        Dim cnt As Integer

        ' In a Boolean function, Nothing converts to False, so each "Return Nothing" below reports
        ' failure.
        UpdatePayDetails = Nothing
        If Not SendApiRequest(form, CStr(GetStringResource(276522)) & EmployeeID, CStr(GetStringResource(25018)), LoadingText, False, "", outError, False, 1, 0, False, False) Then
            Return Nothing
        End If
        EmployeeData = JSONUtils.JSON_Deserialise(Of EmployeeInfo)(LoadingText)
        ' Every record this method writes back has this flag set to True.
        EmployeeData.IsBusinessAddressDifferent = True

        If EmployeeData.EmployeeData.PaySetup Is Nothing Then
            outError = "Employee " & EmployeeData.FirstNameBranchName & " " & EmployeeData.SurnameBusinessName & CStr(GetStringResource(276560))
            Return Nothing
        ElseIf EmployeeData.EmployeeData.PaySetup.Earnings.Count = 0 Then
            outError = "Employee " & EmployeeData.FirstNameBranchName & " " & EmployeeData.SurnameBusinessName & " has no Current Pay Details."
            Return Nothing
        End If

        end1 = EmployeeData.EmployeeData.PaySetup.Earnings.Count - 1
        ' Every earning with a matching id is updated, but a match that is not a base rate stops
        ' the method before anything is sent. If no earning matches, nothing changes and the
        ' record is still written back.
        For cnt = 0 To end1
            If EmployeeData.EmployeeData.PaySetup.Earnings(cnt).PayItemsEarningsId = PayDetailsID Then
                'Here's what we are looking for.
                If EmployeeData.EmployeeData.PaySetup.Earnings(cnt).IsBaseRate = True Then
                    EmployeeData.EmployeeData.PaySetup.Earnings(cnt).Rate = NewRate
                Else
                    outError = "Pay details for PayItem " & EmployeeData.EmployeeData.PaySetup.Earnings(cnt).PayItemName & " for Employee " & EmployeeData.FirstNameBranchName & " " & EmployeeData.SurnameBusinessName & " are not flagged as a Base Rate."
                    Return Nothing
                End If
            End If
        Next
        EmployeeDetails = JSONUtils.JSON_Serialise(EmployeeData)

        ' The write uses the second request kind and passes the serialised record as the body. An
        ' empty literal takes the place of LoadingText, so the reply text is not kept.
        If Not SendApiRequest(form, CStr(GetStringResource(276522)) & EmployeeID, CStr(GetStringResource(25028)), "", True, EmployeeDetails, outError, False, 1, 0, False, False) Then
            Return False
        End If
        Return True
    End Function

End Module
End Namespace
