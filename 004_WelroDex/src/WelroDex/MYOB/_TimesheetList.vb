' Models a paged list of timesheets, each Item naming an employee, start and end dates, and Lines
' of hour entries. The date properties keep assigned values in untyped fields and, on read, turn a
' stored Date into API_Date_Format text.
Namespace WelroDex.MYOB
Public Class _TimesheetList

    Public Class Item
        Public Employee As _Key_Name
        Private StartDateValue
        Private EndDateValue
        Public Lines As List(Of _TimesheetLine)
        Public URI

        ''' <summary>
        ''' A stored Date is returned as API_Date_Format text. Any other stored value, such as text or
        ''' Nothing, is returned unchanged.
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

        Public Property EndDate
            Get
                ' A Date? that has a value is boxed as a plain Date when it is stored, so that
                ' value is formatted here as well.
                If TypeOf (EndDateValue) Is Date OrElse TypeOf (EndDateValue) Is Date? Then
                    Return Format(EndDateValue, API_Date_Format)
                End If

                Return EndDateValue
            End Get
            Set(ByVal value)
                EndDateValue = value
            End Set
        End Property

    End Class

    Public Items As List(Of Item)
    Public NextPageLink
    Public Count

End Class
End Namespace
