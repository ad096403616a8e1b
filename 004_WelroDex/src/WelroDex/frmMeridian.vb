' Edits a list of Meridian mappings held in Mappings.Meridian, where each row pairs an employee
' type, a job-class description and a pay group. When shown, the form fills the type and pay-group
' combo lists and loads the saved mappings into the grid. When batches are in use, pay-group names
' are gathered from every batch. OK checks all rows, rebuilds Mappings.Meridian from the grid and,
' during a capture, rewrites the pay-group translations of the parallel data or of the API
' mappings. The add, delete and move buttons only change the grid, and nothing is stored until OK.
Imports ObsaTo.Core

Namespace WelroDex
Public Class frmMeridian

#Region "Declarations"

    ''' <summary>
    ''' On OK during a capture, True sends the translations to the parallel data and False sends
    ''' them to the API mappings.
    ''' </summary>
    Public RunningParallel As Boolean

    ''' <summary>
    ''' Only MICROPAY_MERIDIAN requires a description and rejects descriptions already covered by an
    ''' earlier row.
    ''' </summary>
    Public PayrollFormat As enmPayrollFormat

    ''' <summary>
    ''' The OK handler assigns a new Meridian list to this object, so the caller sees the edits
    ''' through the reference it passed in.
    ''' </summary>
    Public Mappings As clGlobalSettings

#End Region

    ''' <summary>
    ''' The Meridian employee-type mappings of Mappings, for the payroll format given.
    ''' </summary>
    Public Sub New(ByVal RunningParallel As Boolean, ByVal PayrollFormat As enmPayrollFormat, ByVal Mappings As clGlobalSettings)
        InitializeComponent()
        ' Stored here because the Shown and OK handlers both read these fields.
        Me.RunningParallel = RunningParallel
        Me.PayrollFormat = PayrollFormat
        Me.Mappings = Mappings
    End Sub

#Region "Form Events"

    Private Sub frmMeridian_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        'the employee types offered in the first column
        grd.usrColumns(0).ComboList.Add("FP - Final Pay Plan")
        grd.usrColumns(0).ComboList.Add("0008")
        grd.usrColumns(0).ComboList.Add("0011")
        grd.usrColumns(0).ComboList.Add("0009")

        Dim oPayGroupTemplate As clGroups.clPayGroup

        ' This template is used as it is only when batches are off; the batch branch reads it
        ' again for each batch.
        oPayGroupTemplate = _comodFiles.Groups.GetPayGroupAt(Now)    'loads the first template

        Dim PayGroups As New List(Of String)

        If _comodFiles.GarviDex.UsePayGroupBatches Then

            'paygroup batch names
            Dim PayGroupBatchNames As List(Of String) = _comodFiles.GarviDex.GetPayGroupBatchNames

            ' Each batch is read in turn, and its group names are merged into PayGroups without
            ' duplicates, so a group found in two batches appears once.
            For ixPayGroup As Integer = 0 To PayGroupBatchNames.Count - 1

                'reads the paygroups of the batch, then loads from that..
                CentralisedReadPayGroups(PayGroupBatchNames.Item(ixPayGroup))

                oPayGroupTemplate = _comodFiles.Groups.GetPayGroupAt(Now)

                For ixGroup As Integer = 0 To oPayGroupTemplate.Groups.Count - 1

                    If Not PayGroups.Contains(oPayGroupTemplate.Groups.Item(ixGroup).Name) Then

                        PayGroups.Add(oPayGroupTemplate.Groups.Item(ixGroup).Name)

                    End If

                Next

            Next

            ' The final read uses an empty batch name and happens after every batch has been
            ' merged into PayGroups.
            CentralisedReadPayGroups("")

        Else

            ' Without batches, names are copied in template order, and duplicates are kept.
            For ixRow As Integer = 0 To oPayGroupTemplate.Groups.Count - 1

                PayGroups.Add(oPayGroupTemplate.Groups.Item(ixRow).Name)

            Next

        End If

        grd.usrColumns(2).ComboList.Populate(PayGroups)

        ' An empty list makes the loading loop below run zero times instead of failing on Nothing.
        If Mappings.Meridian Is Nothing Then

            Mappings.Meridian = New List(Of clGlobalSettings.clTranslate)

        End If

        For ixRow As Integer = 0 To Mappings.Meridian.Count - 1

            Dim EmployType As String = "" 'stores the new value

            ' A stored prefix outside these four cases leaves EmployType empty, so the row loads
            ' with a blank type and OK refuses it until a type is picked.
            Select Case Mappings.Meridian.Item(ixRow).EmployTypePrefix

                Case "FP"      'the template is the final pay plan
                    EmployType = "FP - Final Pay Plan"

                Case "0008"
                    EmployType = "0008"

                Case "0011"
                    EmployType = "0011"

                Case "0009"
                    EmployType = "0009"

            End Select

            ' Columns are type, description and pay group, at indexes 0, 1 and 2; the OK and move
            ' handlers read the same indexes.
            grd.usrRows.Add(Nothing, EmployType, Mappings.Meridian.Item(ixRow).JobClassContains, Mappings.Meridian.Item(ixRow).PayGroup)

        Next

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

    End Sub

    Private Sub Handle_Cancel(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click

        ' Closes without touching Mappings.Meridian, so any grid edits are discarded.
        Me.Close()

    End Sub

    Private Sub Handle_OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click

        ' Every row is checked before anything is written, and the first failure exits, so
        ' Mappings is left unchanged when any row is invalid.
        For GridRow As Integer = 0 To grd.usrRows.Count - 1

            If grd.usrCells(0, GridRow).Value = "" Then

                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You must select a type for row ", vbOKOnly, Nothing)

                Exit Sub

            End If

            ' Other formats may save a blank description.
            If PayrollFormat = enmPayrollFormat.MICROPAY_MERIDIAN Then

                If grd.usrCells(1, GridRow).Value = "" Then

                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You must enter the Description for row ", vbOKOnly, Nothing)

                    Exit Sub

                End If

            End If

            If grd.usrCells(2, GridRow).Value = "" Then

                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You must specify a pay group for row ", vbOKOnly, Nothing)

                Exit Sub

            End If

            If PayrollFormat = enmPayrollFormat.MICROPAY_MERIDIAN Then

                'an earlier row of the same type must not already cover this description
                For PrevRow As Integer = 0 To GridRow - 1

                    ' For example, an earlier "0008" row with "Senior Nurse" and a later "0008"
                    ' row with "nurse" are rejected, because "SENIOR NURSE" contains "NURSE". The
                    ' reverse order passes, because only earlier-contains-later is tested. Two
                    ' equal descriptions of one type are always rejected.
                    If grd.usrCells(0, GridRow).Value = grd.usrCells(0, PrevRow).Value Then

                        If grd.usrCells(1, PrevRow).Value.ToUpper.Contains(grd.usrCells(1, GridRow).Value.ToUpper) Then

                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The description " & grd.usrCells(1, GridRow).Value & " is already covered by an earlier row of the same type.", vbOKOnly, Nothing)

                            Exit Sub

                        End If

                    End If

                Next

            End If

        Next

        'Write the Employee Type Template Section

        Mappings.Meridian = New List(Of clGlobalSettings.clTranslate)

        ' The rebuilt list keeps grid order, so moving rows changes the saved order.
        For GridRow As Integer = 0 To grd.usrRows.Count - 1

            Dim Translate As New clGlobalSettings.clTranslate

            ' The chosen type is stored up to its first space, so "FP - Final Pay Plan" is saved
            ' as "FP" and "0008" as "0008".
            Translate.EmployTypePrefix = CStr(grd.usrCells(0, GridRow).Value.Split(" "c)(0))

            Translate.JobClassContains = CStr(grd.usrCells(1, GridRow).Value)

            Translate.PayGroup = CStr(grd.usrCells(2, GridRow).Value)

            Mappings.Meridian.Add(Translate)

        Next

        ' Outside a capture, only Mappings is changed.
        If AppSettings.ControlHelpers.CaptureInProgress Then

            If RunningParallel Then

                Dim ParallelHeader As ObsaTo.Core.Parallel = Nothing
                Dim ParallelData As ObsaTo.Core.Parallel = Nothing

                ' Read fills both the header and the data. PayGroupTrans is then cleared and
                ' refilled, so rows deleted from the grid also leave the store.
                ParallelUtilsv2_0.modAPIParallelsv2_0.Read(Me, Cloud.Session.modSession.Username, ParallelHeader, ParallelData, False, False)

                ParallelData.Mappings.PayGroupTrans.Clear()

                For ixRow As Integer = 0 To Mappings.Meridian.Count - 1

                    With Mappings.Meridian.Item(ixRow)

                        Dim Key As New PayGroupTranslationKey

                        Key.EmpTypePrefix = .EmployTypePrefix

                        Key.JobClassContains = .JobClassContains

                        ' Assigning by key means a later row with the same type and description
                        ' overwrites an earlier one. Under MICROPAY_MERIDIAN the check above
                        ' rejects such pairs first, so duplicates only reach this point for other
                        ' formats.
                        ParallelData.Mappings.PayGroupTrans(Key) = .PayGroup

                    End With

                Next

                ' Writes back the same header that was read above, together with the refilled
                ' data.
                ParallelUtilsv2_0.modAPIParallelsv2_0.Write(Me, Cloud.Session.modSession.Username, ParallelHeader, ParallelData, True, False)

            Else

                Dim MappingsHeader As ObsaTo.Core.Mappings = Nothing
                Dim APIMappings As ObsaTo.Core.Mappings = Nothing

                ' Same read, clear, refill and write sequence as the parallel branch, applied to
                ' the API mappings.
                MappingUtilsv2_0.modAPIMappingsv2_0.Read(Me, Cloud.Session.modSession.Username, MappingsHeader, APIMappings, False, False)

                APIMappings.PayGroupTrans.Clear()

                For ixRow As Integer = 0 To Mappings.Meridian.Count - 1

                    With Mappings.Meridian.Item(ixRow)

                        Dim Key As New PayGroupTranslationKey

                        Key.EmpTypePrefix = .EmployTypePrefix

                        Key.JobClassContains = .JobClassContains

                        APIMappings.PayGroupTrans(Key) = .PayGroup

                    End With

                Next

                MappingUtilsv2_0.modAPIMappingsv2_0.Write(Me, Cloud.Session.modSession.Username, MappingsHeader, APIMappings, True)

            End If

        End If

        Me.Close()

    End Sub

#End Region

#Region "Add/Del Row"

    Private Sub btnAdd_Click(ByVal a As Object, ByVal b As EventArgs) Handles btnAdd.Click

        'Adds the row
        grd.usrRows.Add(Nothing)

    End Sub

    Private Sub btnDelete_Click(ByVal a As Object, ByVal b As EventArgs) Handles btnDelete.Click

        ' A negative index means no row is selected, so nothing is deleted.
        If grd.usrCurrentRowIndex >= 0 Then

            ' Any answer except Cancel deletes the row; the second button, Cancel, is the default.
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Are you sure you want to delete this row.", vbOKCancel Or vbDefaultButton2, Nothing) <> Windows.Forms.DialogResult.Cancel Then

                grd.usrCurrentRow.Remove()

            End If

        End If

    End Sub

#End Region

    Private Sub btnMoveUp_Click(ByVal a As Object, ByVal b As EventArgs) Handles btnMoveUp.Click

        Dim CurrentRow As Integer

        Dim ExcelType As String     'type in excel verison 
        Dim Description As String   'job description linked to code basic job number
        Dim PayGroup As String      'the paygroup nmae within payroll system to use

        ' The first row cannot move up, and no selection also exits.
        If grd.usrCurrentRowIndex <= 0 Then
            Exit Sub
        End If

        ' CurrentRow is the target index. For example, with row 3 selected, the values are read
        ' from row 3, that row is removed and reinserted at 2, and the cursor moves to column 0 of
        ' row 2.
        CurrentRow = grd.usrCurrentRowIndex - 1

        ExcelType = CStr(grd.usrCells(0, CurrentRow + 1).Value)

        Description = CStr(grd.usrCells(1, CurrentRow + 1).Value)

        PayGroup = CStr(grd.usrCells(2, CurrentRow + 1).Value)

        grd.usrCurrentRow.Remove()

        grd.usrRows.Insert(Nothing, CurrentRow, ExcelType, Description, PayGroup)

        grd.usrSetCurrentCell(0, CurrentRow)

    End Sub

    Private Sub btnMoveDown_Click(ByVal a As Object, ByVal b As EventArgs) Handles btnMoveDown.Click

        Dim CurrentRow As Integer
        Dim ExcelType As String     'type in excel verison 
        Dim Description As String   'job description linked to code basic job number
        Dim PayGroup As String      'the paygroup nmae within payroll system to use

        ' The last row cannot move down.
        If grd.usrCurrentRowIndex < (grd.usrRows.Count - 1) Then

            ' For example, with row 1 of 4 selected, that row is removed and reinserted at index
            ' 2, so it lands below its old lower neighbour, and the cursor follows it.
            CurrentRow = grd.usrCurrentRowIndex + 1

            ExcelType = CStr(grd.usrCells(0, CurrentRow - 1).Value)

            Description = CStr(grd.usrCells(1, CurrentRow - 1).Value)

            PayGroup = CStr(grd.usrCells(2, CurrentRow - 1).Value)

            grd.usrCurrentRow.Remove()

            grd.usrRows.Insert(Nothing, CurrentRow, ExcelType, Description, PayGroup)

            grd.usrSetCurrentCell(0, CurrentRow)

        End If

    End Sub

End Class
End Namespace
