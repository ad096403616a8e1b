Namespace WelroDex.MYOB

''' <summary>
''' One page of receive-money transactions. NextPageLink and Count have no type, so they hold
''' whatever value is assigned to them.
''' </summary>
Public Class _ReceiveMoneyTxnList
    Public Items As List(Of Item)
    Public NextPageLink
    Public Count

    Public Class Item
        ''' <summary>
        ''' The default UID is parsed from string table entry 184542. New Guid throws if that text
        ''' is not in a GUID format, so creating any Item depends on that entry.
        ''' </summary>
        Public UID As Guid = New Guid(Global.StringTable.StringTable.GetMessageText(184542))
        Public DepositTo
        ''' <summary>
        ''' This is typed as Object so it can hold either a Date or text that has already been
        ''' formatted.
        ''' </summary>
        Private Date_backingvar = Nothing

        ''' <summary>
        ''' A Date comes back in the sortable "s" pattern yyyy-MM-ddTHH:mm:ss, with no time zone.
        ''' Any other value, including Nothing or a string, is returned unchanged.
        ''' </summary>
        Public Property [Date]()
            Get
                If TypeOf (Date_backingvar) Is Date Then
                    Return Format(Date_backingvar, "s")
                Else
                    If TypeOf (Date_backingvar) Is Date Then
                        Return Format(CDate(Date_backingvar), "s")
                    Else
                        Return Date_backingvar
                    End If
                End If
            End Get
            Set(ByVal value)

                ' Use the setter value
                Date_backingvar = value


            End Set
        End Property

        Public Account As _Key_Name_DisplayID
        ''' <summary>
        ''' Contact and Category start as objects built from the same GUID text. Account stays
        ''' Nothing until it is assigned.
        ''' </summary>
        Public Contact As _Key_Name_Type = New _Key_Name_Type(New Guid(Global.StringTable.StringTable.GetMessageText(184542)))
        Public ReceiptNumber

        ''' <summary>
        ''' A Single holds about 7 significant digits. For example, 123456.78 is stored as
        ''' 123456.78125.
        ''' </summary>
        Public AmountReceived As Single = 0
        Public IsTaxInclusive As Boolean = False
        Public TotalTax As Single = 0
        Public PaymentMethod
        Public Memo
        Public Category As _Key_Name_DisplayID = New _Key_Name_DisplayID(New Guid(Global.StringTable.StringTable.GetMessageText(184542)))
        ''' <summary>
        ''' Lines starts as an empty list rather than Nothing, so callers can Add to it straight
        ''' away.
        ''' </summary>
        Public Lines As List(Of _ReceiveMoneyTxnLine) = New List(Of _ReceiveMoneyTxnLine)
        Public URI
        ''' <summary>
        ''' New records start at 0. Keep the value read from the service when sending a record back.
        ''' </summary>
        Public RowVersion As Int64 = 0
    End Class
End Class
Public Class _ReceiveMoneyTxnLine
    Public RowID As Integer = 0
    Public Account As _Key_Name_DisplayID
    Public Job As _Key_Name_Number = New _Key_Name_Number(New Guid(Global.StringTable.StringTable.GetMessageText(184542)))
    Public TaxCode As _Key_Code
    Public Memo
    Public Amount As Single = 0
    Public RowVersion As Int64 = 0

End Class


''' <summary>
''' One page of ledger accounts, paged in the same way as the transaction list.
''' </summary>
Public Class _AccountList
    Public Items As List(Of Item)
    Public NextPageLink
    Public Count

    Public Class Item
        Public UID As Guid = New Guid(Global.StringTable.StringTable.GetMessageText(184542))   'The unique identifier used by myob Essentials and MoneyManager 
        Public Name       'The name of the account 
        Public DisplayID          'This field can be used as the displayid for any purpose 
        Public Classification           'The classification of Asset, Liability, Income, Equity, Expense or not classified ( Header only

        Public Type   ' A = Asset L = liability I = income E = Cost of sales X = Expenses O Equity
        Public Number    ' eight digit long field that is blank or a general ledger number
        Public Description       'Use this field for anything you wish
        Public ParentAccount As _Key_Name_DisplayID       'The account that this account rolls up to
        Public IsActive As Boolean = True          'Is the account active Yes or No
        Public TaxCode As _Key_Code    'Each account can have a different Tax Code entered against it.
        Public Level
        Public OpeningBalance As Single = 0.0       'The opening balance for this period
        Public CurrentBalance As Single = 0.0   'The balance as of now

        ''' <summary>
        ''' BankingDetails has no initializer and stays Nothing until it is assigned.
        ''' </summary>
        Public BankingDetails As _AccountBankingDetails

        Public IsHeader As Boolean = False   'Indicates if this account is a holding header account
        Public URI
        Public RowVersion As Int64 = 0

    End Class
End Class

Public Class _AccountBankingDetails
    Public BSBNumber
    Public BankAccountNumber
    Public BankAccountName
    Public CompanyTradingName
    Public BankCode
    Public CreateBankFiles As Boolean = False
    Public DirectEntryUserId
    ''' <summary>
    ''' This is the only banking option that defaults to True.
    ''' </summary>
    Public IncludeSelfBalancingTransaction As Boolean = True
    Public StatementParticulars
    Public StatementCode
    Public StatementReference

End Class

Public Class _SuperFundList
    Public Items As List(Of Item)
    Public NextPageLink
    Public Count

    ''' <summary>
    ''' Unlike the other Items, these fields have no initializers, so each one starts at its type's
    ''' default.
    ''' </summary>
    Public Class Item
        Public UID As Guid    'The unique identifier used by myob Essentials and MoneyManager 
        Public Name
        Public URI
        Public RowVersion As Int64
    End Class
End Class

Public Class _TaxCodeList
    Public Items As List(Of Item)
    Public NextPageLink
    Public Count

    Public Class Item
        Public UID As Guid = New Guid(Global.StringTable.StringTable.GetMessageText(184542))
        '--------------------------------------------------------------------
        ' The unique identifier used by myob Essentials and MoneyManager 
        '--------------------------------------------------------------------
        Public Code  ' Must be unique
        Public Description      ' Not Used
        Public Type             ' Not Used
        Public Rate As Single = 0    ' The percentage used to calculate the tax ( 10 percent would be entered as 10 )
        ''' <summary>
        ''' The sign is kept in this flag and not in Rate.
        ''' </summary>
        Public IsRateNegative As Boolean = False    ' Is the rate positive or negative
        Public TaxCollectedAccount As _Key_Name_DisplayID     ' TaxCode definitions that use  TaxCollectedAccount and TaxPaidAccount
        Public TaxPaidAccount As _Key_Name_DisplayID
        Public WithholdingCreditAccount As _Key_Name_DisplayID     'TaxCode definitions that use WithholdingCreditAccount and WithholdingPayableAccount
        Public WithholdingPayableAccount As _Key_Name_DisplayID
        Public ImportDutyPayableAccount As _Key_Name_DisplayID    ' TaxCode definitions that use  ImportDutyPayableAccount and  LinkedSupplier
        Public LinkedSupplier As _Key_Name
        Public LuxuryCarTaxThreshold As Single = 0.0     ' When the LCT reaches a certain point it attracts that instead of GST
        Public URI
        Public RowVersion As Int64 = 0

    End Class
End Class


Public Class _ServiceInvoiceList
    Public Items As List(Of Item)
    Public NextPageLink
    Public Count

    Public Class Item
        Public UID As Guid = New Guid(Global.StringTable.StringTable.GetMessageText(184542))
        Public Number              ' this field is not settable but can be used for searching

        Public PromisedDate   ' you cannot filter on this field
        ''' <summary>
        ''' Date works the same way as on receive-money items.
        ''' </summary>
        Private Date_backingvar = Nothing

        Public Property [Date]()
            Get
                If TypeOf (Date_backingvar) Is Date Then
                    Return Format(Date_backingvar, "s")
                Else
                    If TypeOf (Date_backingvar) Is Date Then
                        Return Format(CDate(Date_backingvar), "s")
                    Else
                        Return Date_backingvar
                    End If
                End If
            End Get
            Set(ByVal value)

                ' Use the setter value
                Date_backingvar = value


            End Set
        End Property

        Public CustomerPurchaseOrderNumber
        Public Customer As _Key_Name
        ''' <summary>
        ''' The default status is message text 26142.
        ''' </summary>
        Public Status = Global.StringTable.StringTable.GetMessageText(26142)            ' OPEN = NOT PAID,  CLOSED = PAID, OVERDUE = OVERDUE  ,DRAFT = you cannot read any draft orders at all
        ''' <summary>
        ''' Lines has no initializer, so it is Nothing until a list is assigned. Adding to it before
        ''' then fails.
        ''' </summary>
        Public Lines As List(Of _ServiceLine)   ' this field is MANDITORY
        Public ShipToAddress
        Public Terms As _ServiceInvoiceTerms
        Public IsTaxInclusive As Boolean = False
        Public SubTotal As Single = 0
        Public Freight As Single = 0
        Public FreightTaxCode As _Key_Code        ' you must submit a freight cost that matches the tax code else code will not save correctly
        Public TotalTax As Single = 0                    ' this field is not used in calculation 
        ''' <summary>
        ''' This field is untyped, so it starts as a boxed Integer 0 rather than a Single.
        ''' </summary>
        Public TotalAmount = 0   ' this field is not used in calculation
        Public TotalAmountForeign = 0
        Public ForeignCurrency As _ForeignCurrency
        Public Category As _Key_Name_DisplayID
        Public SalesPerson As _Key_Name
        Public Comment    ' A memo field MANDITORY ON CREATION
        Public ShippingMethod
        Public JournalMemo
        Public ReferralSource  ' A Comments field
        Public InvoiceDeliveryStatus
        Public URI
        Public RowVersion As Int64 = 0
    End Class
End Class
Public Class _ServiceLine
    Public RowID As Integer = 0
    Public Type
    Public Description
    ''' <summary>
    ''' This field is untyped and starts as an Integer 0 until a value is assigned.
    ''' </summary>
    Public Total = 0                   ' ( total of the row doesn't include the tax
    ' Example one item qty 3 price 100 no tax        3 times 100 = 300 this is the total 
    '         one item qty 3 price 100 tax 10 %  3 times 100 = 300 plus 30 = 330 this is the total

    Public TotalForeign = 0
    Public Account As _Key_Name_DisplayID
    Public Job As _Key_Name_Number
    Public TaxCode As _Key_Code
    Public RowVersion As Int64 = 0  'Used for optimistic concurrency (it is not an acutal date time object)

End Class

End Namespace
