' A dialog that adds or edits one pay-level adjustment entry, made of a target pay level name and
' a month count, in the Entries list of the qualification at QualificationIndex. Each public
' constructor runs the matching Initialise overload, and both overloads fill the combo with pay
' level names. On OK the dialog rejects a blank name or a month already used by another entry. It
' then updates or appends the entry, sorts the list by month and copies the chosen values into the
' public ret fields.
Namespace WelroDex
Public Class frmPayLevelAutoAdjustCreate
    Public QualificationIndex As Integer
    Public retSetTo As String
    Public retMonthToChange As Integer

    Private EditMode As Boolean
    ''' <summary>
    ''' Position of the entry being edited, read only when EditMode is True.
    ''' </summary>
    Private EditIndex As Integer

    ''' <summary>
    ''' The qualifications collection that OK writes entries into, indexed by QualificationIndex.
    ''' </summary>
    Private QualificationRef As clQualifications

    Protected Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Protected Sub Initialise(ByVal QualificationIndex As Integer, ByRef Qualification As clQualifications)
        EditMode = False
        QualificationRef = Qualification

        AssignPayLevels()

        Me.QualificationIndex = QualificationIndex
    End Sub

    Public Sub New(ByVal QualificationIndex As Integer, ByRef Qualification As clQualifications)
        InitializeComponent()

        Initialise(QualificationIndex, Qualification)
    End Sub

    Public Sub New(ByVal QualificationIndex As Integer, ByRef Qualification As clQualifications, ByVal SetTo As String, ByVal MonthToChange As Integer, ByVal EditIndex As Integer)
        InitializeComponent()

        Initialise(QualificationIndex, Qualification, SetTo, MonthToChange, EditIndex)
    End Sub

    ''' <summary>
    ''' The pay level names are loaded first so that SelectedItem can match SetTo against the
    ''' combo's items.
    ''' </summary>
    Protected Sub Initialise(ByVal QualificationIndex As Integer, ByRef Qualification As clQualifications, ByVal SetTo As String, ByVal MonthToChange As Integer, ByVal EditIndex As Integer)
        AssignPayLevels()

        Me.QualificationIndex = QualificationIndex
        cbSetTo.SelectedItem = SetTo
        ' Value must lie within the up-down control's Minimum and Maximum, or the assignment
        ' throws.
        updMonthsTillChange.Value = MonthToChange
        Me.EditIndex = EditIndex
        EditMode = True
        QualificationRef = Qualification
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim QualificationEntry As clQualifications.clQualification.clQualificationEntry
        Dim LastIndex As Integer
        Dim Index As Integer

        If cbSetTo.Text = "" Then
            WelroDex.MessageBox.modMessageBox.Show(Me, "Set To cannot be left blank.", "Empty Set To Field")

        Else

            ' Each existing entry is checked for the same month. With entries at months 6 and 12
            ' and index 1 being edited, keeping 12 passes, but changing it to 6 is rejected.
            LastIndex = QualificationRef(QualificationIndex).Entries.Count - 1
            Index = 0

            While (Index <= LastIndex)

                'This only allows one entry at any one number of months
                If EditMode Then
                    ' The entry being edited is skipped so that its own current month is not
                    ' counted as a duplicate.
                    If EditIndex = Index Then GoTo Found
                End If
                If QualificationRef(QualificationIndex).Entries(Index).MonthToChange = CInt(updMonthsTillChange.Value) Then
                    WelroDex.MessageBox.modMessageBox.Show(Me, "A qualification adjustment entry already exists for these months.", "Entry Already Exists", MessageBoxButtons.OK)
                    Exit Sub
                End If
Found:
                Index += 1
            End While

            If EditMode Then
                ' EditIndex is the entry's position from before this sort.
                QualificationRef(QualificationIndex).Entries(EditIndex).MonthToChange = updMonthsTillChange.Value
                QualificationRef(QualificationIndex).Entries(EditIndex).SetTo = cbSetTo.Text
            Else
                QualificationEntry = New clQualifications.clQualification.clQualificationEntry

                QualificationEntry.SetTo = cbSetTo.Text

                QualificationEntry.MonthToChange = updMonthsTillChange.Value
                QualificationRef(QualificationIndex).Entries.Add(QualificationEntry)
            End If

            'Lastly re-sort the entries
            QualificationRef(QualificationIndex).Entries.Sort(Function(x, y) x.MonthToChange.CompareTo(y.MonthToChange))

            ' The caller can read these after the dialog returns OK.
            retSetTo = cbSetTo.Text

            retMonthToChange = updMonthsTillChange.Value

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()

        End If

    End Sub


    Private Sub LoadControls(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim MDIForm As Form


        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            MDIForm = Me
            Helpers2.SkinModule.SkinFormAndFitScreen(MDIForm, True)
        End If

    End Sub


    ''' <summary>
    ''' Cancelling leaves the entries and the ret fields unchanged.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' The combo is cleared before refilling so that names are not added twice.
    ''' </summary>
    Private Sub AssignPayLevels()
        cbSetTo.Items.Clear()

        For Each PayLevel As clPayLevels.clLevel In _comodFiles.PayLevels
            cbSetTo.Items.Add(PayLevel.Name)

        Next

    End Sub


End Class
End Namespace
