' Plain data holders for a paged list of journal transactions: the outer class carries one page of
' Items along with NextPageLink and Count, and each Item holds its Lines as
' _JournalTransactionLine objects. Each date member is a property over an Object field. Its getter
' turns a stored Date into text using Format and API_Date_Format. Any other stored value, such as
' text or Nothing, comes back unchanged.
Imports My.Resources

Namespace WelroDex.MYOB

    Public Class _JournalTransactionList
        Public Items As List(Of Item)
        Public NextPageLink As Object
        Public Count As Object

        Public Class Item
            Public UID As Guid
            Public DisplayID As Object

            ''' <summary>
            ''' Reading this back after assigning a Date gives a String, not a Date, so code that
            ''' compares or adds to the value must parse it first.
            ''' </summary>
            Public Property DateOccurred As Object
                Get
                    Return If(TypeOf _DateOccurred Is Date, Format(_DateOccurred, API_Date_Format), _DateOccurred)
                End Get
                Set(value As Object)
                    _DateOccurred = value
                End Set
            End Property
            Private _DateOccurred As Object


            Public JournalType As Object
            Public Property DatePosted As Object
                Get
                    Return If(TypeOf _DatePosted Is Date, Format(_DatePosted, API_Date_Format), _DatePosted)
                End Get
                Set(value As Object)
                    _DatePosted = value
                End Set
            End Property
            Private _DatePosted As Object


            Public Description As Object
            Public Lines As List(Of _JournalTransactionLine)
            Public URI As Object
            Public RowVersion As Long
        End Class

    End Class

    Public Class _JournalTransactionLine
        Public Account As _Key_Name_DisplayID
        Public Amount As Single = 0
        Public IsCredit As Boolean = False
        Public Job As _Key_Name_Number
        Public Property ReconciledDate As Object
            Get
                Return If(TypeOf _ReconciledDate Is Date, Format(_ReconciledDate, API_Date_Format), _ReconciledDate)
            End Get
            Set(value As Object)
                _ReconciledDate = value
            End Set
        End Property
        Private _ReconciledDate As Object


        Public LineDescription As Object
    End Class

End Namespace
