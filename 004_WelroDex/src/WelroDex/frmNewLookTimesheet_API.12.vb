' Turns a payroll format into the payroll system name shown to the user. The name depends on both
' the format passed in and the location's submitting method. Each name is fetched by a numeric
' key, either from the message string table or through LookupByIndex. Any pairing the code does
' not list falls back to one default text.
Imports WelroDex.clsSystemSettings
Imports WelroDex.modEnums
Imports WelroDex.clsTimesheetGrid_NEW
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports System.Windows.Forms.Form
Imports C1.Win.C1SuperTooltip
Imports WelroDex.clsUserPreferences
Imports WelroDex.clsLocationOptions
Imports WelroDex.clsUserSecurityOptions
Imports System.Web.Script.Serialization
Imports WelroDex.clsResultObject
Imports WelroDex.clsTimesheetObject
Imports WelroDex.clsAccountSettings
Imports System.ServiceModel
Imports BridaToAPI.WLAPI_2_0_0
Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API
    Inherits System.Windows.Forms.Form

#Region "Exporting Timesheets"

    ''' <summary>
    ''' Any format not listed under the active submitting method returns the default text rather
    ''' than raising an error, so callers always get a name.
    ''' </summary>
    Private Function GetPayrollSystemName(ByVal payroll_format As enmPayrollFormat) As String

        ' This default survives every path that no Case matches, including a submitting method
        ' other than file or database.
        Dim payroll_name As String = StringTable.StringTable.GetMessageText(984448)

        ' The outer branch comes first, so the same format can give different names. For example,
        ' SMOOTHPAY under SUBMIT_TO_FILE gives LookupByIndex(985212), but SMOOTHPAY under
        ' SUBMIT_TO_DB matches no inner Case and returns the default.
        Select Case LocOpts.Time.Submitting.Method

            ' In file mode only TABS and SMOOTHPAY have their own names. MYOB here, for instance,
            ' falls through to the default.
            Case enmSubmittingMethod.SUBMIT_TO_FILE

                Select Case payroll_format

                    Case enmPayrollFormat.TABS
                        ' DirectCast needs the looked-up value to be a String or Nothing. Any
                        ' other type throws InvalidCastException, while Nothing is passed back to
                        ' the caller as is.
                        payroll_name = DirectCast(LookupByIndex(985186), String)

                    Case enmPayrollFormat.SMOOTHPAY
                        payroll_name = DirectCast(LookupByIndex(985212), String)

                End Select

            ' In database mode several formats share one key, so different formats can show
            ' identical names.
            Case enmSubmittingMethod.SUBMIT_TO_DB

                Select Case payroll_format

                    ' MYOB, MYOB_CLOUD, MYOB_WEB_AUTH_ONCE and MYOB_ADVANCED_API all read message
                    ' 149172.
                    Case enmPayrollFormat.MYOB
                        payroll_name = StringTable.StringTable.GetMessageText(149172)

                    Case enmPayrollFormat.QUICKBOOKS
                        ' Key 129706 is read through LookupByIndex here and for RECKON_HOSTED,
                        ' RECKON_ONE and RECKON_HOSTED_AUTH_ONCE. RECKON and RECKON_IIF_FILE read
                        ' the same number from the message table instead, so the two groups draw
                        ' on different sources.
                        payroll_name = DirectCast(LookupByIndex(129706), String)

                    Case enmPayrollFormat.PAYPAC
                        payroll_name = DirectCast(LookupByIndex(984856), String)

                    ' XERO_WEB_AUTH_ONCE uses this same lookup, so both Xero variants display one
                    ' name.
                    Case enmPayrollFormat.XERO_API
                        payroll_name = DirectCast(LookupByIndex(176074), String)

                    Case enmPayrollFormat.RECKON
                        ' This is the message-table path for key 129706, which RECKON_IIF_FILE
                        ' shares.
                        payroll_name = StringTable.StringTable.GetMessageText(129706)

                    Case enmPayrollFormat.TALDETEC
                        payroll_name = StringTable.StringTable.GetMessageText(141802)

                    ' Cross-charging uses the same text as plain TALDETEC, so the user cannot
                    ' tell the two apart by name.
                    Case enmPayrollFormat.TALDETEC_CROSS_CHARGING
                        payroll_name = StringTable.StringTable.GetMessageText(141802)

                    ' Unlike this variant, MYOB_ADVANCED_CSV has its own lookup key.
                    Case enmPayrollFormat.MYOB_CLOUD
                        payroll_name = StringTable.StringTable.GetMessageText(149172)

                    Case enmPayrollFormat.ROCKFAST
                        payroll_name = DirectCast(LookupByIndex(984790), String)

                    Case enmPayrollFormat.ADP_PAYFORCE
                        payroll_name = DirectCast(LookupByIndex(984528), String)

                    Case enmPayrollFormat.MYOB_TEXT_FILE
                        payroll_name = StringTable.StringTable.GetMessageText(984492)

                    Case enmPayrollFormat.RECKON_IIF_FILE
                        payroll_name = StringTable.StringTable.GetMessageText(129706)

                    Case enmPayrollFormat.PAYS_ONLINE
                        payroll_name = DirectCast(LookupByIndex(984764), String)

                    Case enmPayrollFormat.MYOB_EXO
                        payroll_name = DirectCast(LookupByIndex(984712), String)

                    Case enmPayrollFormat.DATAPAY
                        payroll_name = StringTable.StringTable.GetMessageText(984824)

                    Case enmPayrollFormat.E_PAYDAY_CSV
                        payroll_name = StringTable.StringTable.GetMessageText(984572)

                    Case enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                        payroll_name = DirectCast(LookupByIndex(984886), String)

                    Case enmPayrollFormat.RECKON_HOSTED
                        payroll_name = DirectCast(LookupByIndex(129706), String)

                    ' KEYPAY_TIMES reads the same message 146052, so the two KeyPay formats
                    ' display alike.
                    Case enmPayrollFormat.KEYPAY
                        payroll_name = StringTable.StringTable.GetMessageText(146052)

                    Case enmPayrollFormat.PAYTEK
                        payroll_name = StringTable.StringTable.GetMessageText(984608)

                    Case enmPayrollFormat.FLAREHR
                        payroll_name = DirectCast(LookupByIndex(984638), String)

                    Case enmPayrollFormat.SAPPHIRE_ONE
                        payroll_name = DirectCast(LookupByIndex(984670), String)

                    Case enmPayrollFormat.RECKON_ONE
                        ' This is one of four formats resolved by LookupByIndex(129706).
                        payroll_name = DirectCast(LookupByIndex(129706), String)

                    Case enmPayrollFormat.XERO_WEB_AUTH_ONCE
                        payroll_name = DirectCast(LookupByIndex(176074), String)

                    Case enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                        payroll_name = StringTable.StringTable.GetMessageText(149172)

                    Case enmPayrollFormat.INFINET_CLOUD
                        payroll_name = DirectCast(LookupByIndex(984950), String)

                    Case enmPayrollFormat.PAY_PACK
                        payroll_name = StringTable.StringTable.GetMessageText(984996)

                    Case enmPayrollFormat.MYOB_ADVANCED_CSV
                        payroll_name = DirectCast(LookupByIndex(985030), String)

                    Case enmPayrollFormat.HR3
                        payroll_name = DirectCast(LookupByIndex(142402), String)

                    Case enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                        payroll_name = DirectCast(LookupByIndex(129706), String)

                    Case enmPayrollFormat.CRYSTAL_PAYROLL_CSV
                        payroll_name = DirectCast(LookupByIndex(985072), String)

                    Case enmPayrollFormat.PAY_SAUCE_CSV
                        payroll_name = DirectCast(LookupByIndex(985120), String)

                    Case enmPayrollFormat.IPAYROLL
                        payroll_name = DirectCast(LookupByIndex(144984), String)

                    ' MYOB_ADVANCED_API shares the generic MYOB text, while MYOB_ADVANCED_CSV
                    ' above uses a separate lookup.
                    Case enmPayrollFormat.MYOB_ADVANCED_API
                        payroll_name = StringTable.StringTable.GetMessageText(149172)

                    Case enmPayrollFormat.KEYPAY_TIMES
                        payroll_name = StringTable.StringTable.GetMessageText(146052)

                    Case enmPayrollFormat.SAASU
                        payroll_name = DirectCast(LookupByIndex(168972), String)

                    Case enmPayrollFormat.VIEWPOINT
                        payroll_name = DirectCast(LookupByIndex(985150), String)

                End Select

        End Select

        ' The single exit returns either the default from the start or the one name assigned by
        ' the matching Case.
        Return payroll_name

    End Function

#End Region

End Class
End Namespace
