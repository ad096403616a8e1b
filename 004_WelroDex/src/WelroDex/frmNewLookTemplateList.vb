Imports WelroDex.NewLook.Colours

Namespace WelroDex
Public Class frmNewLookTemplateList
    Inherits Form

#Region "Events"

    Public Event CreateClicked(Blank As Boolean, FromRoster As Boolean, FromTemplate As Boolean, FromRotation As Boolean)
    Public Event SelectedTemplate(TemplateName As String)

#End Region

#Region "Properties"

    Private WithinListOfTemplateNames As List(Of String) = New List(Of String)      'Must be initialised to avoid object reference pointer
    Private InitialHeight As Integer

#End Region

#Region "Constructors"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        'Some styling
        modNewControls.DoubleBuffered(pnlFutureContainer).Set()
        Call SetRoundedRegion(pnlFutureContainer, 16)

        'Update the look of the theme
        If ENABLE_REBRAND Then
            UpdateBrandTheme()
        End If

    End Sub

#End Region

#Region "Methods"

    Public Sub UpdateBrandTheme()
        Me.BackColor = REBRAND_BG
        pnlFutureMainHeading.BackColor = REBRAND_MAGENTA

        'Set all non-alt row background colours
        pnlFutureRosters.BackColor = REBRAND_BG

        'Set all foreground colours
        pnlFutureItemHeading.ForeColor = REBRAND_FG
        pnlFutureItemHeading.BackColor = REBRAND_BG
        pnlFutureContainer.BackColor = Color.Transparent

        'Now a per row basis
        Dim alternatingRow As Integer = 0     'Row counter
        Dim itemCount As Integer = pnlFutureRosters.Controls.Count - 1

        'Prevent an access exception for the date selectors
        For i As Integer = 0 To itemCount
            ' The counter only advances on pickers, so even rows get ALT_ROW as in RefreshList,
            ' but odd rows get REBRAND_BG instead of White.
            If TypeOf pnlFutureRosters.Controls.Item(i) Is NewRosterDatePicker Then
                pnlFutureRosters.Controls.Item(i).ForeColor = REBRAND_FG

                'Alternate row colours
                pnlFutureRosters.Controls.Item(i).BackColor = If(alternatingRow Mod 2 = 0, ALT_ROW, REBRAND_BG)
                alternatingRow += 1
            End If
        Next

    End Sub

    Public Sub RefreshList(RosterDates As List(Of String), TemplateNames As List(Of String))

        SuspendLayout()
        ' Paired with OnChangeHandles below; any early exit between them must restore the handles
        ' and ResumeLayout.
        Call ControlTools.ControlLayout.OffChangeHandles(Me)

        'Make a note of the templates passed in
        WithinListOfTemplateNames = TemplateNames

        pnlFutureRosters.Controls.Clear()

        'Add each template as a roster date picker
        Dim tempTopPosition As Integer = 0
        Dim rowsPlaced As Integer = 0

        Dim itemHeight As Integer
        ' The row height is measured once on a throwaway picker, so InitialHeight can be worked
        ' out even when no rows are placed.
        Using example As New NewRosterDatePicker
            itemHeight = example.Height         'Measured once here, to speed up the loading of this dialog
        End Using


        ' At most 75 rows are placed: with 100 names, i runs 0 to 74; with none, the loop is
        ' skipped.
        For i As Integer = 0 To If(WithinListOfTemplateNames.Count < 75, WithinListOfTemplateNames.Count, 75) - 1            'Display limited to 75 templates, so all can fit and the container can scroll

            'Place in template - we may or may not intend to set the date within this picker
            Dim tempRosterDateControl As New NewRosterDatePicker
            With tempRosterDateControl
                .UseTextInsteadOfDates = True
                ' RosterDate_Selected reports Text1, so it must hold the template name.
                .Text1 = WithinListOfTemplateNames.Item(i)     'Reset the text
                .BackColor = If(i Mod 2 = 0, ALT_ROW, Color.White)
                .ForeColor = REBRAND_FG
                .Parent = pnlFutureRosters
                .Width = pnlFutureRosters.Width
                .Top = tempTopPosition
                tempTopPosition += .Height      'Adjust for next placement pos

                rowsPlaced += 1

                'Subtle changes to enable it as a template picker
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right


                'Add click events
                AddHandler .Click, AddressOf RosterDate_Selected
            End With
        Next


        'Place the create new button within the main heading
        ncoCreateNew.Parent = pnlFutureMainHeading

        'Record the initial height
        InitialHeight = pnlFutureMainHeading.Height + pnlFutureItemHeading.Height + (rowsPlaced * itemHeight)

        'Allow the scrollbar to be smaller
        SizeLocControls()

        'Add additional options to the dropdown
        AddCreateNewAdditions(RosterDates.Count)

        'Add the event handlers back in
        Call ControlTools.ControlLayout.OnChangeHandles(Me)

        ResumeLayout()
        Refresh()

    End Sub

    Private Sub AddCreateNewAdditions(RosterDateCount As Integer)

        ncoCreateNew.Items.Clear()
        ncoCreateNew.Items.Add("Create in Blank View...")

        ' RosterDates is only used for this count.
        If RosterDateCount > 0 Then
            ncoCreateNew.Items.Add("Create from Existing Roster...")
        End If

        If WithinListOfTemplateNames.Count > 0 Then
            ncoCreateNew.Items.Add("Use Recently Removed Template")
        End If

        If _comodFiles.SiteSettings.RotatingRosters.Use Then
            ncoCreateNew.Items.Add("Specify Rotation order...")
        End If

    End Sub

    Private Sub RosterDate_Selected(sender As Object, e As EventArgs)

        ' Only the pickers built in RefreshList get this handler, so the sender is always a
        ' NewRosterDatePicker.
        Dim informOfDateSelection As NewRosterDatePicker = sender
        RaiseEvent SelectedTemplate(informOfDateSelection.Text1)

    End Sub

    Private Sub frmRosterDates_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles pnlFutureContainer.Paint

        ' These corner colours must match the ones used in the Resize handler.
        If Not ENABLE_REBRAND Then
            DrawRoundedRectangle(pnlFutureContainer, e.Graphics, Color.FromArgb(255, 229, 229, 229), 16)
            Exit Sub
        End If

        'Redraw the corners only
        DrawRoundedRectangle(pnlFutureContainer, e.Graphics, REBRAND_MAGENTA, 16)

    End Sub

    Private Sub frmRosterDates_Resize(sender As Object, e As EventArgs) Handles pnlFutureContainer.Resize

        'Setup form region to crop the corners - prevents xy incompatable area from being seen when overlaying the corners
        Using containerGraphics As Graphics = Graphics.FromHwnd(pnlFutureContainer.Handle)

            ' The region is reset on every resize so the rounded 16-pixel corners follow the new
            ' size.
            SetRoundedRegion(pnlFutureContainer, 16)

            'Draw the corners only
            If ENABLE_REBRAND Then
                DrawRoundedRectangle(pnlFutureContainer, containerGraphics, REBRAND_MAGENTA, 16)
            Else
                DrawRoundedRectangle(pnlFutureContainer, containerGraphics, Color.FromArgb(255, 229, 229, 229), 16)
            End If

        End Using

    End Sub

    Private Sub ncoCreateNew_SelectedIndexChanging(sender As Object, oldIndex As Integer, newIndex As Integer, ByRef cancel As Boolean) Handles ncoCreateNew.SelectedIndexChanging

        ' These labels must match the texts added in AddCreateNewAdditions exactly; a label that
        ' matches no case raises no event.
        Select Case ncoCreateNew.Items(newIndex)
            Case "Create in Blank View..."
                RaiseEvent CreateClicked(True, False, False, False)
            Case "Create from Existing Roster..."
                RaiseEvent CreateClicked(False, True, False, False)
            Case "Use Recently Removed Template"
                RaiseEvent CreateClicked(False, False, True, False)
            Case "Specify Rotation order..."
                RaiseEvent CreateClicked(False, False, False, True)
        End Select

        ' Cancelling every change means the drop-down never keeps a selection, so picking the same
        ' option again still raises CreateClicked.
        cancel = True

    End Sub

    Private Sub SizeLocControls(sender As Object, e As EventArgs) Handles Me.Resize
        SizeLocControls()
    End Sub

    ''' <summary>
    ''' Until RefreshList sets InitialHeight it is 0, so a resize before then gives the container
    ''' zero height.
    ''' </summary>
    Private Sub SizeLocControls()

        Dim newHeight As Integer

        'Size pnlFutureContainer
        newHeight = (Me.Height - 32)

        ' InitialHeight is the heading heights plus the rows, e.g. 71 + 47 + 3 rows. If the form
        ' is taller than that plus 32, the container stops at its content and drops its bottom
        ' anchor; otherwise it fills the form and stretches with it.
        If newHeight > InitialHeight Then
            pnlFutureContainer.Height = InitialHeight
            pnlFutureContainer.Anchor = (AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right)
        Else
            pnlFutureContainer.Height = newHeight
            pnlFutureContainer.Anchor = (AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right)
        End If

    End Sub

#End Region

End Class
End Namespace
