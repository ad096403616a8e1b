' Part of the roster form: it creates the hours roster on first use at run time, sets the
' instruction label text from a checkbox, and reads the roster start date from the combo box text.
Namespace WelroDex
Partial Public Class frmEmailRoster
    Inherits System.Windows.Forms.Form

    Protected WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Protected WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer

    Public Property mHours() As clHoursRoster
        Get
            ' In design mode no roster is created, so the getter can return Nothing there.
            If Not Me.DesignMode Then
                If mmHours Is Nothing Then
                    mmHours = New clHoursRoster
                End If
            End If
            Return mmHours
        End Get
        Set(ByVal Value As clHoursRoster)
            mmHours = Value
        End Set
    End Property

    Public Sub SetLabel()
        lblInstruct.Text = "Select the staff that wil not be working."
        If chkSendNoShiftToOtherStaff.Checked Then
            lblInstruct.Text = "Select the staff that are working."
        End If
    End Sub

    Protected Overridable Function GetRosterStartDate() As Date
        ' CDate parses the combo text with the current culture and throws InvalidCastException for
        ' text that is not a date.
        Return CDate(cboRoster.Text)
    End Function

End Class
End Namespace
