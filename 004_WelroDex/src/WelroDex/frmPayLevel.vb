' Edits one pay level's hourly rates in a dialog. The constructor copies the level's identity into
' fields and calls AddColumns twice to lay out the current and future grids from the pay group's
' alternative-rate columns; only the current pass fills the override list. Checking or unchecking
' an override item unlocks or locks and zeroes the matching grid cells, and Initialise locks the
' cells of items that load unchecked. On OK, RatesAreValid gates the save, then a new level is
' rebuilt from the stored fields and both grids, and retCancelled is cleared so the caller can
' tell a save from a cancel. Every index calculation depends on the grid rows or rate columns and
' the override items sharing one order.
Namespace WelroDex
Partial Public Class frmPayLevel
    ''' <summary>
    ''' Built only in btnOK_Click after validation passes; it stays Nothing if the dialog is
    ''' cancelled or closed any other way.
    ''' </summary>
    Public retPayLevel As clPayLevels.clLevel
    ''' <summary>
    ''' Starts True and is cleared only on a successful OK, so closing by Cancel or by the window
    ''' frame both report a cancel.
    ''' </summary>
    Public retCancelled As Boolean = True
    ''' <summary>
    ''' The loaded level's name, group, age flag and batch are kept here because OK builds a new
    ''' level rather than editing the one passed in.
    ''' </summary>
    Private mstrLevelName As String
    Private mstrGroup As String
    Private mblnAgeBased As Boolean
    Private mstrBatch As String

    ''' <summary>
    ''' Parameterless constructor for the designer; it skips Initialise, so the grids and the
    ''' override list stay empty.
    ''' </summary>
    Protected Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal PayLevel As clPayLevels.clLevel, ByVal Batch As String)
        InitializeComponent()

        ' In the designer there is no level data, so only the controls are created.
        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Initialise(PayLevel, Batch)
        End If
    End Sub

    ''' <summary>
    ''' Must run before the form is shown, because OK, validation and ItemCheck all rely on the grid
    ''' and list layout it builds.
    ''' </summary>
    Protected Sub Initialise(ByVal PayLevel As clPayLevels.clLevel, ByVal Batch As String)
        Dim grid As uctGrid
        Dim i As Integer
        Dim iCol As Integer
        Dim iRow As Integer
        Dim j As Integer
        Dim intCol As Integer

        ' Uses the same caption format as the printed section title in btnPrint_Click; the group
        ' suffix appears only when the level has a pay group.
        Me.Text = PayLevel.Name & StringTable.StringTable.GetMessageText(354746) & IIf(PayLevel.PayGroup <> "", " for " & PayLevel.PayGroup & " Group", "")
        Me.chkFuture.Checked = PayLevel.UseFutureRates
        Me.mstrLevelName = PayLevel.Name
        Me.mstrGroup = PayLevel.PayGroup
        Me.mblnAgeBased = PayLevel.IsAgeBased
        Me.mstrBatch = Batch

        ' Setting the picker can throw, for example when the stored date lies outside the picker's
        ' allowed range; the form then falls back to the current date instead of failing to open.
        Try
            Me.dtpChangeDate.Value = PayLevel.StartDateForFutureRates
        Catch ex As Exception
            Me.dtpChangeDate.Value = Now
        End Try

        Me.lvwOverride.Columns.Add(StringTable.StringTable.GetMessageText(354794))

        ' AddColumns takes the grid ByRef, so the control is copied to a local, passed in and
        ' written back. Only this current-rates pass sets AsOverride, so the override list is
        ' cleared and filled once, in the current grid's order.
        grid = Me._grdCurrent
        Me.AddColumns(grid, Me.mstrGroup, PayLevel, False, True)
        Me._grdCurrent = grid

        grid = Me.grdFuture
        ' The future grid gets the same layout, but ForFuture makes GetHourlyRate read future
        ' rates, and it adds no override items.
        Me.AddColumns(grid, Me.mstrGroup, PayLevel, True)
        Me.grdFuture = grid

        ' Without a group no cells are locked, which matches RatesAreValid skipping every check
        ' for a level with no group.
        If String.IsNullOrEmpty(Me.mstrGroup) Then Exit Sub

        If Me.mblnAgeBased Then
            For i = 0 To Me.lvwOverride.Items.Count - 1
                If Not Me.lvwOverride.Items(i).Checked Then
                    ' Age-based grids hold one rate column per override item, with a pay-class
                    ' column after each when mapping is on. Item i maps to column i+i+1 with
                    ' mapping and to i+1 without, so items 0, 1, 2 give columns 1, 3, 5 or 1, 2,
                    ' 3. Column 0 is the age label.
                    iCol = If(_comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses, i + i, i)
                    If Me.mblnAgeBased Then
                        iCol = iCol + 1
                    End If
                    ' Locks the whole column in both grids, since every age row shares the item's
                    ' override choice.
                    For iRow = 0 To Me._grdCurrent.usrRows.Count - 1
                        Me._grdCurrent(iCol, iRow).ReadOnly = True
                        Me.grdFuture(iCol, iRow).ReadOnly = True
                    Next iRow
                End If
            Next i
        Else
            For j = 0 To Me.lvwOverride.Items.Count - 1
                If Not Me.lvwOverride.Items(j).Checked Then
                    ' Non-age grids keep rates in column 1 and have one override item per row in
                    ' the same order, so item j locks row j.
                    intCol = 1
                    If Me.mblnAgeBased Then
                        intCol = intCol + 1
                    End If
                    ' Each override item is one row of the grid
                    Me._grdCurrent(intCol, j).ReadOnly = True
                    Me.grdFuture(intCol, j).ReadOnly = True
                End If
            Next j
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds a grid from scratch. Age-based levels get one row per age band and one column per
    ''' rate: the base rate first, then each distinct alternative rate the group uses. Other levels
    ''' get one row per rate and a single rate column. When mapping to pay classes is on, a
    ''' pay-class column follows each rate column. With AsOverride set, the override list is rebuilt
    ''' in the same order, and Checked means the level supplies the rate instead of the employee's
    ''' own.
    ''' </summary>
    Private Sub AddColumns(ByRef grid As uctGrid, ByVal Group As String, ByVal PayLevel As clPayLevels.clLevel, ByVal ForFuture As Boolean, Optional ByVal AsOverride As Boolean = False)
        Dim blnShowOverride As Boolean
        Dim objGroup As clGroups.clPayGroup
        Dim lstAdded As List(Of String)
        Dim intExpectedColumns As Integer
        Dim j As Integer
        Dim objColumn As clGroups.clColumn
        Dim intAge As Integer
        Dim intRow As Integer
        Dim intStep As Integer
        Dim iCol As Integer
        Dim blnAgeUseEmpRate As Boolean
        Dim strAgePayClass As String
        Dim sngAgeRate As Single
        Dim blnUseEmpRate As Boolean
        Dim strPayClass As String
        Dim sngHourlyRate As Single
        Dim strBaseTag As String
        Dim lstRows As List(Of String)
        Dim intCol As Integer
        Dim strColumnName As String
        Dim strColumnAlias As String
        Dim strColumnTag As String
        Dim objItem As ListViewItem

        ' Clearing both collections lets the same grid be rebuilt; blnShowOverride is turned off
        ' below only when there are no alternative rates to choose from.
        grid.usrRows.Clear()
        grid.usrColumns.Clear()
        blnShowOverride = True

        ' Age-based grids open with a text column that labels the age band.
        If PayLevel.IsAgeBased Then
            grid.usrColumns.Add(100, StringTable.StringTable.GetMessageText(354816), uctGrid.enumType.TEXT, True, Nothing, Nothing)
        End If

        If PayLevel.IsAgeBased Then
            grid.usrColumns.Add(70, StringTable.StringTable.GetMessageText(257972), uctGrid.enumType.NUMERIC_4_DP, False, Nothing, Nothing)
            If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                grid.usrColumns.Add(70, StringTable.StringTable.GetMessageText(354826), uctGrid.enumType.TEXT, False, Nothing, Nothing)
            End If
        Else
            ' Non-age grids start with a rate name column, followed by the rate.
            grid.usrColumns.Add(70, StringTable.StringTable.GetMessageText(29224), uctGrid.enumType.TEXT, True, Nothing, Nothing)
            grid.usrColumns.Add(100, StringTable.StringTable.GetMessageText(163946), uctGrid.enumType.NUMERIC_4_DP, False, Nothing, Nothing)
            If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                grid.usrColumns.Add(100, StringTable.StringTable.GetMessageText(354864), uctGrid.enumType.TEXT, False, Nothing, Nothing)
            End If
        End If

        If AsOverride Then
            Me.lvwOverride.Items.Clear()
        End If

        ' Both grids take their column definitions from the group set in force at load time, not
        ' at the future change date.
        objGroup = _comodFiles.Groups.At(Now)

        If Not PayLevel.IsAgeBased Then
            ' Base rate row
            blnUseEmpRate = False
            strPayClass = ""
            ' Age 0 with an empty column name reads the base rate. blnUseEmpRate and strPayClass
            ' are reset before the call and read after it.
            sngHourlyRate = PayLevel.GetHourlyRate(0, "", ForFuture, blnUseEmpRate, strPayClass)
            strBaseTag = ""
            If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                ' Row tag "" marks the base rate row; btnOK_Click passes each row's tag back to
                ' SetHourlyRate as the column name.
                grid.usrRows.Add(strBaseTag, New Object() {StringTable.StringTable.GetMessageText(143210), sngHourlyRate, strPayClass})
            Else
                grid.usrRows.Add(strBaseTag, New Object() {StringTable.StringTable.GetMessageText(143210), sngHourlyRate})
            End If

            ' The base override item depends on ForFuture rather than on AsOverride; with the
            ' calls in Initialise, both conditions pick the same pass.
            If Not ForFuture Then
                objItem = Me.lvwOverride.Items.Add(StringTable.StringTable.GetMessageText(143210))
                objItem.Tag = strBaseTag
                objItem.Checked = Not blnUseEmpRate
            End If

            ' One row per alternative rate column used by the group
            lstRows = New List(Of String)
            ' Only group columns flagged UseAltRate and used by this group become rows. Several
            ' columns can resolve to the same name, so lstRows keeps the first and skips the
            ' repeats.
            For intCol = 0 To objGroup.Columns.Count - 1
                If objGroup.Columns(intCol).UseAltRate Then
                    If objGroup.GroupUsesColumn(Group, objGroup.Columns(intCol).Name, False) Then
                        strColumnName = objGroup.Columns(intCol).NameOrAltBaseRate()
                        strColumnAlias = objGroup.Columns(intCol).NameOrAliasOrAltBaseRate()
                        If Not lstRows.Contains(strColumnName) Then
                            ' The row is added holding only its alias; the rate and pay class are
                            ' then set into this new last row.
                            grid.usrRows.Add(strColumnName, New Object() {strColumnAlias})
                            blnUseEmpRate = False
                            sngHourlyRate = 0
                            sngHourlyRate = PayLevel.GetHourlyRate(0, strColumnName, ForFuture, blnUseEmpRate, strPayClass)
                            ' When nothing is stored under the column name, the rate is looked up
                            ' again under the alias. This happens only when the first result is
                            ' zero, is not an employee rate, and an alias exists.
                            If sngHourlyRate = 0 AndAlso Not blnUseEmpRate AndAlso objGroup.Columns(intCol).Alias <> "" Then
                                sngHourlyRate = PayLevel.GetHourlyRate(0, objGroup.Columns(intCol).Alias, ForFuture, blnUseEmpRate, strPayClass)
                            End If
                            grid(1, grid.usrRows.Count - 1).Value = sngHourlyRate
                            If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                                grid(2, grid.usrRows.Count - 1).Value = strPayClass
                            End If
                            If AsOverride Then
                                objItem = Me.lvwOverride.Items.Add(strColumnAlias)
                                objItem.Tag = strColumnName
                                objItem.Checked = Not blnUseEmpRate
                            End If
                            lstRows.Add(strColumnName)
                        End If
                    End If
                End If
            Next intCol

            ' A level with no group and only the base row has nothing to override, so the override
            ' group is hidden.
            If Group = "" AndAlso grid.usrRows.Count = 1 Then
                Me.grpOverride.Visible = False
                blnShowOverride = False
            End If
        Else
            ' One column per alternative rate column used by the group
            lstAdded = New List(Of String)
            For j = 0 To objGroup.Columns.Count - 1
                objColumn = objGroup.Columns(j)
                ' Duplicates are found by the displayed name, NameOrAliasOrAltBaseRate. The column
                ' tag holds NameOrAltBaseRate, which is the key used to read and save rates.
                If objColumn.UseAltRate AndAlso objGroup.GroupUsesColumn(Group, objColumn.Name, False) AndAlso Not lstAdded.Contains(objColumn.NameOrAliasOrAltBaseRate()) Then
                    grid.usrColumns.Add(100, objColumn.NameOrAliasOrAltBaseRate(), uctGrid.enumType.NUMERIC_4_DP, False, objColumn.NameOrAltBaseRate(), Nothing)
                    If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                        grid.usrColumns.Add(100, objColumn.NameOrAliasOrAltBaseRate() & StringTable.StringTable.GetMessageText(354882), uctGrid.enumType.TEXT, False, Nothing, Nothing)
                    End If
                    lstAdded.Add(objColumn.NameOrAliasOrAltBaseRate())
                End If
                objColumn = Nothing
            Next j

            ' Two or three is the column count before any alternative rate: the label and the base
            ' rate, plus the base pay class when mapping is on. A match means only the base rate
            ' exists, so overriding is hidden.
            intExpectedColumns = 2
            If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                intExpectedColumns = 3
            End If
            If grid.usrColumns.Count = intExpectedColumns Then
                Me.grpOverride.Visible = False
                blnShowOverride = False
            End If

            ' Age rows
            grid.usrRows.Add(Nothing, New Object() {StringTable.StringTable.GetMessageText(354902)})
            ' Builds eight rows in all: a first label, ages 20 down to 15, and a last label. The
            ' rate loop below depends on exactly this count.
            For intAge = 20 To 15 Step -1
                grid.usrRows.Add(Nothing, New Object() {intAge.ToString() & StringTable.StringTable.GetMessageText(354928)})
            Next intAge
            grid.usrRows.Add(Nothing, New Object() {StringTable.StringTable.GetMessageText(354940)})

            ' Row r is read as age 21 - r, so row 0 is 21, row 1 is 20, row 6 is 15 and row 7 is
            ' 14. btnOK_Click and RatesAreValid use the same mapping.
            For intRow = 0 To 7
                intStep = 1
                If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                    intStep = 2
                End If
                ' Steps over the pay-class columns so iCol visits only rate columns; the pay class
                ' goes into iCol + 1.
                For iCol = 1 To grid.usrColumns.Count - 1 Step intStep
                    strColumnTag = CStr(grid.usrColumns(iCol).Tag)
                    ' Column 1 is the base rate and has no tag, so an empty name is passed, just
                    ' as for the non-age base row.
                    If iCol = 1 Then
                        strColumnTag = ""
                    End If
                    blnAgeUseEmpRate = False
                    strAgePayClass = ""
                    sngAgeRate = PayLevel.GetHourlyRate(21 - intRow, strColumnTag, ForFuture, blnAgeUseEmpRate, strAgePayClass)
                    ' Employee-rate cells are left blank instead of showing the returned rate.
                    If Not blnAgeUseEmpRate Then
                        grid(iCol, intRow).Value = sngAgeRate
                    End If
                    If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                        grid(iCol + 1, intRow).Value = strAgePayClass
                    End If
                    ' Override items are added on the first row only, one per rate column, and
                    ' each item takes its column's tag.
                    If AsOverride AndAlso intRow = 0 Then
                        objItem = Me.lvwOverride.Items.Add(grid.usrColumns(iCol).HeaderText)
                        objItem.Tag = grid.usrColumns(iCol).Tag
                        objItem.Checked = Not blnAgeUseEmpRate
                    End If
                Next iCol
            Next intRow
        End If

        ' Called after every layout, so a derived form can react to whether overriding is offered.
        Me.SetOverrideVisibility(blnShowOverride)
    End Sub

    ''' <summary>
    ''' Empty here; an overridable hook for a derived form to show or hide its own controls along
    ''' with the override group.
    ''' </summary>
    Protected Overridable Sub SetOverrideVisibility(ByVal Visible As Boolean)
    End Sub

    ''' <summary>
    ''' Leaves retCancelled True and retPayLevel unset.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves only when RatesAreValid passes. Each rate is written twice, as current (ForFuture
    ''' False) and as future (True), with the same tag and employee-rate flag and a pay class read
    ''' from the matching grid.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim i As Integer
        Dim intStep As Integer
        Dim intOverrideIndex As Integer
        Dim iCol As Integer
        Dim strTag As String
        Dim blnUseEmpRate As Boolean
        Dim strPayClass As String
        Dim strRate As String
        Dim intRow As Integer
        Dim strRowTag As String
        Dim blnRowUseEmpRate As Boolean
        Dim strRowPayClass As String
        Dim strRowRate As String
        Dim j As Integer

        If Not Me.RatesAreValid() Then Exit Sub

        retPayLevel = New clPayLevels.clLevel
        retPayLevel.Name = Me.mstrLevelName
        retPayLevel.PayGroup = Me.mstrGroup
        retPayLevel.IsAgeBased = Me.mblnAgeBased
        retPayLevel.UseFutureRates = Me.chkFuture.Checked
        retPayLevel.StartDateForFutureRates = Me.dtpChangeDate.Value
        retPayLevel.Batch = Me.mstrBatch

        If retPayLevel.IsAgeBased Then
            For i = 0 To 7
                intStep = 1
                If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                    intStep = 2
                End If
                intOverrideIndex = 0
                For iCol = 1 To Me._grdCurrent.usrColumns.Count - 1 Step intStep
                    strTag = CStr(Me._grdCurrent.usrColumns(iCol).Tag)
                    ' Maps a rate column to its override item by undoing the pay-class step. With
                    ' mapping, iCol 1, 3, 5 and intOverrideIndex 0, 1, 2 give items 0, 1, 2;
                    ' without mapping, iCol - 1 gives the same. An unchecked item means the
                    ' employee's own rate is used.
                    blnUseEmpRate = Not Me.lvwOverride.CheckedIndices.Contains(iCol - 1 - If(_comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses AndAlso iCol > 1, intOverrideIndex, 0))
                    strPayClass = ""
                    If iCol = 1 Then
                        strTag = ""
                    End If

                    ' Current rates
                    strRate = CStr(Me._grdCurrent(iCol, i).Value)
                    If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                        strPayClass = CStr(Me._grdCurrent(iCol + 1, i).Value)
                    End If
                    ' Blank cells are saved as a rate of 0.
                    If strRate = "" Then
                        retPayLevel.SetHourlyRate(21 - i, strTag, False, blnUseEmpRate, strPayClass, 0)
                    Else
                        retPayLevel.SetHourlyRate(21 - i, strTag, False, blnUseEmpRate, strPayClass, CSng(strRate))
                    End If

                    ' Future rates
                    strRate = CStr(Me.grdFuture(iCol, i).Value)
                    If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                        strPayClass = CStr(Me.grdFuture(iCol + 1, i).Value)
                    End If
                    If strRate = "" Then
                        retPayLevel.SetHourlyRate(21 - i, strTag, True, blnUseEmpRate, strPayClass, 0)
                    Else
                        retPayLevel.SetHourlyRate(21 - i, strTag, True, blnUseEmpRate, strPayClass, CSng(strRate))
                    End If

                    intOverrideIndex = intOverrideIndex + 1
                Next iCol
            Next i
        Else
            ' Both rate collections are emptied before any row is written, so only rows in the
            ' grid end up on the level.
            retPayLevel.FutureRatesByPaySplit.Clear()
            retPayLevel.RatesByPaySplit.Clear()

            For intRow = 0 To Me._grdCurrent.usrRows.Count - 1
                strRowTag = CStr(Me._grdCurrent.usrRows(intRow).Tag)
                ' A row uses the employee rate unless a checked override item carries the same
                ' tag; the base row's tag "" matches the base item's tag.
                blnRowUseEmpRate = True
                strRowPayClass = ""
                For j = 0 To Me.lvwOverride.CheckedItems.Count - 1
                    If Me.lvwOverride.CheckedItems(j).Tag = strRowTag Then
                        blnRowUseEmpRate = False
                        Exit For
                    End If
                Next j

                ' Current rates
                strRowRate = CStr(Me._grdCurrent(1, intRow).Value)
                If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                    strRowPayClass = CStr(Me._grdCurrent(2, intRow).Value)
                End If
                If strRowRate = "" Then
                    retPayLevel.SetHourlyRate(0, strRowTag, False, blnRowUseEmpRate, strRowPayClass, 0)
                Else
                    retPayLevel.SetHourlyRate(0, strRowTag, False, blnRowUseEmpRate, strRowPayClass, CSng(strRowRate))
                End If

                ' Future rates
                strRowRate = CStr(Me.grdFuture(1, intRow).Value)
                If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                    strRowPayClass = CStr(Me.grdFuture(2, intRow).Value)
                End If
                If strRowRate = "" Then
                    retPayLevel.SetHourlyRate(0, strRowTag, True, blnRowUseEmpRate, strRowPayClass, 0)
                Else
                    retPayLevel.SetHourlyRate(0, strRowTag, True, blnRowUseEmpRate, strRowPayClass, CSng(strRowRate))
                End If
            Next intRow
        End If

        ' Set only here, after every rate has been written, so whenever this is False the caller
        ' has a complete retPayLevel.
        Me.retCancelled = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows a message and returns False at the first problem. In order, it checks: at least one
    ''' override is checked; unless zero alternative rates are allowed, each checked cell has a
    ''' value in both grids (future only when future rates are on); and the change date is after
    ''' today.
    ''' </summary>
    Private Function RatesAreValid() As Boolean
        Dim intRow As Integer
        Dim intStep As Integer
        Dim intOverrideIndex As Integer
        Dim iCol As Integer
        Dim strValue As String
        Dim i As Integer
        Dim strRate As String
        Dim dteChangeDate As Date

        ' A level without a group is accepted with no checks at all, including the change date.
        If Me.mstrGroup = "" Then
            Return True
        End If

        If Me.lvwOverride.CheckedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(354968), MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        If Not _comodFiles.GarviDex.AllowZeroAltRates Then
            If Me.mblnAgeBased Then
                ' intRow runs over ages 14 to 21, and intRow - 14 gives grid rows 0 to 7, so every
                ' row is checked.
                For intRow = 14 To 21
                    intStep = 1
                    If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                        intStep = 2
                    End If
                    intOverrideIndex = 0
                    For iCol = 1 To Me._grdCurrent.usrColumns.Count - 1 Step intStep
                        ' Uses the same column-to-item index mapping as btnOK_Click.
                        If Me.lvwOverride.CheckedIndices.Contains(iCol - 1 - If(_comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses AndAlso iCol > 1, intOverrideIndex, 0)) Then
                            strValue = CStr(Me._grdCurrent(iCol, intRow - 14).Value)
                            If strValue = "" OrElse strValue = StringTable.StringTable.GetMessageText(5324) Then
                                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(355106), MsgBoxStyle.OkOnly, Nothing)
                                Return False
                            End If
                            If Me.chkFuture.Checked Then
                                strValue = CStr(Me.grdFuture(iCol, intRow - 14).Value)
                                If strValue = "" OrElse strValue = StringTable.StringTable.GetMessageText(5324) Then
                                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(355186), MsgBoxStyle.OkOnly, Nothing)
                                    Return False
                                End If
                            End If
                        End If
                        intOverrideIndex = intOverrideIndex + 1
                    Next iCol
                Next intRow
            Else
                ' Starts at row 1, so the base rate row is not checked here; row i pairs with
                ' override item i.
                For i = 1 To Me._grdCurrent.usrRows.Count - 1
                    If Me.lvwOverride.CheckedIndices.Contains(i) Then
                        strRate = CStr(Me._grdCurrent(1, i).Value)
                        ' A current rate fails when it is blank or equals zero as a number.
                        If strRate = "" OrElse CDbl(strRate) = 0 Then
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(355310), MsgBoxStyle.OkOnly, Nothing)
                            Return False
                        End If
                        If Me.chkFuture.Checked Then
                            strRate = CStr(Me.grdFuture(1, i).Value)
                            If strRate = "" OrElse strRate = StringTable.StringTable.GetMessageText(5324) Then
                                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(355364), MsgBoxStyle.OkOnly, Nothing)
                                Return False
                            End If
                        End If
                    End If
                Next i
            End If
        End If

        If Me.chkFuture.Checked Then
            dteChangeDate = Me.dtpChangeDate.Value
            ' Both dates go through their short date strings, so only the calendar day counts: a
            ' change date of today fails at any time of day, and tomorrow passes.
            If CDate(dteChangeDate.ToShortDateString()) <= CDate(Now.ToShortDateString()) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(355462), MsgBoxStyle.OkOnly, Nothing)
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Runs before the check state changes, so e.NewValue gives the new state, not the item's
    ''' Checked. Checking unlocks the item's cells in both grids; unchecking locks them, resets the
    ''' rate to 0 and clears the pay class.
    ''' </summary>
    Private Sub lvwOverride_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvwOverride.ItemCheck
        Dim intIndex As Integer
        Dim blnReadOnly As Boolean
        Dim iRow As Integer
        Dim blnAgeReadOnly As Boolean

        intIndex = e.Index
        ' Age-based item k maps to column 2k+1 with mapping and to k+1 without; for example, item
        ' 2 gives column 5 or column 3.
        If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses AndAlso Me.mblnAgeBased AndAlso intIndex > 0 Then
            intIndex = intIndex + intIndex
        End If
        If Me.mblnAgeBased Then
            intIndex = intIndex + 1
        End If

        If Me.mblnAgeBased Then
            For iRow = 0 To Me._grdCurrent.usrRows.Count - 1
                blnAgeReadOnly = Not (e.NewValue = CheckState.Checked)
                Me._grdCurrent(intIndex, iRow).ReadOnly = blnAgeReadOnly
                If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                    Me._grdCurrent(intIndex + 1, iRow).ReadOnly = blnAgeReadOnly
                End If
                Me.grdFuture(intIndex, iRow).ReadOnly = blnAgeReadOnly
                If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                    Me.grdFuture(intIndex + 1, iRow).ReadOnly = blnAgeReadOnly
                End If
                If blnAgeReadOnly Then
                    Me._grdCurrent(intIndex, iRow).Value = 0
                    Me.grdFuture(intIndex, iRow).Value = 0
                    If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                        Me._grdCurrent(intIndex + 1, iRow).Value = ""
                        Me.grdFuture(intIndex + 1, iRow).Value = ""
                    End If
                End If
            Next iRow
        Else
            ' Non-age item k owns row k, with the rate in column 1 and the pay class in column 2.
            blnReadOnly = Not (e.NewValue = CheckState.Checked)
            Me._grdCurrent(1, intIndex).ReadOnly = blnReadOnly
            If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                Me._grdCurrent(2, intIndex).ReadOnly = blnReadOnly
            End If
            Me.grdFuture(1, intIndex).ReadOnly = blnReadOnly
            If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                Me.grdFuture(2, intIndex).ReadOnly = blnReadOnly
            End If
            If blnReadOnly Then
                Me._grdCurrent(1, intIndex).Value = 0
                Me.grdFuture(1, intIndex).Value = 0
                If _comodFiles.GarviDex.MapPayLevelsToMeridianPayClasses Then
                    Me._grdCurrent(2, intIndex).Value = ""
                    Me.grdFuture(2, intIndex).Value = ""
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prints only the current-rates grid, as one section: a heading row of column headers and one
    ''' row per grid row, with each cell printed as text.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim objPrintData As clPrintData
        Dim objSection As clPrintData.SectionDetail
        Dim objHeadingRow As clPrintData.HeadingRowDetail
        Dim objRow As clPrintData.RowDetail
        Dim strReportTitle As String
        Dim iCol As Integer
        Dim iRow As Integer
        Dim intCell As Integer
        Dim lngColumn As Integer
        Dim frmPrint As DepartmentPrinting.PrintOptionsForm

        objPrintData = New clPrintData
        objSection = New clPrintData.SectionDetail(Me.mstrLevelName & StringTable.StringTable.GetMessageText(354746) & If(Me.mstrGroup <> "", " for " & Me.mstrGroup & " Group", ""), 15, 28, 100, False)
        objHeadingRow = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)

        ' Add columns to heading
        For iCol = 0 To Me._grdCurrent.usrColumns.Count - 1
            objHeadingRow.Cells.AddText(Me._grdCurrent.usrColumns(iCol).HeaderText)
        Next iCol
        objSection.HeadingRows.Add(objHeadingRow)

        ' Add rows to data
        For iRow = 0 To Me._grdCurrent.usrRows.Count - 1
            objRow = New clPrintData.RowDetail(20, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)

            ' Add columns to row
            For intCell = 0 To Me._grdCurrent.usrColumns.Count - 1
                objRow.Cells.AddText(CStr(Me._grdCurrent(intCell, iRow).Value))
            Next intCell
            objSection.Rows.Add(objRow)
        Next iRow

        ' Want a border on the first column
        If Me.mblnAgeBased Then
            ' The first column gets a left border and is centred for age labels or right-aligned
            ' for rate names; the loop below right-aligns the remaining columns.
            objSection.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular, clPrintData.enumBorders.LEFT)
        Else
            objSection.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleRight, 12, FontStyle.Regular, clPrintData.enumBorders.LEFT)
        End If
        ' All numeric columns right aligned
        For lngColumn = 1 To objSection(False) - 1
            objSection.ApplyColumnStyle(lngColumn, modPrint.enumTextAlignment.MiddleRight, 12, FontStyle.Regular, clPrintData.enumBorders.LEFT)
        Next lngColumn

        objPrintData.Sections.Add(objSection)

        strReportTitle = StringTable.StringTable.GetMessageText(355538)
        frmPrint = New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(355560), StringTable.StringTable.GetMessageText(355538), strReportTitle, objPrintData, New ObsaTo.Core.CustomisedAward(), False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
        ' Shown modally over the parent form and disposed once it closes.
        frmPrint.ShowDialog(Me.ParentForm)
        frmPrint.Dispose()
    End Sub

    Private Sub frmPayLevel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim frm As Form

        ' Skins the form and fits it to the screen only at run time, never in the designer.
        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            frm = Me
            Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
        End If
    End Sub
End Class
End Namespace
