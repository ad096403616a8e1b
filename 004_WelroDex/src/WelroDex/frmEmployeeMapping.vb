Namespace WelroDex
Public Class frmEmployeeMapping


#Region " Variable Declarations "

    Private GroupOBJ As clGroups.clPayGroup

    Private _Batch As String = ""

    Private _Site As String = ""

    Private _MYOB As clGlobalSettings.MyobSettings

#End Region

#Region " Properties and Constructors "

    ''' <summary>
    ''' OK edits the EmployeeMappings of Mappings directly, and Cancel writes nothing back.
    ''' </summary>
    Public Sub New(ByVal Mappings As clGlobalSettings.MyobSettings, ByVal Batch As String, ByVal SiteName As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _Batch = Batch

        _Site = SiteName

        _MYOB = Mappings


    End Sub
    Public Sub SetEmpMapColTitle()

        Dim PayrollFormat As PayrollExporter.IAppInfo
        Dim GarvidexEmployeeTitle As String

        PayrollFormat = CType(DialogLauncher.PayrollDatabaseFactory.CreateDatabase(Me, _comodFiles.GarviDex.PayrollFormat), PayrollExporter.IAppInfo)

        With Me.grdMain

            Select Case _comodFiles.GarviDex.PayrollFormat
                Case enmPayrollFormat.PAYPAC
                    CType(.usrColumns(1), uctGrid.columnInfo).HeaderText = "SAP Cost Centre"
                Case enmPayrollFormat.ATTACHE, enmPayrollFormat.ATTACHE_BI
                    CType(.usrColumns(1), uctGrid.columnInfo).HeaderText = "Cost Centre"
                Case Else
                    ' The title comes from the payroll format, with "Empno" used when the factory
                    ' returns nothing.
                    If PayrollFormat IsNot Nothing Then

                        Dim ColTitle As Boolean = False : Dim MainSite As Boolean = False : Dim SiteName As String = ""

                        GarvidexEmployeeTitle = PayrollFormat.TimesheetColumnTitle(ColTitle, MainSite, SiteName)

                        CType(.usrColumns(1), uctGrid.columnInfo).HeaderText = GarvidexEmployeeTitle
                    Else
                        CType(.usrColumns(1), uctGrid.columnInfo).HeaderText = "Empno"
                    End If
            End Select

        End With


    End Sub
#End Region


#Region " Form Events "


    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        GroupOBJ = CType(_comodFiles.Groups.At(Now), clGroups.clPayGroup)

        SetEmpMapColTitle()

        Dim Groups As New List(Of String) ' used to get a list of all the column names in the group

        With Me.grdMain

            Dim I, Ydx As Integer ' initialise some variables

            Dim Column As clGroups.clColumn ' another variable used to store a column

            Ydx = GroupOBJ.Groups.Count - 1 ' set the our array variable just incase we have lots of rows

            For I = 0 To Ydx Step 1 ' loop through all the rows

                Dim X, Group_Count As Integer ' reinitialise a few variables

                Group_Count = GroupOBJ.Columns.Count - 1 ' grab our group count or column count

                For X = 0 To Group_Count ' another loop to go through each column

                    Column = GroupOBJ.Columns(X) ' set column variable from our group variable

                    ' A row is added for alternative-rate columns that this group uses, and for
                    ' every optional column whatever the group.
                    If (Column.UseAltRate AndAlso GroupOBJ.GroupUsesColumn(GroupOBJ.Groups(I).Name, Column.Name, False)) OrElse Column.IsOpt Then ' alternative rate columns that the group (row) uses and optional columns

                        ' A column shared by several groups gets only one row, keyed by its
                        ' display name.
                        If Not Groups.Contains(Column.NameOrAliasOrAltBaseRate) Then ' each column name only once

                            Groups.Add(Column.NameOrAliasOrAltBaseRate)

                            Dim Index As Integer = _MYOB.IndexOfEmployeeMap(Column.NameOrAliasOrAltBaseRate, If(_comodFiles.GarviDex.MYOBBySite, _Site, _Batch)) ' check if there is a mapping for this column in this batch or site

                            Dim MYOBBillNo As String = ""

                            ' An index of -1 means no mapping is stored for this batch or site, so the
                            ' code cell starts empty.
                            If Index <> -1 Then MYOBBillNo = _MYOB.EmployeeMappings(Index).MYOBEmployeeMap ' if there is a matching entry then get the MYOB Bill no to update the current column with

                            .usrRows.Add(Column.NameOrAliasOrAltBaseRate, New Object() {Column.NameOrAliasOrAltBaseRate, MYOBBillNo})

                        End If

                    End If

                    Column = Nothing

                Next

            Next

        End With

    End Sub

    Private Sub Form_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim l_site_batches As List(Of String)

        With _MYOB.EmployeeMappings

            Dim I, Y, C As Integer

            If (_comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.MYOBByBatch) OrElse _comodFiles.GarviDex.MYOBBySite Then

                If Not _comodFiles.GarviDex.MYOBBySite Then
                    l_site_batches = _comodFiles.GarviDex.GetPayGroupBatchNames()
                Else
                    l_site_batches = _comodFiles.GarviDex.GetMainSiteNames()
                End If

                For I = 0 To grdMain.usrRows.Count - 1

                    ' Walk backwards so RemoveAt does not shift entries this pass has yet to
                    ' visit.
                    For Y = .Count - 1 To 0 Step -1

                        ' Entries for other known batches or sites are kept. Entries for this
                        ' batch or site are dropped so the rows below replace them. Entries whose batch or
                        ' site is no longer in the list are discarded.
                        If l_site_batches.Contains(.Item(Y).Batch) Then

                            If .Item(Y).Batch = If(_comodFiles.GarviDex.MYOBBySite, _Site, _Batch) Then .RemoveAt(Y)

                        Else

                            .RemoveAt(Y)

                        End If

                    Next

                Next

            Else

                ' Without batch or site mappings there is only one set of mappings, so the grid
                ' replaces all of it.
                .Clear() ' empty the whole list

            End If

            ' Column 0 holds the rate column name and column 1 the accounting code, in the order
            ' the rows were added in Form_Load.
            For C = 0 To grdMain.usrRows.Count - 1

                If _comodFiles.GarviDex.MYOBBySite Then

                    ' In by-site mode each entry is tagged with the site name instead of the
                    ' batch.
                    .Add(New clGlobalSettings.MyobSettings.clEmployeeMapping(_Site, CStr(grdMain(0, C).Value), CStr(grdMain(1, C).Value)))

                Else

                    .Add(New clGlobalSettings.MyobSettings.clEmployeeMapping(_Batch, CStr(grdMain(0, C).Value), CStr(grdMain(1, C).Value)))

                End If

            Next

        End With

        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub
#End Region

End Class
End Namespace
