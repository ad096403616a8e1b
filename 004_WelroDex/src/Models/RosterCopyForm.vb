Imports WelroDex.Cloud.Session
Imports WelroDex._comodFiles
Namespace Models
''' <summary>
''' Dialog for creating a roster, template or task. After Create it leaves its results in
''' TemplateName or SelectedStartDate, CopyNames, PreviousRosterDate and CopyFromName for the
''' caller, then closes.
''' </summary>
Friend Class RosterCopyForm

#Region " Private Variables "

    ''' <summary>
    ''' Set once in the constructor from the first true Show flag, in the order roster, select
    ''' template, create template, task. If none is set it becomes CREATE_ROSTER_TEMPLATE.
    ''' </summary>
    Private mintOp As CopyMode
    ''' <summary>
    ''' True means the user types a template name; false means the user picks a start date.
    ''' </summary>
    Private mWhereToCopyDates As Boolean

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Module Constructor
    ''' </summary>
    ''' <param name="pv_strTemplateNames">List of template names</param>
    ''' <param name="pv_strRosterNames">List of roster period names</param>
    ''' <param name="pv_WhereToCopyDates">Enter a template name rather than a start date</param>
    ''' <param name="ShowCreateRoster">Are we creating a blank roster? </param>
    ''' <param name="ShowSelectTemplate">Shall we give them a list to pick?</param>
    ''' <param name="ShowCreateTemplate">Are we creating a blank template?</param>
    ''' <param name="ShowCreateTask">Are we creating a task?</param>
    Public Sub New(ByVal pv_strTemplateNames As List(Of String), _
                   ByVal pv_strRosterNames As List(Of String), _
                   ByVal pv_WhereToCopyDates As Boolean, _
                   ByVal ShowCreateRoster As Boolean, _
                   ByVal ShowSelectTemplate As Boolean, _
                   ByVal ShowCreateTemplate As Boolean, _
                   ByVal ShowEditTask As Boolean, _
                   ByVal ShowCreateTask As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        mWhereToCopyDates = pv_WhereToCopyDates

        'Say what we are doing
        If ShowCreateRoster Then
            'Setting code for creating a roster
            mintOp = CopyMode.CREATE_ROSTER
            'Set the dialog title
            NewTitleBar1.Text = StringTable.StringTable.GetMessageText(858812) & If(pv_WhereToCopyDates, "WRITE", "SELECT")
            'We have the date put in
            nckCopyNames.Visible = False
            ' Shrink the form by the hidden panel's height so no empty gap is left above the
            ' buttons.
            Me.Height = Me.Height - pnlSelect.Height
            'Don't allow them to select anything
            pnlSelect.Visible = False
        ElseIf ShowSelectTemplate Then
            'Setting code for select a template
            mintOp = CopyMode.SELECT_TEMPLATE
            'Set the dialog title
            Me.NewTitleBar1.Text = If(pv_WhereToCopyDates, "Select Template to WRITE Roster", "Select Template to SELECT FROM")
            'Load up the listbox
            For i As Integer = 0 To pv_strTemplateNames.Count - 1
                ' The list must hold at least one name, because Items(0) is selected just below.
                Me.nlvSelect.Items.Add(pv_strTemplateNames.Item(i))
            Next
            'Select the first one
            Me.nlvSelect.Items(0).Selected = True
        ElseIf ShowCreateTemplate Then
            'Setting code for Create roster template
            mintOp = CopyMode.CREATE_TEMPLATE
            'Load up the listbox
            For i As Integer = 0 To pv_strRosterNames.Count - 1
                Me.nlvSelect.Items.Add(pv_strRosterNames.Item(i))
            Next
            'Select the one they used last time
            If LocOpts.Roster.LastSelectedTemplateIndex < pv_strRosterNames.Count Then
                ' A remembered index past the end of the current list falls back to the first
                ' item. For example, index 5 with only 3 rosters selects item 0.
                Me.nlvSelect.Items(LocOpts.Roster.LastSelectedTemplateIndex).Selected = True
            Else
                Me.nlvSelect.Items(0).Selected = True
            End If
            'Set the dialog title
            Me.NewTitleBar1.Text = "Create " & If(pv_WhereToCopyDates, "WRITE", "SELECT") & " Template"
            'They select a template from which to copy the dates.
            Me.nlbCopyFrom.Text = "Copy Dates From:"
            'Change the l/vw to look right
            Me.nlvSelect.Columns(0).Text = "Select Template"
        ElseIf ShowCreateTask Then
            mintOp = CopyMode.CREATE_TASK
            Me.NewTitleBar1.Text = "Create Task..."
            pnlSelect.Visible = False
        Else
            'Setting code for create a roster from a template
            'The module is called to create a roster from
            'a template
            mintOp = CopyMode.CREATE_ROSTER_TEMPLATE
            'Set the dialog title
            Me.NewTitleBar1.Text = "Create " & If(pv_WhereToCopyDates, "WRITE", "SELECT") & StringTable.StringTable.GetMessageText(859164)
        End If

        'Setup their stuff
        If mintOp = CopyMode.CREATE_TASK Then
            'They want to create a new task
            nckCopyNames.Checked = True           'Set automatically on
            ntbTemplate.Visible = False
            ndtStartDate.Visible = True
        Else
            'Default settings for everything else
            nckCopyNames.Checked = Not LocOpts.Roster.LastSelectedDoNotCopyNames
            ' The option is stored as "do not copy", so it is inverted for the checkbox.
            ntbTemplate.Visible = pv_WhereToCopyDates
            ndtStartDate.Visible = Not pv_WhereToCopyDates
        End If

        If pv_WhereToCopyDates = True Then
            'Entering a template name, change the label
            nlbMain.Text = "Select: "
        Else
            'Set the start date to the first day of week
            'defined in options
            ndtStartDate.FirstDayOfWeek = GarviDex.StartingWeekDayIndex
            ndtStartDate.Text = Format(LoadRosterStartDate(pv_strTemplateNames), StringTable.StringTable.GetMessageText(217818))
        End If

        ' The overlay covers the form while LoadForm runs. Using removes it even if LoadForm
        ' throws.
        Using New AppSettings.ControlHelpers.WaitingOverlay(Me)
            LoadForm(pv_strTemplateNames, pv_strRosterNames, pv_WhereToCopyDates)
        End Using
    End Sub

#End Region

    ''' <summary>
    ''' Cancel Button.... user doesn't want to create anything
    ''' </summary>
    Private Sub nbtCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nbtCancel.Click
        'Just close
        Me.Close()
    End Sub

    ''' <summary>
    ''' OK Button
    ''' </summary>
    Private Sub nbtCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nbtCreate.Click
        Dim intDayIndex As Integer
        Dim intDaysDiff As Integer

        If mWhereToCopyDates Then
            'A template needs a name
            If ntbTemplate.Text.Trim = "" Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(764482), MsgBoxStyle.OkOnly, Nothing)
                ntbTemplate.Focus()
                Exit Sub
            End If

            'The name must not be taken already
            For i As Integer = 0 To _templateNames.Count - 1
                ' Names match case-insensitively, so "week1" clashes with "WEEK1".
                If _templateNames(i).Trim.ToUpper = ntbTemplate.Text.ToUpper Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(764558) & ntbTemplate.Text & StringTable.StringTable.GetMessageText(764590), MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If
            Next

            'Make sure the name can be used as a file name
            Try
                ' Writing and then deleting an empty file checks that the typed name works as a
                ' file name. Only the exceptions a bad name gives (ArgumentException,
                ' DirectoryNotFoundException, NotSupportedException, PathTooLongException) are
                ' turned into a message; any other exception leaves this handler.
                If Not My.Computer.FileSystem.DirectoryExists(Paths.Roster(modSession.Host, modSession.Username)) Then
                    My.Computer.FileSystem.CreateDirectory(Paths.Roster(modSession.Host, modSession.Username))
                End If
                ' False overwrites any existing file rather than appending to it.
                My.Computer.FileSystem.WriteAllText(Paths.Roster(modSession.Host, modSession.Username) & StringTable.StringTable.GetMessageText(17466) & ntbTemplate.Text & StringTable.StringTable.GetMessageText(764628), "", False)
                My.Computer.FileSystem.DeleteFile(Paths.Roster(modSession.Host, modSession.Username) & StringTable.StringTable.GetMessageText(17466) & ntbTemplate.Text & StringTable.StringTable.GetMessageText(764628), FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
            Catch ex As ArgumentException
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(764640), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            Catch ex As Exception When TypeOf ex Is IO.DirectoryNotFoundException OrElse TypeOf ex Is NotSupportedException OrElse TypeOf ex Is IO.PathTooLongException
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(764640), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End Try

            'Get out the day of the week of today
            intDayIndex = Now.DayOfWeek - 1
            ' DayOfWeek counts Sunday as 0, so subtracting 1 and mapping -1 to 6 gives Monday 0
            ' through Sunday 6.
            If intDayIndex < 0 Then
                'Sunday comes last
                intDayIndex = 6
            End If
            'Now -- roster start date point to starting weekday chosen in Options
            intDaysDiff = GarviDex.StartingWeekDayIndex - intDayIndex
            ' The starting weekday is treated on the same Monday-first scale. On a Wednesday
            ' (index 2) with starting index 0, the difference is -2 and the date moves back to
            ' Monday. Now carries the time of day along.
            App.RosterHelpers.RosterDate = DateAdd(DateInterval.Day, intDaysDiff, Now)
        Else
            ' The text is checked before Value is read, so a blank picker gets a message instead
            ' of a default date.
            If ndtStartDate.Text = "" Then
                'A roster that's blank -- need to have a date
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Select the first day of the roster.", MsgBoxStyle.OkOnly, Nothing)
                ndtStartDate.Focus()
                Exit Sub
            End If
            ' On failure the dialog stays open with focus back on the picker.
            If Not IsValidStartDate(ndtStartDate.Value) Then
                ndtStartDate.Focus()
                Exit Sub
            End If
        End If

        ' Options are reloaded before the remembered choices below change, so the reload cannot
        ' undo them before WriteLocOpts saves.
        WelroDex._comodSerialise.ReadLocOpts(Me, "", "")

        If Not (mintOp = CopyMode.CREATE_TASK OrElse mintOp = CopyMode.CREATE_ROSTER) Then
            ' Roster and task modes hide or force the checkbox, so its state is not remembered for
            ' them.
            LocOpts.Roster.LastSelectedDoNotCopyNames = Not nckCopyNames.Checked
        End If

        If mWhereToCopyDates Then
            TemplateName = ntbTemplate.Text
        Else
            SelectedStartDate = ndtStartDate.Value
        End If
        ' This is the default; template selection and task mode overwrite it below.
        PreviousRosterDate = Now
        CopyNames = nckCopyNames.Checked

        Select Case mintOp
            Case CopyMode.SELECT_TEMPLATE
                _resetNames = True
                ' In select-template mode the item text must parse as a date, or CDate throws.
                PreviousRosterDate = CDate(nlvSelect.SelectedItems(0).Text)
            Case CopyMode.CREATE_TEMPLATE
                'Set the index so it pops after close
                LocOpts.Roster.LastSelectedTemplateIndex = nlvSelect.SelectedIndices(0)
                CopyFromName = nlvSelect.SelectedItems(0).Text
            Case CopyMode.CREATE_ROSTER_TEMPLATE
                _templateRadioSelected = True
            Case CopyMode.CREATE_TASK
                _hasTemplates = True
                PreviousRosterDate = ndtStartDate.Value.Date
        End Select

        'Save their stuff
        WelroDex._comodSerialise.WriteLocOpts(Me)
        _proceedWithSave = False
        'Close the dialog
        Me.Close()
    End Sub

    ''' <summary>
    ''' Form Shown
    ''' </summary>
    Private Sub Form_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        'Set a focus so the screen shows right
        If mWhereToCopyDates Then
            ' Focus is set on Shown because controls only take focus once the form is visible.
            ntbTemplate.Focus()
        Else
            ndtStartDate.Focus()
        End If
    End Sub

End Class
End Namespace
