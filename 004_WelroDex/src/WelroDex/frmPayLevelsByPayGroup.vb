' Edits the pay levels in _comodFiles.PayLevels one pay group and one batch at a time, then writes
' them back through the pay details API. On Shown the form reads the API pay details and takes a
' cloned working copy into GlocPayLevels. When pay group batches are on but no level has a batch
' yet, it spreads each level across every batch. The list view shows only the selected pay group's
' levels whose batch is blank or mBatch, and StoreCurrentPayGroupLevels swaps those back into
' GlocPayLevels before the selection changes and before any write. Create, edit, delete and move
' act on the list alone, so nothing reaches GlocPayLevels until that store runs; the Close button
' saves.
Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core
Imports WelroDex.StaffUtilsv2_0.modAPIStaffv2_0
Imports WelroDex.PayDetailsUtilsv2_0.modAPIPayDetailsv2_0
Imports WelroDex.Cloud.Session

Namespace WelroDex
Public Class frmPayLevelsByPayGroup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Working copy of all pay levels across every group and batch; the shared
    ''' _comodFiles.PayLevels is replaced by a clone of it only in SaveInfo and the auto-adjust
    ''' handler.
    ''' </summary>
    Private GlocPayLevels As New clPayLevels
    Private gMouseDown As Boolean = False
    ''' <summary>
    ''' Combo index whose levels the list currently holds; -1 until the first selection, which tells
    ''' StoreCurrentPayGroupLevels there is nothing to put back.
    ''' </summary>
    Private gOldIndex As Integer = -1
    ''' <summary>
    ''' Batch this form edits; levels in other batches stay in GlocPayLevels untouched and never
    ''' appear in the list.
    ''' </summary>
    Protected mBatch As String = ""

    Private mModelPayDetails As ObsaTo.Core.PayDetails '--this is used to pass any model pay details

    ''' <summary>
    ''' API pay details read on Shown and written back, after the pay levels are converted into
    ''' them, by SaveInfo and the auto-adjust handler.
    ''' </summary>
    Private mPayDetails As ObsaTo.Core.PayDetails


    Protected Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal Batch As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        mBatch = Batch
    End Sub

    Private Sub frmPayLevelsByPayGroup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim colGroups As clGroups.clPayGroup
        Dim I As Integer
        Dim ID As Integer
        Dim LastIndex As Integer
        Dim LastLevel As Integer
        Dim Batches As List(Of String)
        Dim J As Integer
        Dim LastBatch As Integer
        Dim Found As Boolean
        Dim PayLevel As clPayLevels.clLevel
        Dim P As Integer
        Dim ActualRateChange As modEnums.enmActualRateChange
        Dim LastGroup As Integer
        Dim IDX As Integer
        Dim BlankBatches As Boolean

        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        ' If the read fails the form closes before the working copy is built or the combo is
        ' filled.
        If Not _comodSerialise.ReadPayDetailsAPI2_0(Me, WelroDex.Cloud.Session.modSession.Username, mModelPayDetails, mPayDetails, True) Then
            Me.Close()
            Exit Sub
        End If

        ' Cloned so edits stay local until the working copy is cloned back into
        ' _comodFiles.PayLevels.
        GlocPayLevels = _comodMain.Clone(_comodFiles.PayLevels)

        If GlocPayLevels.Count > 0 Then
            If _comodFiles.GarviDex.UsePayGroupBatches Then
                'Check whether every pay level is still without a batch
                BlankBatches = True
                LastIndex = GlocPayLevels.Count - 1
                ' A Nothing batch is passed over like a blank one, and the first non-blank batch
                ' ends the scan.
                For ID = 0 To LastIndex
                    If GlocPayLevels.Item(ID).Batch Is Nothing Then
                    ElseIf GlocPayLevels.Item(ID).Batch <> "" Then
                        BlankBatches = False
                        Exit For
                    End If
                Next ID

                If BlankBatches Then
                    'Copy each pay level into every batch
                    Batches = _comodFiles.GarviDex.GetPayGroupBatchNames()

                    ' LastLevel is fixed before the loop, so clones appended below are not visited
                    ' again. Example: 2 levels and 3 batches give 2 + 6 entries, and removing the
                    ' 2 unbatched originals afterwards leaves 6.
                    LastLevel = GlocPayLevels.Count - 1
                    For I = 0 To LastLevel
                        LastBatch = Batches.Count - 1
                        For J = 0 To LastBatch
                            Found = False
                            If GlocPayLevels.Item(I).Batch = Batches.Item(J) Then
                                Found = True
                                Exit For
                            End If
                            If Not Found Then
                                PayLevel = _comodMain.Clone(GlocPayLevels.Item(I))
                                PayLevel.Batch = Batches.Item(J)
                                GlocPayLevels.Add(PayLevel)
                            End If
                        Next J
                    Next I

                    'Remove the pay levels without a batch
                    For P = GlocPayLevels.Count - 1 To 0 Step -1
                        ' Walks backwards so RemoveAt doesn't shift indexes still to be visited;
                        ' this drops the originals and keeps only the per-batch clones.
                        If GlocPayLevels.Item(P).Batch Is Nothing OrElse GlocPayLevels.Item(P).Batch = "" Then
                            GlocPayLevels.RemoveAt(P)
                        End If
                    Next P
                End If
            End If
        End If

        If GlocPayLevels.Count > 0 Then
            ' The rate change timing is kept on the first level only, the same place SaveInfo
            ' writes it; if no case matches, no option is set here.
            ActualRateChange = GlocPayLevels.Item(0).ActualRateChange

            Select Case ActualRateChange
                Case modEnums.enmActualRateChange.ACTUAL_DATE
                    optActualDate.Checked = True
                Case modEnums.enmActualRateChange.START_OF_THIS_PAY_PERIOD
                    Me.optStartThisPay.Checked = True
                Case modEnums.enmActualRateChange.START_OF_NEXT_PAY_PERIOD
                    optStartNextPay.Checked = True
            End Select
        End If

        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            ' Only at the bureau location, with batches on, are the pay groups for this batch read
            ' before the combo is built.
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                If _comodFiles.GarviDex.UsePayGroupBatches Then
                    _comodSerialise.CentralisedReadPayGroups(mBatch)
                End If
            End If
        End If

        'Setup the pay group combo box
        colGroups = _comodFiles.Groups.At(Now)
        ' Groups in effect now fill the combo; a blank entry is then put at position 0 for levels
        ' with no pay group, so each real group sits one index later.
        LastGroup = colGroups.Groups.Count - 1
        For IDX = 0 To LastGroup
            cboPayGroup.Items.Add(colGroups.Groups.Item(IDX).Name)
        Next IDX
        cboPayGroup.Items.Insert(0, "")

        ' Selecting index 0 raises SelectedIndexChanged, which stores nothing while gOldIndex is
        ' -1 and fills the list with ungrouped levels.
        cboPayGroup.SelectedIndex = 0

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        ' Saves before closing, so the list's current contents are stored and written first.
        SaveInfo()
        Me.Close()

    End Sub

    Private Sub lvwLevel_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvwLevel.DoubleClick
        EditPayLevel()
    End Sub

    Private Sub EditPayLevel()
        Dim mFrmPayDetailsByPayGroup As frmPayLevel

        ' Edits a clone of the selected item's level, so cancelling the dialog leaves the Tag as
        ' it was.
        If lvwLevel.SelectedItems.Count = 0 Then Exit Sub

        ' The dialog class depends on CaptureInProgress; both are used through the frmPayLevel
        ' type.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            mFrmPayDetailsByPayGroup = New frmNewLookPayLevel(CType(_comodMain.Clone(lvwLevel.SelectedItems(0).Tag), clPayLevels.clLevel), mBatch)
        Else
            mFrmPayDetailsByPayGroup = New frmPayLevel(CType(_comodMain.Clone(lvwLevel.SelectedItems(0).Tag), clPayLevels.clLevel), mBatch)
        End If

        mFrmPayDetailsByPayGroup.ShowDialog(Me)
        If mFrmPayDetailsByPayGroup.retCancelled = False Then

            ' The returned level is cloned again into the Tag; GlocPayLevels sees the change only
            ' when StoreCurrentPayGroupLevels next runs.
            lvwLevel.SelectedItems(0).Tag = CType(_comodMain.Clone(mFrmPayDetailsByPayGroup.retPayLevel), clPayLevels.clLevel)

        End If
    End Sub

    Private Sub lvwLevel_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvwLevel.SelectedIndexChanged
        btnEdit.Enabled = lvwLevel.SelectedItems.Count > 0
        btnDelete.Enabled = lvwLevel.SelectedItems.Count > 0
    End Sub

    Private Sub btnCreate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCreate.Click
        Dim mFrmPayLevelsCreate As frmPayLevelsCreate
        Dim mPayLevel As clPayLevels.clLevel
        Dim frmMe As frmPayLevel
        Dim I As Integer
        Dim Cnt As Integer, NDX As Integer
        Dim LastIndex As Integer
        Dim LastRealIndex As Integer
        Dim LastItemIndex As Integer

        If AppSettings.ControlHelpers.CaptureInProgress Then
            mFrmPayLevelsCreate = New frmNewLookPayLevelsCreate
        Else
            mFrmPayLevelsCreate = New frmPayLevelsCreate
        End If

        mFrmPayLevelsCreate.ShowDialog(Me)

        If mFrmPayLevelsCreate.retCancelled = False Then

            '------------------------------------------------------------------------------------
            'Is the pay level name unique
            If cboPayGroup.SelectedIndex = 0 Then
                ' With the blank group selected, a name already used by a level inside some pay
                ' group is refused, and the message names that group.
                LastIndex = GlocPayLevels.Count - 1

                For I = 0 To LastIndex
                    If GlocPayLevels.Item(I).Name = mFrmPayLevelsCreate.retName Then
                        If GlocPayLevels.Item(I).PayGroup <> "" Then
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Pay level belongs to " & GlocPayLevels.Item(I).PayGroup & ".", MsgBoxStyle.OkOnly, Nothing)
                            Exit Sub
                        End If
                    End If
                Next I
            Else
                ' With a real group selected, a name already used by an ungrouped level is
                ' refused; a name shared with a level in another real group passes this check.
                LastRealIndex = GlocPayLevels.Count - 1

                For Cnt = 0 To LastRealIndex
                    If GlocPayLevels.Item(Cnt).Name = mFrmPayLevelsCreate.retName Then
                        If GlocPayLevels.Item(Cnt).PayGroup = "" Then
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Pay group does exist.", MsgBoxStyle.OkOnly, Nothing)
                            Exit Sub
                        End If
                    End If
                Next Cnt
            End If

            ' A name already in the list is refused too; this checks the list Tags, which may hold
            ' edits not yet stored.
            LastItemIndex = lvwLevel.Items.Count - 1
            For NDX = 0 To LastItemIndex
                ' Tag is an Object, so Name is resolved late, at run time.
                If lvwLevel.Items(NDX).Tag.Name = mFrmPayLevelsCreate.retName Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Cannot create a new pay level. Please ask technical support to do so.", MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If
            Next NDX

            '-------------------------------------------------------------------------------

            mPayLevel = New clPayLevels.clLevel
            mPayLevel.Name = mFrmPayLevelsCreate.retName
            ' Index 0 is the blank entry, so only a real group name is written into the new level.
            If cboPayGroup.SelectedIndex > 0 Then
                mPayLevel.PayGroup = cboPayGroup.Text
            End If
            mPayLevel.IsAgeBased = mFrmPayLevelsCreate.retAgeBased

            'Display the details form here
            If AppSettings.ControlHelpers.CaptureInProgress Then
                frmMe = New frmNewLookPayLevel(mPayLevel, mBatch)
            Else
                frmMe = New frmPayLevel(mPayLevel, mBatch)
            End If


            frmMe.ShowDialog(Me)

            If frmMe.retCancelled = False Then
                ' The new level goes into the list only and reaches GlocPayLevels at the next
                ' store.
                lvwLevel.Items.Add(frmMe.retPayLevel.Name).Tag = CType(_comodMain.Clone(frmMe.retPayLevel), clPayLevels.clLevel)
            End If


        End If

    End Sub

    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEdit.Click
        EditPayLevel()

    End Sub

    Private Sub btnAutoPayLevel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAutoPayLevel.Click
        Dim mFrmPayLevelAutoAdjust As frmPayLevelAutoAdjust

        ' Before the auto-adjust dialog opens, _comodFiles.PayLevels and the API copy already hold
        ' the list's current contents; unlike SaveInfo, the rate change option is not applied
        ' here.
        Call StoreCurrentPayGroupLevels()
        _comodFiles.PayLevels = CType(_comodMain.Clone(Me.GlocPayLevels), clPayLevels)
        WelroDex.PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.ConvertFromclPayLevels(mPayDetails, _comodFiles.PayLevels)
        _comodSerialise.WritePayDetailsAPI2_0(Me, WelroDex.Cloud.Session.modSession.Username, mModelPayDetails, mPayDetails, True, False)

        If AppSettings.ControlHelpers.CaptureInProgress Then
            mFrmPayLevelAutoAdjust = New frmNewLookPayLevelAutoAdjust
        Else
            mFrmPayLevelAutoAdjust = New frmPayLevelAutoAdjust
        End If
        mFrmPayLevelAutoAdjust.ShowDialog(Me)
        ' The auto-adjust result is converted into mPayDetails but not written here; it goes out
        ' with the next WritePayDetailsAPI2_0 call.
        WelroDex.PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.ConvertFromclQualifications(mPayDetails, _comodFiles.PayLevelAutoAdjust)

    End Sub

    Private Sub btnMoveLevelUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMoveLevelUp.Click
        Dim lvwItem As Object
        Dim I As System.Int32

        If lvwLevel.SelectedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        lvwItem = lvwLevel.SelectedItems(0)

        ' Target is one place up; for the top item it is -1, which takes the Else branch.
        I = lvwLevel.Items.IndexOf(CType(lvwItem, System.Windows.Forms.ListViewItem)) - 1

        If I >= 0 And I < lvwLevel.Items.Count Then
            lvwLevel.Items.Remove(CType(lvwLevel.SelectedItems(0), System.Windows.Forms.ListViewItem))
            lvwLevel.Items.Insert(I, lvwItem)
        Else
            ' The top item wraps to the bottom: with three items, index 0 is removed and
            ' reinserted at the new Count, 2.
            lvwLevel.Items.Remove(CType(lvwLevel.SelectedItems(0), System.Windows.Forms.ListViewItem))
            lvwLevel.Items.Insert(lvwLevel.Items.Count, lvwItem)
        End If
        ' The list order reaches GlocPayLevels when the list is next stored.

    End Sub

    Private Sub btnMoveLevelDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMoveLevelDown.Click
        Dim lvwItem As Object
        Dim I As Integer

        If lvwLevel.SelectedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        lvwItem = lvwLevel.SelectedItems(0)

        ' For the bottom item the target is past the end: with three items, index 2 gives I = 3,
        ' which fails the range test.
        I = lvwLevel.Items.IndexOf(CType(lvwItem, System.Windows.Forms.ListViewItem)) + 1

        If I >= 0 And I < lvwLevel.Items.Count Then
            lvwLevel.Items.Remove(CType(lvwLevel.SelectedItems(0), System.Windows.Forms.ListViewItem))
            lvwLevel.Items.Insert(I, lvwItem)
        Else
            lvwLevel.Items.Remove(CType(lvwLevel.SelectedItems(0), System.Windows.Forms.ListViewItem))
            ' So the bottom item wraps to the top.
            lvwLevel.Items.Insert(0, lvwItem)
        End If
        ' The list order reaches GlocPayLevels when the list is next stored.

    End Sub

    Public Sub SaveInfo()

        ' Must run first so the list's edits are in GlocPayLevels before it is cloned below.
        Call StoreCurrentPayGroupLevels()

        'Rewrite to Console 
        _comodFiles.PayLevels = CType(_comodMain.Clone(Me.GlocPayLevels), clPayLevels)

        ' The chosen option goes onto the first level only, where Shown reads it; with no levels
        ' it is not kept.
        If _comodFiles.PayLevels.Count > 0 Then
            If optActualDate.Checked Then
                _comodFiles.PayLevels.Item(0).ActualRateChange = modEnums.enmActualRateChange.ACTUAL_DATE
            ElseIf Me.optStartNextPay.Checked Then
                _comodFiles.PayLevels.Item(0).ActualRateChange = modEnums.enmActualRateChange.START_OF_NEXT_PAY_PERIOD
            ElseIf Me.optStartThisPay.Checked Then
                _comodFiles.PayLevels.Item(0).ActualRateChange = modEnums.enmActualRateChange.START_OF_THIS_PAY_PERIOD
            End If
        End If

        'Update Pay Levels 
        WelroDex.PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.ConvertFromclPayLevels(mPayDetails, _comodFiles.PayLevels)
        _comodSerialise.WritePayDetailsAPI2_0(Me, WelroDex.Cloud.Session.modSession.Username, mModelPayDetails, mPayDetails, True, False)

    End Sub

    Private Sub StoreCurrentPayGroupLevels()
        Dim X As Integer, J As Integer
        Dim PayGroup As String = ""

        ' Before the first selection there is nothing to put back; CleanUP just records the
        ' current index.
        If gOldIndex = -1 Then GoTo CleanUP

        ' Reads the old entry's text from the combo, so this must run before the list is cleared
        ' for a new selection.
        PayGroup = CStr(cboPayGroup.Items.Item(gOldIndex))

        If gOldIndex = 0 Then PayGroup = ""

        'Remove all the pay levels of the previously selected pay group
        For J = Me.GlocPayLevels.Count - 1 To 0 Step -1

            ' Removes only the old group's levels that are unbatched or in mBatch, since the list
            ' contents replace them with every addition, edit, deletion and reorder; other groups
            ' and batches are untouched.
            If Me.GlocPayLevels.Item(J).PayGroup = PayGroup Then
                If GlocPayLevels.Item(J).Batch Is Nothing OrElse GlocPayLevels.Item(J).Batch = "" OrElse GlocPayLevels.Item(J).Batch = mBatch Then
                    Me.GlocPayLevels.RemoveAt(J)
                End If
            End If

        Next J

        'Now add the levels shown in the list
        For X = 0 To lvwLevel.Items.Count - 1
            ' List items are appended at the end in list order, so a moved level keeps its new
            ' position among its group's levels.
            Me.GlocPayLevels.Add(CType(_comodMain.Clone(lvwLevel.Items(X).Tag), clPayLevels.clLevel))
        Next X

CleanUP:
        ' Records the current index so the next call knows which group the list holds.
        gOldIndex = cboPayGroup.SelectedIndex

    End Sub

    ''' <summary>
    ''' Collects non-terminated staff, across every site, whose pay level equals the selected item's
    ''' text; with the blank group selected any pay group matches. A list item must be selected, and
    ''' sites whose staff read fails are skipped.
    ''' </summary>
    Private Function GetStaffOnPayLevel() As String
        Dim StaffNames As String = ""
        Dim PayGroup As String
        Dim LastSite As Integer
        Dim SiteNo As Integer
        Dim colStaff As clStaff
        Dim StaffAPI As ObsaTo.Core.StaffList
        Dim LastStaff As Integer
        Dim X As Integer

        PayGroup = cboPayGroup.Text
        LastSite = _comodFiles.GarviDex.Sites.Count - 1

        For SiteNo = 0 To LastSite
            colStaff = New clStaff
            StaffAPI = New ObsaTo.Core.StaffList

            If _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, _comodFiles.GarviDex.Sites(SiteNo).SiteName, colStaff, Nothing, StaffAPI, False, False, False, True, True, False, True, Nothing, False) Then
                colStaff = ConvertToclStaffForPrinting(StaffAPI)
                LastStaff = colStaff.Count - 1

                For X = 0 To LastStaff
                    If colStaff(X).IsTerminated Then Continue For

                    If colStaff(X).PayLevel = lvwLevel.SelectedItems(0).Text Then
                        If PayGroup = "" OrElse PayGroup = colStaff(X).PayGroup Then
                            If StaffNames <> "" Then StaffNames &= ""
                            ' Name order follows the ShowSurnameLast option.
                            StaffNames = StaffNames & colStaff(X).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False)
                        End If
                    End If
                Next X
            End If
        Next SiteNo

        Return StaffNames
    End Function

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        Dim StaffNames As String

        If lvwLevel.SelectedItems.Count = 0 Then Exit Sub

        StaffNames = ""
        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' Using disposes the overlay when the lookup finishes, even if it throws.
            Using Waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                StaffNames = GetStaffOnPayLevel()
            End Using
        Else
            StaffNames = GetStaffOnPayLevel()
        End If

        ' A level still held by any staff member cannot be deleted; the message lists them.
        If StaffNames <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & lvwLevel.SelectedItems(0).Text & "" & StaffNames, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' Cancel leaves the list unchanged; OK removes the item from the list only, and it leaves
        ' GlocPayLevels at the next store.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Are you sure you want to delete the currently selectedtem. This operation cannot be undone?" & lvwLevel.SelectedItems(0).Text & "", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = System.Windows.Forms.DialogResult.Cancel Then Exit Sub

        lvwLevel.Items.RemoveAt(lvwLevel.SelectedItems(0).Index)

    End Sub

    Private Sub lvwLevel_ItemSelectionChanged(ByVal sender As Object, _
                            ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvwLevel.ItemSelectionChanged
        If e.IsSelected Then
            ' The options box shows only for age-based levels; deselection leaves it as it was.
            Me.gbOptions.Visible = lvwLevel.SelectedItems(0).Tag.IsAgeBased
        End If
    End Sub


    Private Sub cboPayGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboPayGroup.SelectedIndexChanged

        Dim I As System.Int32
        Dim LastIndex As Integer
        Dim PayGroup As String

        ' Puts the previous group's list back first, using gOldIndex, before the list is cleared.
        Call StoreCurrentPayGroupLevels()

        lvwLevel.Items.Clear()
        PayGroup = cboPayGroup.Text
        If cboPayGroup.SelectedIndex = 0 Then PayGroup = ""

        LastIndex = GlocPayLevels.Count - 1
        For I = 0 To LastIndex
            If GlocPayLevels.Item(I).PayGroup = PayGroup Then
                ' In VB a Nothing string compares equal to a blank one, so unbatched levels are
                ' listed along with those in mBatch.
                If GlocPayLevels.Item(I).Batch = "" OrElse GlocPayLevels.Item(I).Batch = mBatch Then
                    lvwLevel.Items.Add(GlocPayLevels.Item(I).Name).Tag = CType(_comodMain.Clone(GlocPayLevels.Item(I)), clPayLevels.clLevel)
                End If
            End If
        Next I


    End Sub

End Class
End Namespace
