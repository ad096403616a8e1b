' Declares plain data classes: a set of roster-creation flags nested in the site info class, an
' error envelope and a list of operator entries. Both envelopes carry a success flag and paging
' fields. The lowercase, underscored property names are meant to match incoming keys by name, so
' renaming a property breaks that mapping. Apart from the error text helper, the classes only hold
' data and call nothing.
#Region "Imports"

Imports System.Security.Cryptography
Imports System.Web.Script.Serialization
Imports System.Data.SqlClient
Imports WelroDex.SportalCore
Imports WengaCOMDATAACCESSLib
Imports WelroDex.SportalRestAPI
Imports System.Net.Mail
Imports System.Transactions
Imports C1.Win.C1FlexGrid
Imports ObsaTo

#End Region

Namespace WelroDex
Partial Public Class SimpleSalonAPI

    Partial Public Class SimpleSalonSiteInfo

        ''' <summary>
        ''' All three flags are set by their initializers, so a new instance creates unassigned
        ''' shifts for unknown staff and keeps existing shifts for other operators. It still imports
        ''' shifts for operators with blank names.
        ''' </summary>
        Public Class RosterCreateOptions
            Public CreateShiftForUnknownStaffasUnassignedShift As Boolean = True
            Public KeepExistingShiftsforNonSimpleSalonOperators As Boolean = True
            Public DoNotImportShiftForOperatorsWithBlankNames As Boolean = False

        End Class

    End Class

    Public Class SSError
        Public Property [error] As cError
        Public Property success As Boolean
        Public Property page_number As Integer
        Public Property rows_per_page As Integer

        ''' <summary>
        ''' Joins the error code, the text of string table entry 4832 and the message, in that
        ''' order. It throws if error is Nothing.
        ''' </summary>
        Public Function NiceMessage() As String
            Return [error].code & StringResources2.StringTable.GetMessageText(4832) & [error].message
        End Function

        Public Class cError
            Public Property code As String
            Public Property message As String
        End Class
    End Class

    Partial Public Class SSoperators
        Public Property success As Boolean
        Public Property page_number As Integer
        Public Property rows_per_page As Integer
        ''' <summary>
        ''' Stays Nothing when the operators key is absent, so check it before looping.
        ''' </summary>
        Public Property operators As List(Of [Operator])

        Public Class Level
            Public Property level_id As Integer
            Public Property name As String
        End Class
        Partial Public Class [Operator]
            Public Property address_line1 As String
            Public Property address_postcode As String
            Public Property address_state_id As Integer
            Public Property address_suburb As String
            Public Property commission_packages As Double
            Public Property commission_products_profit As Double
            Public Property commission_products_revenue As Integer
            Public Property commission_services As Integer
            Public Property commission_vouchers As Double
            Public Property company_id As Integer
            Public Property display_name As String
            Public Property dome_operator_id As Integer
            Public Property email As String
            Public Property email_appointment_updates_enabled As Boolean
        End Class
    End Class

End Class
End Namespace
