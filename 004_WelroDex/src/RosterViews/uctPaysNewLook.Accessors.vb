' Shared helpers that take untyped targets, cast each one to a button list panel, a combo, a form
' or this control, and call one method on it. A target of another type throws
' InvalidCastException. GetControlLeftOffset is the only helper that looks across the pays panel's
' children, to find where the divider lines begin.
Imports WelroDex

Namespace RosterViews
Partial Friend Class uctPaysNewLook
    Inherits uctPays

    Friend Shared Sub ApplyPawsText(ByVal target As Object, ByVal value As String)
        DirectCast(target, ClientControls.ButtonListPanel).SetSearchText(value)
    End Sub

    Friend Shared Sub SetScrollPosition(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ClientControls.ButtonListPanel).SetButtonWidthValue(value)
    End Sub

    Friend Shared Sub SetScrollScale(ByVal target As Object, ByVal value As Single)
        DirectCast(target, ClientControls.ButtonListPanel).SetFontSize(value)
    End Sub

    Friend Shared Sub SetScrollStep(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ClientControls.ButtonListPanel).SetButtonWidth(value)
    End Sub

    Friend Shared Sub AddComboItem(ByVal combo As Object, ByVal text As String, ByVal isChecked As Boolean)
        DirectCast(combo, NewCombo).AddItem(text, isChecked)
    End Sub

    ''' <summary>
    ''' The index goes to InsertItem unchanged, so the combo decides which range it accepts.
    ''' </summary>
    Friend Shared Sub InsertComboItem(ByVal combo As Object, ByVal index As Integer, ByVal text As String, ByVal isChecked As Boolean)
        DirectCast(combo, NewCombo).InsertItem(index, text, isChecked)
    End Sub

    Friend Shared Function IsSystemCheckPassed() As Boolean
        Return Global.App.RosterHelpers.HasAccessibleDepartment()
    End Function

    Friend Shared Sub SaveFormLocation(ByVal form As Object)
        _comodSerialise.WriteLocOpts(DirectCast(form, Form))
    End Sub

    ''' <summary>
    ''' Where the divider lines start: the left edge of the leftmost visible roster strip in the
    ''' pays panel, or 0 when none shows.
    ''' </summary>
    Friend Shared Function GetControlLeftOffset(ByVal target As Object) As Integer
        Dim pays As Panel = DirectCast(target, uctPaysNewLook).pnlPays
        ' -1 marks that no visible strip has been seen yet.
        Dim leftmost As Integer = -1
        If pays IsNot Nothing Then
            For Each child As Control In pays.Controls
                If child.Visible AndAlso TypeOf child Is RosterStrip Then
                    ' For example, visible strips at Left 120 and 80 and a hidden one at 40 give
                    ' 80.
                    If leftmost = -1 OrElse child.Left < leftmost Then leftmost = child.Left
                End If
            Next
        End If
        Return If(leftmost = -1, 0, leftmost)
    End Function

End Class
End Namespace
