' Event handlers and helpers for a staff edit form: they print an accrual report for the staff
' member being edited, keep the pay level combo in step with an automatic adjustment schedule,
' enable or disable whole trees of controls, widen pay level drop-downs to fit their text, and
' reformat the mobile number. RefreshAutoAdjustState decides whether the pay level can be edited
' by hand. When it cannot, it calls SelectPayLevelAdjustment to pick the level from the schedule.
' SelectiveDisable disables everything under a parent first and then re-enables the chosen
' controls, so its two calls must keep that order.
Imports ObsaTo.Core
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form


    Private Sub ShowStaffPrintReport(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Prt As New clPrintData
        Dim Site As String = ""
        Dim MemName As String

        ' Only when payroll is centralised is the first site of the original record used;
        ' otherwise Site stays empty.
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then Site = CStr(mOrig.Sites(0))
        ' A site equal to this message text is replaced by the signed-in user name.
        If Site = StringTable.StringTable.GetMessageText(25274) Then Site = modSession.Username
        ' The name order follows ShowSurnameLast: "First, Surname" when it is set, otherwise
        ' "Surname, First".
        MemName = If(_comodFiles.LocOpts.ShowSurnameLast, mOrig.FirstName, mOrig.Surname) & ", " & If(_comodFiles.LocOpts.ShowSurnameLast, mOrig.Surname, mOrig.FirstName)
        ' With no start date entered, the report covers the 14 days before now; run on the 20th,
        ' it starts on the 6th.
        Dim StartDate As Date = Now.AddDays(-14)
        If dteStart.Value <> "" Then StartDate = CDate(dteStart.Value)
        ' The edited member is wrapped in a one-item list because the print conversion takes a
        ' list.
        Dim StfLst As New StaffList
        StfLst.Items.Add(mStaffMemberToChange)
        Prt.Sections.Add(AccrualReports.AccrualComparers.BuildEmployeeSection2(Me, StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(StfLst), StartDate, CDate(dteAccrueAsAt.Value), "", Site, mOrig.PayGroup, mOrig.Code, MemName, ""))
        If Prt.Sections(0) IsNot Nothing AndAlso Prt.Sections.Count > 0 Then
            Dim Title As String = "Staff Member Edit Log: " & Format(CDate(dteAccrueAsAt.Value), "d MMMM, yyyy")
            Dim Defaults As New CustomisedAward
            Dim rptViewer As New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(310908), StringTable.StringTable.GetMessageText(310908), Title, Prt, Defaults)
            rptViewer.ShowDialog(Me)
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(310928), MsgBoxStyle.OkOnly, Nothing)
        End If
    End Sub

    Private Sub DisableStaffPanel(sender As System.Object, e As System.EventArgs)
        ' Disabling the form also makes every control on it unusable.
        Me.Enabled = False
    End Sub

    Private Sub RefreshAutoAdjustState(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The pay level stays editable by hand when the auto-adjust combo shows this message text,
        ' or when no adjustment date is set or the date lies in the future. Otherwise it is locked
        ' and taken from the schedule.
        If cboPayLevelAutoAdjust.Text = StringTable.StringTable.GetMessageText(422186) Then
            cboPayLevel.Enabled = True
        ElseIf dtePayLevelAutoAdjustDate.Value = "" OrElse CDate(dtePayLevelAutoAdjustDate.Value) > Now.Date Then
            cboPayLevel.Enabled = True
        Else
            cboPayLevel.Enabled = False
            SelectPayLevelAdjustment()
        End If
    End Sub

    Private Sub SelectPayLevelAdjustment()
        Dim X As Integer
        If cboPayLevelAutoAdjust.SelectedItem Is Nothing Then Exit Sub
        Dim ttlDate As Date = Now.Date
        Dim AdjustFrom As Date = CDate(dtePayLevelAutoAdjustDate.Value)
        Dim CurrItem As CustomComboBoxItem = cboPayLevelAutoAdjust.SelectedItem
        ' -1 means the selected code is not in the schedule list, so the pay level is left
        ' unchanged.
        Dim PayLevelId As Integer = _comodFiles.PayLevelAutoAdjust.IndexOf(CurrItem.QCode)
        If PayLevelId = -1 Then Exit Sub
        Dim SelectMade As Boolean = False
        ' The entries are walked from last to first, and the first one whose month offset has
        ' passed since AdjustFrom wins. For example, with AdjustFrom 1 Jan, entries at 6 and 12
        ' months, and today 1 Sep, the 12-month step is not reached but the 6-month step is, so
        ' its SetTo is selected.
        For X = _comodFiles.PayLevelAutoAdjust(PayLevelId).Entries.Count - 1 To 0 Step -1
            If ttlDate >= AdjustFrom.AddMonths(_comodFiles.PayLevelAutoAdjust(PayLevelId).Entries(X).MonthToChange) Then
                cboPayLevel.SelectedItem = _comodFiles.PayLevelAutoAdjust(PayLevelId).Entries(X).SetTo
                SelectMade = True
                Exit For
            End If
        Next
        ' If no step has been reached yet, the schedule's base PayLevel is selected.
        If Not SelectMade Then cboPayLevel.SelectedItem = _comodFiles.PayLevelAutoAdjust(PayLevelId).PayLevel
    End Sub

    ''' <summary>
    ''' Enables the parent, recurses into containers and enables leaf controls directly; Object
    ''' typing makes Controls and Enabled resolve at run time.
    ''' </summary>
    Public Sub EnableChildControls(ByRef Parent As Control, ByVal ParamArray DoNotDisable() As Control)
        Parent.Enabled = True
        For Each MyControl As Object In Parent.Controls
            If MyControl.Controls.Count > 0 Then
                EnableChildControls(MyControl, DoNotDisable)
            Else
                MyControl.Enabled = True
            End If
        Next
    End Sub
    Public Sub EnableTheseControls(ByVal ParamArray DoNotDisable() As Control)
        Dim MyCtrl As Control
        Dim ParentCtrl As Control
        Dim ParentsHierarchy As List(Of Control)

        If DoNotDisable Is Nothing Then Exit Sub
        ParentsHierarchy = New List(Of Control)

        ' Each kept control is enabled, then its ancestors from the outermost inward, because a
        ' child of a disabled container stays unusable, and then all its descendants. An exception
        ' for one control is swallowed so the rest are still processed.
        For Each MyCtrl In DoNotDisable
            MyCtrl.Enabled = True
            Try
                ParentsHierarchy.Clear()
                ParentCtrl = MyCtrl.Parent
                Do While ParentCtrl IsNot Nothing
                    ParentsHierarchy.Insert(0, ParentCtrl)
                    ParentCtrl = ParentCtrl.Parent
                Loop
                For Each ParentCtrl In ParentsHierarchy
                    ParentCtrl.Enabled = True
                Next
                EnableChildControls(MyCtrl, Nothing)
            Catch ex As Exception

            End Try
        Next

    End Sub
    Public Sub DisableControlsFrom(ByRef Parent As Control)
        ' While a capture is in progress, a form passed as the parent is left untouched.
        If AppSettings.ControlHelpers.CaptureInProgress AndAlso TypeOf Parent Is Form Then Exit Sub
        For Each MyControl As Object In Parent.Controls
            ' Containers are disabled after their children.
            If MyControl.Controls.Count > 0 Then
                DisableControlsFrom(MyControl)
                MyControl.Enabled = False
            Else
                MyControl.Enabled = False
            End If
        Next
    End Sub
    Public Sub SelectiveDisable(ByRef Parent As Control, ByVal ParamArray DoNotDisable() As Control)
        DisableControlsFrom(Parent)
        EnableTheseControls(DoNotDisable)
    End Sub

    Private Sub WireUpComboBoxDropDown(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Handlers are attached only at run time, not in the designer.
        If Me.DesignMode Then Exit Sub
        AddHandler cboPayLevel.DropDown, AddressOf WidenPayLevelDropDown
        ' Both pay level combos share the handler, so each list is widened before it opens
        ' (DetachDropDownHandlers removes it from the same two).
        AddHandler cboPayLevelAutoAdjust.DropDown, AddressOf WidenPayLevelDropDown
    End Sub

    Private Sub WidenPayLevelDropDown(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cmbzbox As System.Windows.Forms.ComboBox = sender
        Dim cWidth As Integer = cmbzbox.DropDownWidth
        Dim newWidth As Integer
        Dim itm As Object
        Dim drawFont As Font
        Dim g As Graphics
        Dim NewVScrollBarWidthAllowance As Integer

        g = cmbzbox.CreateGraphics
        drawFont = cmbzbox.Font

        'Only be concerned about whether this value is likely to exceed the drop-down width if there are enough
        'For a scroll bar to appear...
        If cmbzbox.Items.Count <= cmbzbox.MaxDropDownItems Then
            NewVScrollBarWidthAllowance = 0
        Else
            NewVScrollBarWidthAllowance = SystemInformation.VerticalScrollBarWidth
        End If

        For Each itm In cmbzbox.Items
            Dim s As String = cmbzbox.GetItemText(itm)
            Dim SFResult As SizeF = g.MeasureString(s, drawFont)
            ' now, determine the maximum width to use as the dropdown width. 
            newWidth = CInt(SFResult.Width + 6) + NewVScrollBarWidthAllowance
            If cWidth >= newWidth Then GoTo SkipUpdatingWidth
            cWidth = newWidth
SkipUpdatingWidth:
        Next
        ' The Graphics object from CreateGraphics is released once measuring is done.
        g.Dispose()
        cmbzbox.DropDownWidth = cWidth

    End Sub

    Private Sub ApplyFormattedMobile(sender As System.Object, e As System.EventArgs)
        ' The typed text is replaced with its FormatMobile result.
        txtMobile.Text = FormatMobile(txtMobile.Text)
    End Sub

End Class
End Namespace
