' Stores connection settings for an accounting web API and then reads its tracking options and
' item lists into clsPayCat lists. SetLoginDetails compares new credentials and auth flags with
' module-level Last* fields, clears the cached token when they differ, and passes everything on to
' XeroJSON.modXero.SetLoginDetails. GetTrackingCategoryAndPayItemDetails always calls
' SetLoginDetails first. It then uses GetAPIResponse, DrillXMLNode and DrillXMLValue to walk each
' XML response. Any required value that is missing ends the call with False and puts the message
' in outError.
Option Explicit On

Imports System.Xml
Imports System.Collections.Generic
Imports System.Web
Imports MessageDialogs

Namespace WelroDex.Xero
Partial Public Module modXero

#Region "BridaToAPI Logins"

    Sub SetLoginDetails(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, SiteName As String,
                        XeroUserName As String, XeroPassword As String,
                        UseManualWebAuth As Boolean,
                        UseFullManualWebAuth As Boolean,
                        DefaultOrgName_RequiredIfMultipleOrgs As String)

        ' A blank site name, or one equal to the looked-up placeholder, is replaced by the current
        ' session's username, so later steps always get a non-empty value.
        If SiteName = LookupString(25274) OrElse SiteName = "" Then
            SiteName = Cloud.Session.modSession.Username
        End If

        If PayrollFormat = modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE Then
            RedirectUrl = LookupString(288680)
            PrimaryLoginUrl = LookupString(288700)
            SecondaryLoginUrl = LookupString(288764)
            ' Only the web-auth-once format uses the site name as the client id; the other format
            ' leaves ClientId as it was.
            ClientId = SiteName
        Else
            RedirectUrl = LookupString(281440)
            PrimaryLoginUrl = LookupString(281312)
            SecondaryLoginUrl = LookupString(281376)

            ' Reads a per-assembly value under a registry key whose path gains an extra segment on
            ' 64-bit Windows; the rest of the login setup runs only when this value already equals
            ' the expected string.
            If My.Computer.Registry.GetValue(LookupString(260792) & If(Environment.Is64BitOperatingSystem, LookupString(260852), "") & LookupString(260880),
                                             My.Application.Info.AssemblyName & LookupString(261030), "") <> LookupString(261042) Then
                Try
                    My.Computer.Registry.SetValue(LookupString(260792) & If(Environment.Is64BitOperatingSystem, LookupString(260852), "") & LookupString(260880),
                                                  My.Application.Info.AssemblyName & LookupString(261030), 11000, Microsoft.Win32.RegistryValueKind.DWord)
                    MessageBoxCompat.ShowMessage(Form, LookupString(261056) & My.Application.Info.AssemblyName, MsgBoxStyle.OkOnly, Nothing)

                Catch ex As Exception
                    MessageBoxCompat.ShowMessage(Form, LookupString(261124) & ex.Message, MsgBoxStyle.OkOnly, Nothing)
                End Try
                ' The early exit skips forwarding the details, the version check and setting
                ' LoginDetailsSaved, so the settings are not applied on this call even though the
                ' registry value was written.
                Exit Sub
            End If

            ' The reset runs only if each manual-auth flag has changed or is off. For example, if
            ' UseManualWebAuth stays True across calls, this test fails and the cached token is
            ' kept even when the username changes.
            If (UseManualWebAuth <> LastUseManualWebAuth OrElse Not UseManualWebAuth) AndAlso
               (UseFullManualWebAuth <> LastUseFullManualWebAuth OrElse Not UseFullManualWebAuth) Then

                ' A change in any one of the five inputs resets the session. Repeating a call with
                ' identical values keeps the existing token.
                If XeroUserName <> LastXeroUserName OrElse
                   XeroPassword <> LastXeroPassword OrElse
                   UseManualWebAuth <> LastUseManualWebAuth OrElse
                   UseFullManualWebAuth <> LastUseFullManualWebAuth OrElse
                   DefaultOrgName_RequiredIfMultipleOrgs <> LastDefaultOrgName Then

                    'reset existing connection details
                    LastXeroUserName = XeroUserName
                    LastXeroPassword = XeroPassword

                    LastUseManualWebAuth = UseManualWebAuth
                    LastUseFullManualWebAuth = UseFullManualWebAuth

                    LastDefaultOrgName = DefaultOrgName_RequiredIfMultipleOrgs

                    AccessToken = ""
                    ' Setting the expiry to the current time marks the cleared token as already
                    ' expired, so the next request has to obtain a new one.
                    mtXeroTokenExpiresAt = Now
                End If
            End If
        End If

        XeroJSON.modXero.SetLoginDetails(Form, PayrollFormat, SiteName, XeroUserName, XeroPassword, UseManualWebAuth,
                                         UseFullManualWebAuth, DefaultOrgName_RequiredIfMultipleOrgs)

        ' The version check runs only until XeroJSON.modXero reports it as done, and it runs after
        ' the login details have been handed over.
        If Not XeroJSON.modXero.CheckedVersion Then
            XeroJSON.modXero.CheckXeroVersion(Form, PayrollFormat, "")
        End If

        ' Engineer logins get the debug window, which is recreated if it was never made or has
        ' been closed and disposed.
        If IsLoggedInAsEngineer(_comodFiles.Access) Then
            If _comodMain.gfrmDebugAPI Is Nothing OrElse _comodMain.gfrmDebugAPI.IsDisposed Then
                _comodMain.gfrmDebugAPI = New frmDebugAPI
            End If
            _comodMain.gfrmDebugAPI.Show()
        End If

        LoginDetailsSaved = True
    End Sub

    Public Function GetTrackingCategoryAndPayItemDetails(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, SiteName As String,
        XeroUserName As String, XeroPassword As String,
        UseManualWebAuth As Boolean, UseFullManualWebAuth As Boolean,
        DefaultOrgName_RequiredIfMultipleOrgs As String,
        OnlyGetTrackingCategories As Boolean,
        ByRef outTrackCats As List(Of clsPayCat),
        ByRef outPayCats As List(Of clsPayCat),
        ByRef outError As String) As Boolean

        ' The login details are refreshed before every fetch, so the requests below use the
        ' current credentials and any reset token.
        SetLoginDetails(Form, PayrollFormat, SiteName, XeroUserName, XeroPassword, UseManualWebAuth,
                     UseFullManualWebAuth,
                     DefaultOrgName_RequiredIfMultipleOrgs)

        Dim bAPIResult As Boolean
        Dim sErr As String
        sErr = ""

        outTrackCats = New List(Of clsPayCat)

        'first start with tracking categories
        '-------------------------------------

        Dim sTrackingCategoryID As String = ""

        'Get Xero Tracking Categories
        Dim objTrackingCategories As XmlNodeList = Nothing
        bAPIResult = GetAPIResponse(Form, PayrollFormat, "TrackingCategories",
                                    objTrackingCategories, "TrackingCategory", "", False, sErr, False)
        ' A failed category request returns at once; outPayCats is not assigned on this path.
        If bAPIResult = False Then
            outError = sErr
            Return False
        End If

        Dim objTrackingCategory As XmlNodeList = Nothing
        ' The category ID is read from the node reached by the two-level path; if the path is
        ' absent, the ID stays empty.
        If DrillXMLNode(sErr, objTrackingCategories, objTrackingCategory, LookupString(288942), LookupString(288982)) Then
            DrillXMLValue(sErr, sTrackingCategoryID, objTrackingCategory, LookupString(289024))
        End If

        ' With no category ID, no options are requested and outTrackCats stays empty, yet the
        ' method still goes on to the items.
        If sTrackingCategoryID <> "" Then

            Dim objTrackingOptions As XmlNodeList = Nothing
            ' If this options request fails, the code moves on with whatever tracking options it
            ' has, which here is none, and does not set outError.
            If GetAPIResponse(Form, PayrollFormat, LookupString(288942), objTrackingOptions,
                              LookupString(289064) & sTrackingCategoryID, "", False, sErr, False) Then

                ' The node list is drilled in place, with objTrackingOptions passed as both input
                ' and output.
                If DrillXMLNode(sErr, objTrackingOptions, objTrackingOptions, LookupString(289172)) = False Then
                    outError = sErr
                    Return False
                End If

                Dim objTrackingOption As XmlNodeList = Nothing
                If DrillXMLNode(sErr, objTrackingOptions, objTrackingOption, LookupString(289208)) Then

                    Dim t As Integer
                    For t = 0 To objTrackingOption.Count - 1

                        'get the name and ID and store them
                        Dim sTrackOption As String = ""
                        Dim sTrackOptionID As String = ""
                        ' Each option must have both an ID and a name; a single missing value
                        ' stops the whole call, and options already added remain in outTrackCats.
                        If DrillXMLValue(sErr, sTrackOptionID, objTrackingOption(t).ChildNodes, LookupString(289226)) = False Then
                            outError = sErr
                            Return False
                        End If

                        If DrillXMLValue(sErr, sTrackOption, objTrackingOption(t).ChildNodes, "Name") = False Then
                            outError = sErr
                            Return False
                        End If

                        outTrackCats.Add(New clsPayCat(sTrackOption, "", sTrackOptionID))

                    Next t

                End If

                ' Tracking options are sorted by name only after every option has been read.
                outTrackCats.Sort(AddressOf PayCategoryComparer.Instance.CompareByName)
            End If
        End If

        ' The pay list is created before the tracking-only return, so a caller that asked only for
        ' tracking categories receives an empty list, not Nothing.
        outPayCats = New List(Of clsPayCat)

        If OnlyGetTrackingCategories = True Then
            Return True
        End If

        'Get Xero item Info
        Dim objItems As XmlNodeList = Nothing
        If GetAPIResponse(Form, PayrollFormat, LookupString(178064), objItems, LookupString(178084), "", False, sErr, False) = False Then
            outError = sErr
            Return False
        End If

        Dim objItem As XmlNodeList = Nothing
        If DrillXMLNode(sErr, objItems, objItem, LookupString(289262)) = False Then
            outError = sErr
            Return False
        End If

        Dim i As Integer
        For i = 0 To objItem.Count - 1

            'get the name and ID
            Dim sPayItemName As String = ""
            Dim sPayItemCodeID As String = ""
            ' Status starts at the looked-up default value, and an item that has no status element
            ' is treated as having that value.
            Dim sPayItemStatus As String = LookupString(178202)
            If DrillXMLValue(sErr, sPayItemCodeID, objItem(i).ChildNodes, LookupString(289292)) = False Then
                outError = sErr
                Return False
            End If

            If DrillXMLValue(sErr, sPayItemName, objItem(i).ChildNodes, "Name") = False Then
                outError = sErr
                Return False
            End If

            If DrillXMLValue(sErr, sPayItemStatus, objItem(i).ChildNodes, LookupString(178214)) = False Then
                ' The status is reset to the default here because a failed lookup may have changed
                ' the variable.
                sPayItemStatus = LookupString(178202)
            End If

            Dim sPayItemCode As String = ""
            Dim sIgnoredErr As String = ""
            ' Both code values are optional, and their lookup errors go to a throwaway string so
            ' they cannot replace sErr.
            DrillXMLValue(sIgnoredErr, sPayItemCode, objItem(i).ChildNodes, LookupString(289324))

            Dim sPayItemCode2 As String = ""
            sIgnoredErr = ""
            DrillXMLValue(sIgnoredErr, sPayItemCode2, objItem(i).ChildNodes, LookupString(289344))

            ' Only items whose status equals the default value are added; items with any other
            ' status are skipped silently.
            If sPayItemStatus.ToString() = LookupString(178202) Then
                outPayCats.Add(New clsPayCat(sPayItemName, LookupString(30740), sPayItemCodeID, sPayItemCode, sPayItemCode2))
            End If

        Next i

        ' The same response is drilled a second time along a different path, and objItem is reused
        ' to hold the second list.
        If DrillXMLNode(sErr, objItems, objItem, LookupString(178178)) = False Then
            outError = sErr
            Return False
        End If

        Dim j As Integer
        For j = 0 To objItem.Count - 1

            Dim sItemName As String = ""
            Dim sItemID As String = ""
            Dim sItemStatus As String = LookupString(178202)
            If DrillXMLValue(sErr, sItemID, objItem(j).ChildNodes, LookupString(176744)) = False Then
                outError = sErr
                Return False
            End If

            If DrillXMLValue(sErr, sItemName, objItem(j).ChildNodes, "Name") = False Then
                outError = sErr
                Return False
            End If

            If DrillXMLValue(sErr, sItemStatus, objItem(j).ChildNodes, LookupString(178214)) = False Then
                sItemStatus = LookupString(178202)
            End If

            If sItemStatus.ToString() = LookupString(178202) Then
                ' Entries from the second list get a different type string and no codes, so the
                ' two kinds can be told apart later.
                outPayCats.Add(New clsPayCat(sItemName, LookupString(32030), sItemID))
            End If

        Next j

        ' Both kinds of entry are sorted together with the alternate comparer once both passes are
        ' done.
        outPayCats.Sort(AddressOf PayCategoryComparer.Instance.CompareByNameAlt)

        Return True

    End Function

#End Region

End Module
End Namespace
