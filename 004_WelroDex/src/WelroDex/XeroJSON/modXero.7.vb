' Loads pay-related lists from the Xero API as clsPayCat entries: tracking category options,
' earnings rates and leave types. Both functions follow the same order: make sure a web token
' exists for the current organisation, run the version check once, then use the shared Version
' value to choose between the NZ endpoints and the others. The NZ responses are read into
' PayItemsNZ and the others into PayItems. Results come back through ByRef lists, and a False
' return stops at the first failed API call. Module-level state (ConnectionName, CurrentOrgName,
' CheckedVersion, Version) is shared between these calls and the rest of modXero.
Imports System.Web.Script.Serialization
Imports System.Reflection

Imports System.Drawing.Imaging
Imports Microsoft.VisualBasic.FileIO.FileSystem

Namespace WelroDex.XeroJSON
Partial Public Module modXero

#Region " Get Lists "


    Public Function GetTrackingCategoryAndPayItemDetails(ByVal Form As Form, _
                                                         ByVal PayrollFormat As enmPayrollFormat, _
                                                         ByVal SiteName As String, _
                                                         ByVal XeroUserName As String, _
                                                         ByVal XeroPassword As String, _
                                                         ByVal UseManualWebAuth As Boolean, _
                                                         ByVal UseFullManualWebAuth As Boolean, _
                                                         ByVal DefaultOrgName_RequiredIfMultipleOrgs As String, _
                                                         ByVal OnlyGetTrackingCategories As Boolean, _
                                                         ByRef outTrackCats As List(Of clsPayCat), _
                                                         ByRef outPayCats As List(Of clsPayCat), _
                                                         ByRef outError As String) As Boolean

        ' The login details are stored first because the token prompt and every GetAPIResponse
        ' call below depend on them.
        SetLoginDetails(Form, PayrollFormat, SiteName, XeroUserName, XeroPassword, UseManualWebAuth, UseFullManualWebAuth, DefaultOrgName_RequiredIfMultipleOrgs)

        ' In XERO_WEB_AUTH_ONCE mode the token is only requested when ConnectionName differs from
        ' CurrentOrgName. Copying CurrentOrgName into ConnectionName after success means later
        ' calls for the same organisation skip the prompt. If the prompt fails, the form is
        ' re-enabled and its wait cursor cleared before returning False, and outError is left
        ' unchanged.
        If PayrollFormat = enmPayrollFormat.XERO_WEB_AUTH_ONCE Then
            If ConnectionName <> CurrentOrgName Then
                If PromptForXeroToken(Form) Then
                    ConnectionName = CurrentOrgName
                Else
                    If Form IsNot Nothing Then
                        Form.UseWaitCursor = False
                        Form.Enabled = True
                    End If
                    Return False
                End If
            End If
        End If

        ' Version, read below to pick the NZ or the other endpoints, is only checked here while
        ' CheckedVersion is False.
        If CheckedVersion = False Then
            CheckXeroVersion(Form, PayrollFormat, outError)
        End If

        Dim ErrorString As String = ""

        '********* Get the tracking categories and their options


        Dim TrackCatID As String = ""
        ' The timesheet tracking category ID has a different location in each version: a lowercase
        ' field on the NZ pay items response, or nested under Settings for the others. Only the NZ
        ' branch replaces an empty error text with a fallback message.
        If Version = enumXeroVersion.NZ Then
            Dim Response As String = ""
            If GetAPIResponse(Form, PayrollFormat, Global.StringTable.StringTable.GetMessageText(298322), Response, Global.StringTable.StringTable.GetMessageText(298362), "", False, ErrorString, False, False) = False Then
                outError = ErrorString
                If outError = "" Then outError = Global.StringTable.StringTable.GetMessageText(298494)
                Return False
            End If

            TrackCatID = JSONUtils.JSON_Deserialise(Of PayItemsNZ)(Response).trackingCategories.timesheetTrackingCategoryID
        Else
            Dim SettingsResponse As String = ""
            If GetAPIResponse(Form, PayrollFormat, Global.StringTable.StringTable.GetMessageText(288828), SettingsResponse, Global.StringTable.StringTable.GetMessageText(288848), "", False, ErrorString, False, False) = False Then
                outError = ErrorString
                Return False
            End If

            TrackCatID = JSONUtils.JSON_Deserialise(Of PayItems)(SettingsResponse).Settings.TrackingCategories.TimesheetCategories.TrackingCategoryID
        End If


        outTrackCats = New List(Of clsPayCat)

        ' An empty TrackCatID leaves outTrackCats empty, and the pay items are still loaded.
        If TrackCatID <> "" Then

            Dim TrackCatList As String = ""
            If GetAPIResponse(Form, PayrollFormat, "TrackingCategories.json", TrackCatList, Global.StringTable.StringTable.GetMessageText(289064) & TrackCatID, "", False, ErrorString, False, False) = False Then
                outError = ErrorString
                Return False
            End If


            ' Only the first category in the response is read. Each of its options becomes a
            ' clsPayCat with an empty middle field and the option's ID. For example, a category
            ' with three options gives three entries.
            Dim TrackCatData As TrackingCategories = JSONUtils.JSON_Deserialise(Of TrackingCategories)(TrackCatList)

            For i = 0 To TrackCatData.Categories(0).Options.Count - 1
                outTrackCats.Add(New clsPayCat(TrackCatData.Categories(0).Options(i).Name, "", TrackCatData.Categories(0).Options(i).TrackingOptionID))
            Next

            outTrackCats.Sort(AddressOf PayCatComparers.Instance.CompareFirstByName)

        End If

        ' outPayCats is created before the early return, so a caller asking only for tracking
        ' categories gets an empty list rather than Nothing.
        outPayCats = New List(Of clsPayCat)

        If OnlyGetTrackingCategories Then
            Return True
        End If

        ' The NZ path needs two calls. Earnings rates are kept when currentRecord is set, and
        ' leave types come from a second response and are kept when isActive is set. Both kinds go
        ' into one list, separated by different message-table texts in the middle field, and are
        ' sorted together. For example, four rates with three current plus two active leave types
        ' give five entries.
        If Version = enumXeroVersion.NZ Then

            Dim PayItemsNZList As String = ""
            If GetAPIResponse(Form, PayrollFormat, Global.StringTable.StringTable.GetMessageText(298670), PayItemsNZList, Global.StringTable.StringTable.GetMessageText(298700), "", False, ErrorString, False, False) = False Then
                outError = ErrorString
                Return False
            End If

            Dim PayItemsData As PayItemsNZ = JSONUtils.JSON_Deserialise(Of PayItemsNZ)(PayItemsNZList)

            For i = 0 To PayItemsData.earningsRates.Count - 1
                If PayItemsData.earningsRates(i).currentRecord Then
                    outPayCats.Add(New clsPayCat(PayItemsData.earningsRates(i).name, Global.StringTable.StringTable.GetMessageText(30740), PayItemsData.earningsRates(i).earningsRateID))
                End If
            Next

            ' Any failure here returns False, but the earnings rates already added stay in
            ' outPayCats.
            Dim unavailLeaveTypeList As String = ""
            If GetAPIResponse(Form, PayrollFormat, "UnavailableLeaveTypes.json", unavailLeaveTypeList, "GET", "", False, ErrorString, False, False) = False Then
                outError = ErrorString
                Return False
            End If
            Dim unavailLeaveTypes As PayItemsNZ = JSONUtils.JSON_Deserialise(Of PayItemsNZ)(unavailLeaveTypeList)

            For i = 0 To unavailLeaveTypes.leaveTypes.Count - 1
                If unavailLeaveTypes.leaveTypes(i).isActive Then
                    outPayCats.Add(New clsPayCat(unavailLeaveTypes.leaveTypes(i).name, Global.StringTable.StringTable.GetMessageText(32030), unavailLeaveTypes.leaveTypes(i).leaveTypeID))
                End If
            Next


            outPayCats.Sort(AddressOf PayCatComparers.Instance.CompareSecondByName)
        Else
            ' A single payitems response holds both earnings rates and leave types. Each is
            ' filtered by CurrentRecord and then sorted with a comparer different from the NZ one.
            Dim PayItemsList As String = ""
            If GetAPIResponse(Form, PayrollFormat, "payitems.json", PayItemsList, Global.StringTable.StringTable.GetMessageText(178084), "", False, ErrorString, False, False) = False Then
                outError = ErrorString
                Return False
            End If

            Dim PayItemsData As PayItems = JSONUtils.JSON_Deserialise(Of PayItems)(PayItemsList)

            For i = 0 To PayItemsData.PayItemsDetail.EarningsRates.Count - 1
                If PayItemsData.PayItemsDetail.EarningsRates(i).CurrentRecord Then
                    outPayCats.Add(New clsPayCat(PayItemsData.PayItemsDetail.EarningsRates(i).Name, Global.StringTable.StringTable.GetMessageText(30740), PayItemsData.PayItemsDetail.EarningsRates(i).EarningsRateID))
                End If
            Next

            For i = 0 To PayItemsData.PayItemsDetail.LeaveTypes.Count - 1
                If PayItemsData.PayItemsDetail.LeaveTypes(i).CurrentRecord Then
                    outPayCats.Add(New clsPayCat(PayItemsData.PayItemsDetail.LeaveTypes(i).Name, Global.StringTable.StringTable.GetMessageText(32030), PayItemsData.PayItemsDetail.LeaveTypes(i).LeaveTypeID))
                End If
            Next

            outPayCats.Sort(AddressOf PayCatComparers.Instance.CompareNamesDirect)

        End If


        Return True
    End Function
    ''' <summary>
    ''' Returns the leave types as accrual items, using the same token and version steps as above.
    ''' SetLoginDetails is not called, so the login details must already have been set by an earlier
    ''' call. Entries are appended to outAccruals, which must already be a list; any existing items
    ''' are kept and sorted along with the new ones.
    ''' </summary>
    Public Function GetAccrualItems(ByVal Form As Form, _
                                    ByVal PayrollFormat As enmPayrollFormat, _
                                    ByRef outAccruals As List(Of clsPayCat), _
                                    ByRef outError As String) As Boolean

        If PayrollFormat = enmPayrollFormat.XERO_WEB_AUTH_ONCE Then
            If ConnectionName <> CurrentOrgName Then
                If PromptForXeroToken(Form) Then
                    ConnectionName = CurrentOrgName
                Else
                    If Form IsNot Nothing Then
                        Form.UseWaitCursor = False
                        Form.Enabled = True
                    End If
                    Return False
                End If
            End If
        End If

        If CheckedVersion = False Then
            CheckXeroVersion(Form, PayrollFormat, outError)
        End If

        Dim Response As String = ""

        If Version = enumXeroVersion.NZ Then

            ' Errors from GetAPIResponse go straight into outError, with no fallback text.
            If GetAPIResponse(Form, PayrollFormat, "UnavailableLeaveTypes.json", Response, "GET", "", False, outError, False, False) = False Then Return False

            ' NZ leave types are included when isActive is set. The early return stops the non-NZ
            ' code below from also running.
            Dim Accruals As PayItemsNZ = JSONUtils.JSON_Deserialise(Of PayItemsNZ)(Response)

            For i = 0 To Accruals.leaveTypes.Count - 1
                If Accruals.leaveTypes(i).isActive Then
                    outAccruals.Add(New clsPayCat(Accruals.leaveTypes(i).name, Global.StringTable.StringTable.GetMessageText(32030), Accruals.leaveTypes(i).leaveTypeID))
                End If
            Next


            outAccruals.Sort(AddressOf PayCatComparers.Instance.CompareThirdByName)

            Return True

        End If

        Dim PayItemsList As String = ""
        ' For other versions, leave types with CurrentRecord set are taken from the payitems
        ' response, and the earnings rates are ignored.
        If GetAPIResponse(Form, PayrollFormat, "payitems.json", PayItemsList, Global.StringTable.StringTable.GetMessageText(178084), "", False, outError, False, False) = False Then Return False


        Dim PayItemsData As PayItems = JSONUtils.JSON_Deserialise(Of PayItems)(PayItemsList)

        For i = 0 To PayItemsData.PayItemsDetail.LeaveTypes.Count - 1

            If PayItemsData.PayItemsDetail.LeaveTypes(i).CurrentRecord Then
                outAccruals.Add(New clsPayCat(PayItemsData.PayItemsDetail.LeaveTypes(i).Name, Global.StringTable.StringTable.GetMessageText(32030), PayItemsData.PayItemsDetail.LeaveTypes(i).LeaveTypeID))
            End If
        Next


        ' This sort uses a different comparer from the NZ branch, so the two versions can order
        ' the same names differently.
        outAccruals.Sort(AddressOf PayCatComparers.Instance.CompareFourthByName)

        Return True
    End Function

#End Region

End Module
End Namespace
