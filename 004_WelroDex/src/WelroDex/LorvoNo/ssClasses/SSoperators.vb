' Holds a response as plain property holders with no logic: a success flag, paging values and a
' list of operators, each of which carries an optional nested level. Property names are kept in
' lowercase with underscores, so any name-matching serializer must see the same spelling.
Imports System.Web.Script.Serialization
Imports System.Math

Namespace WelroDex.LorvoNo.ssClasses


    Public Class SSoperators
        Public Property success As Boolean
        Public Property page_number As Integer
        Public Property rows_per_page As Integer
        ''' <summary>
        ''' Has no initializer, so it stays Nothing until something assigns it.
        ''' </summary>
        Public Property operators As List(Of [Operator])

        Public Class Level
            Property level_id As Integer
            Property name As String
        End Class

        ''' <summary>
        ''' Flat record with the person, address, commission and KPI values of one operator.
        ''' </summary>
        Public Class [Operator]
            Property address_line1 As String
            Property address_postcode As String
            Property address_state_id As Integer
            Property address_suburb As String
            Property commission_packages As Double
            Property commission_products_profit As Double
            Property commission_products_revenue As Integer
            Property commission_services As Integer
            Property commission_vouchers As Double
            Property company_id As Integer
            Property display_name As String
            Property dome_operator_id As Integer
            Property email As String
            Property email_appointment_updates_enabled As Boolean
            Property firstname As String
            Property gender As String
            Property kpi_avgclientspendperday As Double
            Property kpi_clientsperday As Integer
            Property kpi_rebookrate As Double
            Property kpi_retailsales As Double
            Property kpi_wagesvssales As Double
            Property lastname As String
            ''' <summary>
            ''' Held beside the nested level object, and nothing here keeps the two ids in
            ''' agreement.
            ''' </summary>
            Property level_id As Integer
            Property mobile As String
            Property operator_id As Integer
            Property order_num As Integer
            Property phone As String
            ''' <summary>
            ''' Stored as Integer, so a value such as 0123 is kept as 123.
            ''' </summary>
            Property pin As Integer
            Property role_id As Integer
            Property show_on_appointment_page As Boolean
            Property sms_appointment_updates_enabled As Boolean
            Property welcome_page As String
            Property level As SSoperators.Level
        End Class
    End Class

End Namespace
