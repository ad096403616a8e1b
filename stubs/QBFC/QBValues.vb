' Stand-in for the QuickBooks SDK's (QBFC) value fields: each holds one value, set by the program on a
' request or read from a response. Only the members the program calls.
Namespace Interop.QBFC10

    ''' <summary>Base of the SDK's objects (the program's own interface declarations inherit it).</summary>
    Public Interface IQBBase
    End Interface

    Public Class IQBStringType
        Private _value As String
        Public Function GetValue() As String
            Return _value
        End Function
        Public Sub SetValue(ByVal value As String)
            _value = value
        End Sub
    End Class

    Public Class IQBIDType
        Inherits IQBStringType
    End Class

    Public Class IQBDateType
        Private _value As Date
        Public Function GetValue() As Date
            Return _value
        End Function
        Public Sub SetValue(ByVal value As Date)
            _value = value
        End Sub
    End Class

    Public Class IQBBoolType
        Private _value As Boolean
        Public Function GetValue() As Boolean
            Return _value
        End Function
        Public Sub SetValue(ByVal value As Boolean)
            _value = value
        End Sub
    End Class

    Public Class IQBPriceType
        Private _value As Double
        Public Function GetValue() As Double
            Return _value
        End Function
        Public Sub SetValue(ByVal value As Double)
            _value = value
        End Sub
    End Class

    ''' <summary>A length of time in hours, minutes and seconds, with a sign.</summary>
    Public Class IQBTimeIntervalType
        Private _hours, _minutes, _seconds As Short
        Private _negative As Boolean
        Public Sub GetValue(ByRef hours As Short, ByRef minutes As Short, ByRef seconds As Short, ByRef isNegative As Boolean)
            hours = _hours : minutes = _minutes : seconds = _seconds : isNegative = _negative
        End Sub
        Public Sub SetValue(ByVal hours As Short, ByVal minutes As Short, ByVal seconds As Short, ByVal isNegative As Boolean)
            _hours = hours : _minutes = minutes : _seconds = seconds : _negative = isNegative
        End Sub
    End Class

    ''' <summary>An enumerated field whose enum the program declares itself (pay period, wage type): held as its number.</summary>
    Public Class IQBENType
        Private _value As Integer
        Public Function GetValue() As Integer
            Return _value
        End Function
        Public Sub SetValue(ByVal value As Integer)
            _value = value
        End Sub
    End Class

    Public Class IQBENResponseTypeType
        Private _value As ENResponseType
        Public Function GetValue() As ENResponseType
            Return _value
        End Function
        Public Sub SetValue(ByVal value As ENResponseType)
            _value = value
        End Sub
    End Class

    ''' <summary>A reference to a list entry (employee, customer, class, wage item) by ID or full name.</summary>
    Public Class IQBBaseRef
        Public ReadOnly Property ListID As New IQBIDType
        Public ReadOnly Property FullName As New IQBStringType
    End Class
End Namespace
