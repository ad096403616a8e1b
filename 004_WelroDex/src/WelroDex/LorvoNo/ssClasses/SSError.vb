' Holds a success flag, an optional error, and paging values (page number and rows per page) as
' plain settable properties. The nested cError class carries an error code and message.
' NiceMessage joins that code and message into one display string. No property checks or changes
' its value.
Namespace WelroDex.LorvoNo.ssClasses
    Public Class SSError
        Public Sub New()
        End Sub

        Private _error As cError
        ''' <summary>
        ''' The error stays Nothing until it is assigned, and NiceMessage depends on it being set.
        ''' </summary>
        Public Property [error]() As cError
            Get
                Return _error
            End Get
            Set(ByVal value As cError)
                _error = value
            End Set
        End Property

        Private _success As Boolean
        Public Property success() As Boolean
            Get
                Return _success
            End Get
            Set(ByVal value As Boolean)
                _success = value
            End Set
        End Property

        ''' <summary>
        ''' Paging values are stored exactly as given, with no range checks, and default to zero.
        ''' </summary>
        Private _page_number As Integer
        Public Property page_number() As Integer
            Get
                Return _page_number
            End Get
            Set(ByVal value As Integer)
                _page_number = value
            End Set
        End Property

        Private _rows_per_page As Integer
        Public Property rows_per_page() As Integer
            Get
                Return _rows_per_page
            End Get
            Set(ByVal value As Integer)
                _rows_per_page = value
            End Set
        End Property

        ''' <summary>
        ''' Code "E1" with message "bad" gives "E1 (bad)". A Nothing code or message adds nothing to
        ''' the string, but a Nothing error throws NullReferenceException.
        ''' </summary>
        Public Function NiceMessage() As String
            Return [error].code & " (" & [error].message & ")"
        End Function

        ''' <summary>
        ''' Only a code and message pair, used through the error property.
        ''' </summary>
        Public Class cError
            Public Sub New()
            End Sub

            Private _code As String
            Public Property code() As String
                Get
                    Return _code
                End Get
                Set(ByVal value As String)
                    _code = value
                End Set
            End Property

            Private _message As String
            Public Property message() As String
                Get
                    Return _message
                End Get
                Set(ByVal value As String)
                    _message = value
                End Set
            End Property
        End Class
    End Class
End Namespace
