' Fills the message centre form when it loads: it reads local options, sets the sender address,
' loads the department and staff lists, and looks up a portal user id when the site uses the
' portal. LoadLists runs these steps in order and ends with InitialiseMessageCentre. LoadDepts
' fills _departmentTable and the department combo from the same department list, so the two hold
' the same names.
Imports ObsaTo.Messaging.MobileApp
Imports ObsaTo.Messaging
Imports WelroDex.Cloud.Session


Namespace WelroDex
Partial Public Class frmNewLookMessageCentre
    Inherits Form

#Region "Sportal Admin Message"

    Sub GetSportalAdminId()
        ' Uses the access user name and falls back to the whole stored email address when the name
        ' is empty; with both empty, no query runs.
        Dim MB As String = _comodFiles.Access.UserName
        If MB = "" Then MB = _comodFiles.LocOpts.MyEmailAddress
        If MB <> "" Then
            Dim U As New Utils
            Dim dt As DataTable = LoadDataTable(DataConnection, "select UserId from sportal_users " _
                                                              & "where UserMatriculationNumber = " & U.Squote(MB) _
                                                              & " and UserLocationCode = " & U.Squote(modSession.Username), "UserId")
            If dt IsNot Nothing Then
                ' Takes the first column of the first matching row; with no match, _filterText
                ' keeps its previous value.
                If dt.Rows.Count > 0 Then _filterText = dt.Rows(0)(0)
            End If
        End If
    End Sub
#End Region    ' Sportal Admin Message

    Public Sub LoadLists()
        _comodSerialise.ReadLocOpts(Me, "", "")
        If _comodFiles.LocOpts.MyEmailAddress Is Nothing Then _comodFiles.LocOpts.MyEmailAddress = ""
        ' A stored value such as "a@x; b@y" shows "a@x". The line above turns Nothing into "", so
        ' Split never gets a null.
        nltxtFromEmail.Text = _comodFiles.LocOpts.MyEmailAddress.Split(";"c)(0).Trim
        rdNoteToDepartment.Visible = _comodFiles.Depts.Use
        _departmentList = GetMobileAppUsers(modSession.Username)
        _activePortalUsers = GetActivePortalUsers(modSession.Username)
        ' Departments load before staff, and staff load before FilterStaff runs.
        LoadDepts()
        LoadStaff()
        FilterStaff()
        ' The clock note box sits hidden on top of the notes box, at the same size and position.
        txtclocknote.Size = txtNotes.Size
        txtclocknote.Location = txtNotes.Location
        txtclocknote.Visible = False
        If modSportal.SiteUsingPortal(modSession.Username) Then GetSportalAdminId()
        nlchkSendTomobiles.Location = chkReqEmpConfirm.Location
        ' The send-to-mobiles box takes the confirm box's place and shows only when
        ' GetMobileAppUsers returned at least one entry.
        nlchkSendTomobiles.Visible = (_departmentList.Count > 0)
        InitialiseMessageCentre()
    End Sub

#Region "Departments"

    Sub LoadDepts()
        Dim cmb As NewCombo
        Dim lst As List(Of String)
        Dim ix As Integer
        Dim itemX As Integer

        Dim dr As DataRow

        ' The table is rebuilt on each call. When departments are off, it keeps its three columns
        ' and has no rows.
        _departmentTable = New DataTable

        With _departmentTable
            With .Columns.Add()
                .ColumnName = "Checked"
                .DataType = GetType(Boolean)
                .DefaultValue = False
            End With

            With .Columns.Add()
                .ColumnName = "Department Name"
                .DataType = GetType(String)
                .DefaultValue = ""
            End With

            With .Columns.Add
                .ColumnName = "Department Position"
                .DataType = GetType(Integer)
                .DefaultValue = 0
            End With
        End With

        If _comodFiles.Depts.Use Then
            cmb = cboDepartments
            cmb.Items.Clear()
            cmb.CheckBoxes = True
            lst = New List(Of String)
            For ix = 0 To _comodFiles.Depts.Items.Count - 1
                ' With RestrictDepartments set, only departments the user is assigned to reach the
                ' table and the combo. "Department Position" is never set, so it keeps its default
                ' of 0.
                If _comodFiles.Access.RestrictDepartments Then
                    If _comodFiles.Access.UserAssignedToDepartment(_comodFiles.Depts.Items(ix).Name) Then
                        lst.Add(_comodFiles.Depts.Items(ix).Name)
                        dr = _departmentTable.NewRow
                        _departmentTable.Rows.Add(dr)
                        dr("Checked") = False
                        dr("Department Name") = _comodFiles.Depts.Items(ix).Name
                    End If
                Else
                    dr = _departmentTable.NewRow
                    _departmentTable.Rows.Add(dr)
                    dr("Checked") = False
                    dr("Department Name") = _comodFiles.Depts.Items(ix).Name
                    lst.Add(_comodFiles.Depts.Items(ix).Name)
                End If
            Next

            ' CopyToDataTable fails on an empty row set, so the sort by name runs only when rows
            ' exist.
            If _departmentTable.Rows.Count > 0 Then _departmentTable = _departmentTable.Select("", "Department Name").CopyToDataTable

            lst.Sort()
            For itemX = 0 To lst.Count - 1
                cmb.AddItem(lst(itemX), True)
            Next
            cmb = Nothing
        Else
            pnlDepartments.Visible = False
        End If
    End Sub


#End Region    ' Departments

End Class
End Namespace
