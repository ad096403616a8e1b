' Builds SQL text from resource fragments for a portal setup form, runs it through
' Get_SportalTable and binds the resulting DataTable to the form's grids. Both methods splice the
' quoted _selectedStaffName into the query, so that field must be set before either is called.
' Each grid is reset to a single fixed row and one frozen column before binding, then columns are
' hidden or locked by name after the DataSource is set.
Namespace WelroDex
Partial Public Class frmPortalSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills grdStaff with one row per staff record returned for the selected staff name, leaving
    ''' only a handful of columns visible and a single column editable.
    ''' </summary>
    Public Sub LoadStaffList_ForAdminSelection()
        Dim qry As String
        Dim objutil As New ebutils

        ' The query is assembled outside the Try block, so any exception raised while building it,
        ' including from the staff name, reaches the caller instead of ShowErrorMessage.
        qry = CStr(LookupResourceString(732978))
        qry &= CStr(LookupResourceString(735328))
        qry &= StringResources2.StringTable.GetMessageText(735418)
        qry &= CStr(LookupResourceString(733132))
        qry &= CStr(LookupResourceString(733170))
        qry &= CStr(LookupResourceString(735488))
        qry &= StringResources2.StringTable.GetMessageText(735534)
        qry &= CStr(LookupResourceString(735628))
        qry &= StringResources2.StringTable.GetMessageText(733268)
        qry &= StringResources2.StringTable.GetMessageText(733306)
        qry &= CStr(LookupResourceString(733360))
        qry &= StringResources2.StringTable.GetMessageText(733398)
        qry &= StringResources2.StringTable.GetMessageText(733440)
        qry &= StringResources2.StringTable.GetMessageText(733502)
        qry &= CStr(LookupResourceString(733544))
        qry &= StringResources2.StringTable.GetMessageText(733624)
        qry &= CStr(LookupResourceString(733710))
        qry &= StringResources2.StringTable.GetMessageText(733788)
        qry &= CStr(LookupResourceString(733922))
        qry &= CStr(LookupResourceString(733988))
        qry &= CStr(LookupResourceString(734048))
        qry &= StringResources2.StringTable.GetMessageText(734106)
        qry &= CStr(LookupResourceString(734164))
        qry &= CStr(LookupResourceString(734216))
        qry &= StringResources2.StringTable.GetMessageText(734270)
        qry &= StringResources2.StringTable.GetMessageText(734324)
        qry &= CStr(LookupResourceString(734378))
        qry &= StringResources2.StringTable.GetMessageText(734426)
        qry &= CStr(LookupResourceString(734498))
        qry &= CStr(LookupResourceString(734542))
        qry &= CStr(LookupResourceString(734588))
        qry &= CStr(LookupResourceString(734632))
        qry &= CStr(LookupResourceString(734678))
        qry &= CStr(LookupResourceString(734726))
        qry &= StringResources2.StringTable.GetMessageText(734846)
        ' The staff name passes through Squote on a fresh ebutils instance before being joined
        ' into the query text; LoadGrdEmailDetails uses _nameFormatter for the same step.
        qry &= StringResources2.StringTable.GetMessageText(735722) & objutil.Squote(_selectedStaffName.ToString)
        qry &= CStr(LookupResourceString(734962))
        qry &= CStr(LookupResourceString(735030))
        qry &= StringResources2.StringTable.GetMessageText(735194)

        Dim col As Integer

        Try
            Dim dt As DataTable = Get_SportalTable(qry)

            With grdStaff
                ' Resetting counts before setting DataSource clears leftover rows and columns from
                ' a previous load, so repeated calls do not stack columns.
                .Rows.Count = 1
                .Rows.Fixed = 1
                .Cols.Count = 1
                .Cols.Frozen = 1
                .DataSource = dt
                .AllowEditing = True
                .AutoSizeCols()
                ' Forcing the column keyed 320574 to Boolean makes its cells hold true/false
                ' values; this must come after DataSource, since binding rebuilds the columns.
                .Cols(CStr(LookupResourceString(320574))).DataType = GetType(Boolean)
            End With

            ' Hides every column and locks every column except the one keyed 320574, compared by
            ' Index, so after the loop that column is the only one left editable.
            For col = 0 To grdStaff.Cols.Count - 1
                grdStaff.Cols(col).Visible = False
                If grdStaff.Cols(col).Index <> grdStaff.Cols(StringResources2.StringTable.GetMessageText(320574)).Index Then
                    grdStaff.Cols(col).AllowEditing = False
                End If
            Next

            ' Only these four columns are shown again; any other column the query returns stays
            ' hidden.
            grdStaff.Cols(StringResources2.StringTable.GetMessageText(320574)).Visible = True
            grdStaff.Cols(CStr(LookupResourceString(272234))).Visible = True
            grdStaff.Cols(CStr(LookupResourceString(735774))).Visible = True
            grdStaff.Cols(CStr(LookupResourceString(735806))).Visible = True

        Catch ex As Exception
            ' Failures in the query or in column lookups by name end up here, leaving the grid
            ' partly configured.
            ShowErrorMessage(ex)
        End Try

    End Sub
#Region "Email Section Functionality"

    ''' <summary>
    ''' Runs a single query for the selected staff name and binds its result to both grdEmailDetails
    ''' and grdDailyStaffNotes, each showing a different subset of columns.
    ''' </summary>
    Public Sub LoadGrdEmailDetails()

        Dim qry As String
        qry = ""
        ' Several keys (736374, 736540, 736618, 736798, 736876) are appended twice below, so those
        ' fragments appear twice in the final text.
        qry &= CStr(LookupResourceString(735830))
        qry &= StringResources2.StringTable.GetMessageText(735866)
        qry &= CStr(LookupResourceString(735924))
        qry &= StringResources2.StringTable.GetMessageText(735952)
        qry &= CStr(LookupResourceString(736146))
        qry &= CStr(LookupResourceString(736218))
        qry &= CStr(LookupResourceString(736298))
        qry &= CStr(LookupResourceString(736374))
        qry &= CStr(LookupResourceString(736450))
        qry &= CStr(LookupResourceString(736540))
        qry &= StringResources2.StringTable.GetMessageText(736618)
        qry &= CStr(LookupResourceString(736740))
        qry &= StringResources2.StringTable.GetMessageText(736798)
        qry &= CStr(LookupResourceString(736876))
        qry &= CStr(LookupResourceString(736374))
        qry &= CStr(LookupResourceString(736950))
        qry &= CStr(LookupResourceString(736540))
        qry &= StringResources2.StringTable.GetMessageText(736618)
        qry &= StringResources2.StringTable.GetMessageText(737026)
        qry &= StringResources2.StringTable.GetMessageText(736798)
        qry &= CStr(LookupResourceString(736876))
        qry &= StringResources2.StringTable.GetMessageText(736374)
        qry &= CStr(LookupResourceString(737094))
        qry &= StringResources2.StringTable.GetMessageText(737156)
        qry &= StringResources2.StringTable.GetMessageText(737244)
        ' _selectedStaffName must be assigned before this call, or it throws before any query
        ' runs.
        qry &= StringResources2.StringTable.GetMessageText(737462) & _nameFormatter.Squote(_selectedStaffName.ToString)
        qry &= CStr(LookupResourceString(737580))
        qry &= CStr(LookupResourceString(737762))

        ' There is no Try here, so errors from the query or from a missing column name propagate
        ' to the caller.
        Dim dt As DataTable = Get_SportalTable(qry)

        With grdEmailDetails
            .Rows.Count = 1
            .Rows.Fixed = 1
            .Cols.Count = 1
            .Cols.Frozen = 1
            .DataSource = dt
            .Cols(StringResources2.StringTable.GetMessageText(43298)).Visible = False
            .Cols(CStr(LookupResourceString(737812))).Visible = False
            .Cols(CStr(LookupResourceString(737864))).Visible = False
            .AllowEditing = True
            .AutoSizeCols()
        End With

        ' The same DataTable instance is bound to this second grid, so both grids present the same
        ' rows.
        With grdDailyStaffNotes
            .Rows.Count = 1
            .Rows.Fixed = 1
            .Cols.Count = 1
            .Cols.Frozen = 1
            .DataSource = dt
            .Cols(StringResources2.StringTable.GetMessageText(43298)).Visible = False
            .Cols(CStr(LookupResourceString(737882))).Visible = False
            .Cols(CStr(LookupResourceString(737956))).Visible = False
            .Cols(CStr(LookupResourceString(737864))).Visible = False
            .AllowEditing = True
            ' The column keyed 44968 stays read-only even though the grid as a whole allows
            ' editing.
            .Cols(CStr(LookupResourceString(44968))).AllowEditing = False
            .AutoSizeCols()
        End With

    End Sub
#End Region


End Class
End Namespace
