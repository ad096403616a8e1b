' Dialog that adds a public holiday to the list held by the parent frmPubHols form, starting from
' a date the caller supplies. On OK it rejects a date already in the parent's list, asks for
' confirmation of past dates and checks that the "between" times are in order. It then picks a
' holiday type and passes the date, type and both picker times to the parent's ExtCreatePubHol.
' The parent reference set by Initialise must be in place before OK is pressed.
Namespace WelroDex
Public Class frmPubHolsAdd
    Inherits System.Windows.Forms.Form

    Dim pfrmParent As frmPubHols

    ''' <summary>
    ''' Leaves pfrmParent unset, so Initialise must be called before btnOK_Click runs.
    ''' </summary>
    Protected Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    Public Sub New(ByVal ParentForm As frmPubHols, ByVal InitialDate As Date)
        MyBase.New()

        InitializeComponent()

        Initialise(ParentForm, InitialDate)
    End Sub

    Protected Sub Initialise(ByVal ParentForm As frmPubHols, ByVal InitialDate As Date)
        pfrmParent = ParentForm
        dtpPubHol.Value = InitialDate
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim eType As frmPubHols.HolidayType
        Dim i As Integer

        ' Any entry whose date matches blocks the add, whether it is a full-day or part-day
        ' holiday.
        For i = 0 To (pfrmParent.lvwPubHols.Items.Count - 1)
            With pfrmParent.lvwPubHols.Items(i)
                If CType(.Tag, clPubHols.Entry).DateValue = dtpPubHol.Value.Date Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The listing for this date is already a whole day holiday.", MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If
            End With

        Next i

        If dtpPubHol.Value.Date < Now.Date Then
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "This holiday has a time period in the past - are you sure you want to enter it?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
                Exit Sub
            End If
        End If

        ' check that "from" time is before "to" time
        If radBetween.Checked Then
            ' Only hour and minute are compared, placed on a fixed day, so picker dates and
            ' seconds are ignored. Equal times are rejected too: from 14:00 to 14:00 fails.
            If New Date(2000, 1, 1, dtpTimeTo.Value.Hour, dtpTimeTo.Value.Minute, 0) <= New Date(2000, 1, 1, dtpTimeFrom.Value.Hour, dtpTimeFrom.Value.Minute, 0) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Invalid times between which to set the part-day holiday. Please check that your ""from"" time is before your ""to"" time.", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
        End If

        ' Stays FULL_DAY if the part-day check fails or no radio button is checked.
        eType = frmPubHols.HolidayType.FULL_DAY

        If chkPartDay(False) Then
            If radAfter.Checked Then
                eType = frmPubHols.HolidayType.PART_DAY_AFTER_TIME
            Else
                If radBefore.Checked Then
                    eType = frmPubHols.HolidayType.PART_DAY_BEFORE_TIME
                Else
                    If radBetween.Checked Then
                        eType = frmPubHols.HolidayType.PART_DAY_BETWEEN_TIMES
                    End If
                End If
            End If
        End If

        ' Both times are passed even for a full-day holiday.
        pfrmParent.ExtCreatePubHol(dtpPubHol.Value.Date, eType, dtpTimeFrom.Value, dtpTimeTo.Value)

        Me.Close()
    End Sub

    Private Sub frmPubHolsAdd_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Exit Sub
        End If
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    ''' <summary>
    ''' The end-time picker and its label are shown only in "between" mode.
    ''' </summary>
    Private Sub radBetween_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles radBetween.CheckedChanged
        lblAnd.Visible = radBetween.Checked
        dtpTimeTo.Visible = radBetween.Checked
    End Sub
End Class
End Namespace
