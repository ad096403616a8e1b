' Edits an ordered list of translation rules, each mapping an employee type prefix and a position
' text to a pay group, and keeps them in the Meridian list of the settings object passed in. On
' Shown, the pay group column's combo list is filled with group names, merged across every pay
' group batch when batches are in use, and the existing rules are loaded as grid rows. OK checks
' that every row is complete and that no employee type and position pair repeats. It then rebuilds
' Meridian in grid order and, when a capture is in progress, writes the rules to either the
' parallel store or the mappings store, chosen by the flag given to the constructor. The Add,
' Delete and Move buttons only change grid rows, and the row order they produce becomes the list
' order on OK.
Namespace WelroDex
Public Class frmAttache

    ''' <summary>
    ''' Set only by the constructor; in OK it decides whether the rules go to the parallel store or
    ''' the mappings store.
    ''' </summary>
    Private RunningPayroll As Boolean = False
    ''' <summary>
    ''' OK replaces the Meridian list on this object, and Cancel closes without touching it.
    ''' </summary>
    Private Mappings As clGlobalSettings

    Public Sub New(ByVal RunningPayroll As Boolean, ByVal Mappings As clGlobalSettings)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.RunningPayroll = RunningPayroll
        Me.Mappings = Mappings
    End Sub

    Private Sub frmMappings_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim thisPayGroup As clGroups.clPayGroup
        Dim lstMeridianGroups As New List(Of String)
        Dim i As Integer
        Dim lstPayGroupBatches As List(Of String)
        Dim j As Integer
        Dim iRow As Integer

        ' The group set in effect at the current time; the non-batch path reads its names
        ' directly.
        thisPayGroup = _comodFiles.Groups.At(Now)

        ' Each batch is read in turn and its group names are merged without duplicates; for
        ' example, batches holding {X, Y} and {Y, Z} give X, Y, Z.
        If _comodFiles.GarviDex.UsePayGroupBatches Then
            lstPayGroupBatches = _comodFiles.GarviDex.GetPayGroupBatchNames
            For i = 0 To lstPayGroupBatches.Count - 1
                ' The read changes what Groups.At returns, so the current group set has to be
                ' fetched again on the next line for each batch.
                CentralisedReadPayGroups(lstPayGroupBatches(i))
                thisPayGroup = _comodFiles.Groups.At(Now)
                For j = 0 To thisPayGroup.Groups.Count - 1
                    If lstMeridianGroups.Contains(
                        thisPayGroup.Groups(j).Name) = False Then
                        lstMeridianGroups.Add(thisPayGroup.Groups(j).Name)
                    End If
                Next
            Next
            ' After the loop, a read with an empty batch name replaces the groups loaded from the
            ' last batch.
            CentralisedReadPayGroups("")
        Else
            ' Without batches, names are added as they come, with no duplicate check.
            For i = 0 To thisPayGroup.Groups.Count - 1
                lstMeridianGroups.Add(thisPayGroup.Groups(i).Name)
            Next
        End If

        ' Only column 2, the pay group, gets a fixed choice list; columns 0 and 1 are typed
        ' freely.
        CType(grd.usrColumns(2).ComboList, uctGrid.clsComboList).Populate(lstMeridianGroups)

        ' A missing list is treated as empty, so the loop below and the later rebuild in OK both
        ' work on a real list.
        If Mappings.Meridian Is Nothing Then Mappings.Meridian = New List(Of clGlobalSettings.clTranslate)

        For iRow = 0 To Mappings.Meridian.Count - 1
            ' The three values fill columns 0, 1 and 2, the same order that OK reads back.
            grd.usrRows.Add(Nothing,
                Mappings.Meridian(iRow).EmployTypePrefix,
                Mappings.Meridian(iRow).JobClassContains,
                Mappings.Meridian(iRow).PayGroup)
        Next

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim v9Map As ObsaTo.Core.Mappings
        Dim v9Mappings As ObsaTo.Core.Mappings
        Dim v9ParallelOrig As ObsaTo.Core.Parallel
        Dim v9Parallel As ObsaTo.Core.Parallel
        Dim v9ParallelTransKey As ObsaTo.Core.PayGroupTranslationKey
        Dim v9PayGroupTransKey As ObsaTo.Core.PayGroupTranslationKey
        Dim PayRoll2000Mapping As clGlobalSettings.clTranslate
        Dim iGrid As Integer
        Dim iPrev As Integer
        Dim iRow As Integer
        Dim iPayrollMapping As Integer
        Dim PayRollMapping As clGlobalSettings.clTranslate

        'THIS PART VERIFIES IF THEY SET THE MERIDIAN TO 2000 RECORD BACK
        '---------------------------------------------------------------------------------------
        For iGrid = 0 To grd.usrRows.Count - 1
            ' Checking stops at the first faulty row, and nothing is saved or closed.
            If grd(0, iGrid).Value = "" Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "All Rows must have an Employee Type in order to continue processing. ", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            ElseIf grd(1, iGrid).Value = "" Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "All Rows must have a Position in order to continue processing. ", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            ElseIf grd(2, iGrid).Value = "" Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "All Rows must match a Payroll 2000 field in order to continue processing. ", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            ' Each row is compared only with rows above it, so a repeated pair is reported at its
            ' second occurrence. The match ignores case, so "ft" with "Nurse" repeats "FT" with
            ' "NURSE". The pay group is not part of the comparison.
            For iPrev = 0 To iGrid - 1
                If grd(0, iGrid).Value.ToUpper.Equals(grd(0, iPrev).Value.ToUpper) AndAlso
                    grd(1, iGrid).Value.ToUpper.Equals(grd(1, iPrev).Value.ToUpper) Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The Employee Type '" & grd(0, iGrid).Value & "' and Position '" & grd(1, iGrid).Value & "' are mapped more than once.", MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If
            Next
        Next

        'Empty and load the MERIDIAN to 2000 mappings
        '----------------------------------------------------------------------------------------
        Me.Mappings.Meridian = New List(Of clGlobalSettings.clTranslate)

        For iRow = 0 To grd.usrRows.Count - 1
            PayRoll2000Mapping = New clGlobalSettings.clTranslate
            PayRoll2000Mapping.EmployTypePrefix =
                CStr(grd(0, iRow).Value)
            PayRoll2000Mapping.JobClassContains =
                CStr(grd(1, iRow).Value)
            PayRoll2000Mapping.PayGroup =
                CStr(grd(2, iRow).Value)
            Me.Mappings.Meridian.Add(PayRoll2000Mapping)
        Next

        '----------------------------------------------------------------------------------------

        If AppSettings.ControlHelpers.CaptureInProgress Then
            If RunningPayroll Then
                v9ParallelOrig = Nothing
                v9Parallel = Nothing
                ' The read fills both an original and a working copy, and both are passed back to
                ' Write below.
                ParallelUtilsv2_0.modAPIParallelsv2_0.Read(Me,
                    Cloud.Session.modSession.Username, v9ParallelOrig, v9Parallel, False, False)

                ' Clearing before refilling drops rules that were removed in the grid. Each rule
                ' becomes one entry keyed by its prefix and position pair.
                v9Parallel.Mappings.PayGroupTrans.Clear()
                For iPayrollMapping = 0 To Me.Mappings.Meridian.Count - 1
                    PayRollMapping = Me.Mappings.Meridian(iPayrollMapping)
                    v9ParallelTransKey = New ObsaTo.Core.PayGroupTranslationKey
                    v9ParallelTransKey.EmpTypePrefix =
                        PayRollMapping.EmployTypePrefix
                    v9ParallelTransKey.JobClassContains =
                        PayRollMapping.JobClassContains
                    v9Parallel.Mappings.PayGroupTrans(v9ParallelTransKey) =
                        PayRollMapping.PayGroup
                Next

                ParallelUtilsv2_0.modAPIParallelsv2_0.Write(Me,
                    Cloud.Session.modSession.Username, v9ParallelOrig, v9Parallel, True, False)
            Else
                ' Same clear, refill and write sequence, applied to the mappings store instead of
                ' the parallel one.
                v9Map = Nothing
                v9Mappings = Nothing
                MappingUtilsv2_0.modAPIMappingsv2_0.Read(Me,
                    Cloud.Session.modSession.Username, v9Map, v9Mappings, False, False)

                v9Mappings.PayGroupTrans.Clear()
                For iPayrollMapping = 0 To Me.Mappings.Meridian.Count - 1
                    PayRollMapping = Me.Mappings.Meridian(iPayrollMapping)
                    v9PayGroupTransKey = New ObsaTo.Core.PayGroupTranslationKey
                    v9PayGroupTransKey.EmpTypePrefix =
                        PayRollMapping.EmployTypePrefix
                    v9PayGroupTransKey.JobClassContains =
                        PayRollMapping.JobClassContains
                    v9Mappings.PayGroupTrans(v9PayGroupTransKey) =
                        PayRollMapping.PayGroup
                Next

                MappingUtilsv2_0.modAPIMappingsv2_0.Write(Me, Cloud.Session.modSession.Username,
                    v9Map, v9Mappings, True)
            End If
        End If

        Me.Close()

    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Me.grd.usrRows.Add(Nothing)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' An index below zero means no row is selected.
        If grd.usrCurrentRowIndex < 0 Then Exit Sub

        ' DefaultButton2 makes Cancel the default answer, so pressing Enter keeps the row.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Are you sure you want to Remove this row?", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Exit Sub

        Me.grd.usrCurrentRow.Remove()
    End Sub

    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        Dim iRow As Integer
        Dim EmployTypePrefix, jobClassContains, payGroup As String

        ' With the top row or no row selected, there is nothing to move up.
        If grd.usrCurrentRowIndex <= 0 Then Exit Sub

        iRow = grd.usrCurrentRowIndex - 1

        ' The cell values are copied first because the row is removed before it is inserted again.
        EmployTypePrefix = CStr(grd(0, iRow + 1).Value)
        jobClassContains = CStr(grd(1, iRow + 1).Value)
        payGroup = CStr(grd(2, iRow + 1).Value)

        Me.grd.usrCurrentRow.Remove()
        ' Once the row is removed, inserting at the index above puts it before its former upper
        ' neighbour; for example, row 3 is removed and inserted again at 2.
        grd.usrRows.Insert(Nothing, iRow, EmployTypePrefix, jobClassContains, payGroup)
        ' Moves the selection to the moved row, so repeated clicks keep moving the same row.
        Me.grd.usrSetCurrentCell(0, iRow)
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        Dim iRow As Integer
        Dim EmployTypePrefix, jobClassContains, payGroup As String

        ' The last row, or no selection, cannot move down.
        If grd.usrCurrentRowIndex < 0 OrElse grd.usrCurrentRowIndex >= grd.usrRows.Count - 1 Then Exit Sub

        iRow = grd.usrCurrentRowIndex + 1

        EmployTypePrefix = CStr(grd(0, iRow - 1).Value)
        jobClassContains = CStr(grd(1, iRow - 1).Value)
        payGroup = CStr(grd(2, iRow - 1).Value)

        Me.grd.usrCurrentRow.Remove()
        ' After the removal the rows below shift up by one, so inserting at the old index plus one
        ' places the row after its former lower neighbour; for example, row 1 of 4 is removed, the
        ' old row 2 becomes 1, and the insert at 2 follows it.
        grd.usrRows.Insert(Nothing, iRow, EmployTypePrefix, jobClassContains, payGroup)
        Me.grd.usrSetCurrentCell(0, iRow)
    End Sub

End Class
End Namespace
