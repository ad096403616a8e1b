' Resizes the clocked-in and clocked-out list fonts from a local time option and sets a flag on
' both lists.
Option Explicit On
Option Strict On

Namespace WelroDex
Partial Public Class frmNewLookClockListForRoster
    Inherits System.Windows.Forms.Form


    Public WithEvents tmrTime As System.Windows.Forms.Timer


    Public Sub InitForm()


        ' Only the size comes from the option, and a bold font stays bold.
        If Me.nlvClockedIn.Font.Bold = False Then
            Me.nlvClockedIn.Font = New Font(Me.nlvClockedIn.Font.Name, _comodFiles.LocOpts.Time.NLListViewInOutFontSize)
        Else
            Me.nlvClockedIn.Font = New Font(Me.nlvClockedIn.Font.Name, _comodFiles.LocOpts.Time.NLListViewInOutFontSize, FontStyle.Bold)
        End If
        ' Both lists share one Font object, so they always match.
        Me.nlvClockedOut.Font = Me.nlvClockedIn.Font
        Me.nlvClockedIn.UseLast2CharsOfSubItemAsImageIndex = True
        Me.nlvClockedOut.UseLast2CharsOfSubItemAsImageIndex = True

    End Sub

End Class
End Namespace
