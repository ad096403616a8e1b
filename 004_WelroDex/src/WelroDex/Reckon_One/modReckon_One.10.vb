' Holds employee tax settings as plain read-write properties, each passing values straight to and
' from its own private field with no validation, conversion or defaults.
Namespace WelroDex.Reckon_One
Partial Public Module modReckon_One
    Partial Public Class EmployeeTaxUpdateData

        ''' <summary>
        ''' Residency is a bare integer, so any value, including zero or a negative, is stored
        ''' unchanged.
        ''' </summary>
        Public Property Residency() As Integer
            Get
                Return _residency
            End Get
            Set(value As Integer)
                _residency = value
            End Set
        End Property

        ''' <summary>
        ''' TaxOffset stores free text in _taxNoteText, so a null or empty string passes through as
        ''' given.
        ''' </summary>
        Public Property TaxOffset() As String
            Get
                Return _taxNoteText
            End Get
            Set(value As String)
                _taxNoteText = value
            End Set
        End Property

        ''' <summary>
        ''' IsHelpOrTsl reads and writes _exemptFlag, so any code using that field sees the same
        ''' value.
        ''' </summary>
        Public Property IsHelpOrTsl() As Boolean
            Get
                Return _exemptFlag
            End Get
            Set(value As Boolean)
                _exemptFlag = value
            End Set
        End Property

        Public Property IsSfss() As Boolean
            Get
                Return _isSfss
            End Get
            Set(value As Boolean)
                _isSfss = value
            End Set
        End Property

        ''' <summary>
        ''' IsMedicareAdjustment is backed by _foreignFlag, so setting it changes what any reader of
        ''' that field sees.
        ''' </summary>
        Public Property IsMedicareAdjustment() As Boolean
            Get
                Return _foreignFlag
            End Get
            Set(value As Boolean)
                _foreignFlag = value
            End Set
        End Property

        ''' <summary>
        ''' NumberOfChildren is kept as a string, so no parsing or range check happens here and
        ''' non-numeric text is stored as is.
        ''' </summary>
        Public Property NumberOfChildren() As String
            Get
                Return _numberOfChildren
            End Get
            Set(value As String)
                _numberOfChildren = value
            End Set
        End Property

        Public Property IsStaturotyRate() As Boolean
            Get
                Return _isStaturotyRate
            End Get
            Set(value As Boolean)
                _isStaturotyRate = value
            End Set
        End Property
    End Class
End Module
End Namespace
