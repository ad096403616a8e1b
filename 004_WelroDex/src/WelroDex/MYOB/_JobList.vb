' Models a paged list of jobs, with Items holding one Item per job and NextPageLink and Count kept
' alongside. Each Item keeps its start and finish dates in untyped backing fields. It reads them
' back through properties that turn a stored Date into API_Date_Format text and pass anything else
' through, so callers may assign either a Date or text that is already formatted.
Namespace WelroDex.MYOB
Public Class _JobList

    Public Class Item
        Public UID As Guid = New Guid("00000000-0000-0000-0000-000000000000")
        Public Number
        Public IsHeader As Boolean = False
        Public Name
        Public Description
        Public ParentJob As _Key_Name_Number
        Public LinkedCustomer As _Key_Name
        Public PercentComplete As Double = 0
        ''' <summary>
        ''' These backing fields are declared without a type, so they keep whatever the setters
        ''' receive, whether a Date, text or Nothing.
        ''' </summary>
        Private StartDateValue
        Private FinishDateValue
        Public Contact
        Public Manager
        Public IsActive As Boolean = False
        Public TrackReimbursables As Boolean = False
        Public URI
        Public RowVersion As Long = 0

        ''' <summary>
        ''' A stored Date is returned as API_Date_Format text. Any other value, including Nothing, is
        ''' returned as stored.
        ''' </summary>
        Public Property StartDate
            Get
                If TypeOf (StartDateValue) Is Date Then
                    Return Format(StartDateValue, API_Date_Format)
                End If

                Return StartDateValue
            End Get
            Set(ByVal value)
                StartDateValue = value
            End Set
        End Property

        ''' <summary>
        ''' FinishDate works like StartDate. A stored Date comes back as API_Date_Format text, and
        ''' anything else comes back unchanged.
        ''' </summary>
        Public Property FinishDate
            Get
                If TypeOf (FinishDateValue) Is Date Then
                    Return Format(FinishDateValue, API_Date_Format)
                End If

                Return FinishDateValue
            End Get
            Set(ByVal value)
                FinishDateValue = value
            End Set
        End Property

    End Class

    Public Items As List(Of Item)
    Public NextPageLink
    Public Count

End Class
End Namespace
