' A date entry control that keeps a text box and a date picker in step. Typed text is parsed with
' CDate when focus leaves or Value is set, and the picker's change handler writes the date back to
' the box in short form. Text that fails to parse blanks the box. Every handler does nothing while
' a capture is in progress.
Namespace WelroDex
<System.ComponentModel.DefaultEvent("ValueChanged"), System.ComponentModel.Designer(GetType(DesignSnapLines.SnapLineControlDesigner))> _
Public Class uctDate

    Public Event ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Holds the last text reported through ValueChanged, so blanking the box raises the event only
    ''' when it held something.
    ''' </summary>
    Protected msInitVal As String

    Private Sub dtp_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DatePicker.ValueChanged
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Exit Sub
        End If

        Me.DateText.Text = Format(DatePicker.Value, cDateFormat)
        msInitVal = Me.DateText.Text
        RaiseValueChangedEvent()
    End Sub

    Private Sub txt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateText.GotFocus
        If AppSettings.ControlHelpers.CaptureInProgress Then Exit Sub

        'Remember the intial value of the txt box when it receives the focus
        msInitVal = DateText.Text
    End Sub

    Private Sub txt_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateText.LostFocus
        If AppSettings.ControlHelpers.CaptureInProgress Then Exit Sub

        'Set the new date value when the text box loses focus
        SetDateValueFromTextValue()
    End Sub

    Private Sub SetDateValueFromTextValue()
        Try
            ' A successful parse moves the picker, whose handler rewrites the box and raises
            ' ValueChanged.
            DatePicker.Value = CDate(DateText.Text)
        Catch
            ' Any text CDate rejects, such as "abc", clears the box.
            DateText.Text = ""

            If DateText.Text <> msInitVal Then
                msInitVal = DateText.Text
                RaiseValueChangedEvent()
            End If
        End Try
    End Sub

    Private Sub uctDate_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If AppSettings.ControlHelpers.CaptureInProgress Then Exit Sub

        ' The text box takes the width left of the picker; both are 10 pixels shorter than the
        ' control.
        DateText.SetBounds(0, 0, Width - DatePicker.Width, Height - 10, BoundsSpecified.Size)
        DatePicker.SetBounds(Width - DatePicker.Width, 0, 0, Height - 10, BoundsSpecified.X Or BoundsSpecified.Height)
    End Sub

    ''' <summary>
    ''' The True flag makes any compiled use of Text an error, so callers use Value.
    ''' </summary>
    <System.Obsolete("Use Value property instead", True)> _
    Public Overrides Property Text() As String
        Get
            Return ""
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Overridable Property Value() As String
        Get
            Return DateText.Text
        End Get
        Set(ByVal Value As String)
            DateText.Text = Value
            SetDateValueFromTextValue()
        End Set
    End Property

    Protected Sub RaiseValueChangedEvent()
        RaiseEvent ValueChanged(Me, New System.EventArgs)
    End Sub

    Public Overridable Function TextControl() As Control
        Return DateText
    End Function

    ' Dates are shown in the current culture's short form, the form CDate reads back.
    Private Const cDateFormat As String = "d"
End Class
End Namespace
