' Shared helpers that take loosely typed Object arguments, cast them to a concrete Windows Forms,
' grid, VB runtime or publishing-module type, and forward to a single call. Each body is one
' statement, so a wrong argument type surfaces as an InvalidCastException at the DirectCast rather
' than at the caller. With Option Strict Off, callers can pass late-bound values without
' converting them first.
Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions

Namespace WelroDex
Partial Public Class frmNewLookSettingsRoster
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' b must already be a Char array, because DirectCast does not convert a String. The resulting
    ''' String array is returned as Object.
    ''' </summary>
    Friend Shared Function SplitText(a As Object, b As Object) As Object
        Return DirectCast(a, String).Split(DirectCast(b, Char()))
    End Function

    Friend Shared Sub SetPickerDate(a As Object, b As DateTime)
        DirectCast(a, DateTimePicker).Value = b
    End Sub

    Friend Shared Function GetCurrentTime() As DateTime
        Return Now
    End Function

    ''' <summary>
    ''' The result runs from 1 to 7, counted from b. For example, with Monday as the first day, a
    ''' Monday gives 1 and a Sunday gives 7.
    ''' </summary>
    Friend Shared Function GetWeekdayNumber(a As DateTime, b As FirstDayOfWeek) As Integer
        Return Weekday(a, b)
    End Function

    ''' <summary>
    ''' Returns -1 when b is not in the collection.
    ''' </summary>
    Friend Shared Function FindItemIndex(a As Object, b As Object) As Integer
        Return DirectCast(a, ComboBox.ObjectCollection).IndexOf(b)
    End Function

    Friend Shared Function ReadUsingPublishedFlag(a As Object) As Boolean
        Return modRosterPublishing.getUsingPublishedRosterSnapshot(CStr(a))
    End Function

    Friend Shared Function IsDebuggerAttached() As Boolean
        Return Debugger.IsAttached
    End Function

    Friend Shared Function GetGroupAt(a As Object, PeriodStartDate As DateTime) As Object
        Return DirectCast(a, clGroups).At(PeriodStartDate)
    End Function

    Friend Shared Sub SelectComboItem(a As Object, b As Object)
        DirectCast(a, ComboBox).SelectedItem = b
    End Sub

    ''' <summary>
    ''' b is a regular expression pattern, not literal text, so characters such as "." or "(" must
    ''' be escaped. Replacement c may use $1-style group references.
    ''' </summary>
    Friend Shared Function ReplaceByPattern(a As Object, b As Object, c As Object) As Object
        Return Regex.Replace(CStr(a), CStr(b), CStr(c))
    End Function

    Friend Shared Sub CloseForm(a As Object)
        DirectCast(a, Form).Close()
    End Sub

    Friend Shared Function GetPickerDate(a As Object) As DateTime
        Return DirectCast(a, DateTimePicker).Value
    End Function

    Friend Shared Function FormatValue(a As Object, b As Object) As Object
        Return Format(a, CStr(b))
    End Function

    ''' <summary>
    ''' CDate parses using the current culture, so "03/04" can mean different dates on different
    ''' machines. Unparsable text throws.
    ''' </summary>
    Friend Shared Function ParseDate(a As Object) As DateTime
        Return CDate(CStr(a))
    End Function

    Friend Shared Function DateToText(a As DateTime) As Object
        Return CStr(a)
    End Function

    ''' <summary>
    ''' Returns a negative value, zero, or a positive value as a is earlier than, equal to, or later
    ''' than b.
    ''' </summary>
    Friend Shared Function CompareDates(a As DateTime, b As DateTime) As Integer
        Return DateTime.Compare(a, b)
    End Function

    ''' <summary>
    ''' Returns False when the control cannot take focus, for example while it is hidden or
    ''' disabled.
    ''' </summary>
    Friend Shared Function FocusControl(a As Object) As Boolean
        Return DirectCast(a, Control).Focus()
    End Function

    ''' <summary>
    ''' a is a position from 1 to 7 relative to c, not a fixed day.
    ''' </summary>
    Friend Shared Function GetWeekdayName(a As Integer, b As Boolean, c As FirstDayOfWeek) As Object
        Return WeekdayName(a, b, c)
    End Function

    Friend Shared Function GetNumericValue(a As Object) As Decimal
        Return DirectCast(a, NumericUpDown).Value
    End Function

    ''' <summary>
    ''' Single keeps about seven significant digits, so a large or precise Decimal loses accuracy.
    ''' </summary>
    Friend Shared Function ToSingleValue(a As Decimal) As Single
        Return CSng(a)
    End Function

    ''' <summary>
    ''' CInt rounds halves to even, so 2.5 gives 2 and 3.5 gives 4. Values outside the Integer range
    ''' overflow.
    ''' </summary>
    Friend Shared Function ToIntValue(a As Decimal) As Integer
        Return CInt(a)
    End Function

    Friend Shared Function SetRepublishOptionalFlag(a As Object, RepublishOptional As Boolean) As Boolean
        Return modRosterPublishing.setRepublishOptional(CStr(a), RepublishOptional)
    End Function

    Friend Shared Function SetUsingPublishedSnapshot(a As Object, UsingPublishedRosterSnapshot As Boolean) As Boolean
        Return modRosterPublishing.setUsingPublishedRosterSnapshot(CStr(a), UsingPublishedRosterSnapshot)
    End Function

    Friend Shared Function HashString(a As Object) As UInteger
        Return HashUtilities.ComputeStringHash(CStr(a))
    End Function

    Friend Shared Function FindColumnIndex(a As Object, b As Object) As Integer
        Return DirectCast(a, C1.Win.C1FlexGrid.ColumnCollection).IndexOf(CStr(b))
    End Function

    ''' <summary>
    ''' An index outside the collection throws.
    ''' </summary>
    Friend Shared Function GetListViewItem(a As Object, b As Integer) As Object
        Return DirectCast(a, ListView.ListViewItemCollection)(b)
    End Function

End Class
End Namespace
