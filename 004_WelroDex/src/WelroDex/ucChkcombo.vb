' A user control with expand and collapse events that passes a sort setting to its checked list
' box, and also looks up message text and detects design time.
Namespace WelroDex
Partial Public Class ucChkcombo
    Inherits UserControl

    Public Event ExpandedOrCollapsed As ExpandedOrCollapsedEventHandler
    Public Event Expanded As ExpandedEventHandler
    Public Event Collapsed As CollapsedEventHandler

    Public Property LoadingData As Boolean
        Get
            Return _isFocused
        End Get
        Set(ByVal value As Boolean)
            _isFocused = value
        End Set
    End Property

    Public Property _SortedList As Boolean
        Get
            Return _autoSize
        End Get
        Set(ByVal value As Boolean)
            ' Storing the value and setting Sorted together keeps the field and the list box in
            ' step, and the getter returns the stored field.
            _autoSize = value
            _ChkListBox.Sorted = value
        End Set
    End Property

    ''' <summary>
    ''' The result is typed Object, so callers convert the message text themselves.
    ''' </summary>
    Friend Shared Function GetResourceString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Private Function GetIsInDesigner() As Boolean
        ' DesignMode can be false during construction or in nested controls, so the license
        ' manager's usage mode is checked as well.
        Return Me.DesignMode OrElse System.ComponentModel.LicenseManager.UsageMode = System.ComponentModel.LicenseUsageMode.Designtime
    End Function
End Class
End Namespace
