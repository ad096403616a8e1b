' Two report forms extend base report forms. The job costing form adds totals to the data it gets
' from its base class. For each row it sums the allocation columns into one total column, and it
' can also sum a paid total. It then registers these grid columns so the grid shows totals in the
' footer. The entitlements form sets its filter defaults on load and subscribes FormatGrid to
' ReportReady. It also rebuilds the staff table's column layout, which changes with the option
' checkboxes.
Namespace WelroDex
Partial Public Class clsFormWrappers


    Partial Public Class frmRGIsuzujobCosting
        Inherits frmRGJobCosting

        ''' <summary>
        ''' Builds on the base result and adds per-row sums. For example, allocation values 10 and 5
        ''' plus one DBNull give a total of 15.
        ''' </summary>
        Public Overrides Function GetData() As System.Data.DataTable
            Dim oRetVal As DataTable = MyBase.GetData()

            Dim oUtils As New Utils()

            Dim oRow As Object
            Dim i As Integer
            Dim alloc As String
            Dim sPaidColumn As String

            For Each oRow In oRetVal.Rows

                ' The total starts at zero for each row, so it reflects only that row's allocation
                ' columns.
                oRow(_columnPrefix) = 0

                ' The paid total exists only when the checkbox is ticked and CanSeeFinancials
                ' returns true. The same pair of checks later controls summing and the paid
                ' column's registration.
                If Me.chkShowPaidValues.Checked Then
                    If CompilerShims.RosterHelpers.CanSeeFinancials() Then
                        oRow(_columnPrefix & My.Resources.PAP_report_lookup_tables.entitlementFlag) = 0
                    End If
                End If

                ' If an error occurs in one row's loop, summing stops for that row and keeps any
                ' partial total. Processing then moves on to the next row.
                Try

                    For i = 0 To (_columnNames.Count - 1)

                        alloc = _columnNames(i)

                        ' Names in _columnNames that are missing from the table are skipped.
                        ' DBNull cells add nothing, so they act as zero.
                        If oRetVal.Columns.Contains(alloc) Then
                            If Not IsDBNull(oRow(alloc)) Then
                                oRow(_columnPrefix) = oRow(_columnPrefix) + oRow(alloc)
                            End If

                            If Me.chkShowPaidValues.Checked Then
                                If CompilerShims.RosterHelpers.CanSeeFinancials() Then
                                    ' Each paid column's name is the allocation name plus the
                                    ' entitlementFlag resource suffix. The paid total uses the
                                    ' same suffix on _columnPrefix.
                                    sPaidColumn = alloc & My.Resources.PAP_report_lookup_tables.entitlementFlag
                                    If oRetVal.Columns.Contains(sPaidColumn) AndAlso Not IsDBNull(oRow(sPaidColumn)) Then
                                        oRow(_columnPrefix & My.Resources.PAP_report_lookup_tables.entitlementFlag) = oRow(_columnPrefix & My.Resources.PAP_report_lookup_tables.entitlementFlag) + oRow(sPaidColumn)
                                    End If
                                End If
                            End If
                        End If

                    Next

                Catch ex As Exception

                End Try

            Next

            ' The total column is shown as currency and totalled across rows.
            Dim oC As clGRidActions.ClColumnProperties = Me.GridActions.addColumn(_columnPrefix, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            oC.ColumnFormat = "currency"
            oC.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

            If Me.chkShowPaidValues.Checked Then
                If CompilerShims.RosterHelpers.CanSeeFinancials() Then
                    Dim oPaid As clGRidActions.ClColumnProperties = Me.GridActions.addColumn(_columnPrefix & My.Resources.PAP_report_lookup_tables.entitlementFlag, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    oPaid.ColumnFormat = ""
                    oPaid.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
                End If
            End If

            ' Total_Hours is registered with grouping turned off.
            Me.GridActions.addColumn(My.Resources.PAP_report_lookup_tables.Total_Hours, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).GroupBy = False

            Return oRetVal

        End Function


    End Class

    Partial Public Class frmRGEntitlements
        Inherits frmRGStaffList

        Dim _pendingItems As New List(Of String)
        Dim _reportFilter As String = ""
        Dim _columnNames As New List(Of String)
        ''' <summary>The report's status label, which it hides on load; its designer part is not in this repository.</summary>
        Friend WithEvents lblCurrentStatus As New System.Windows.Forms.Label

        Public Sub New()
            MyBase.New()

        End Sub


        Public Sub FormLoad(sender As Object, e As EventArgs) Handles Me.Load

            ' Appending an empty string makes a Nothing ReportID empty before it is copied to the
            ' base.
            ReportID = ReportID & ""

            MyBase.BaseReportId = Me.ReportID

            ReportTitle = "BridaTo Staff Entitlement Report"
            MyBase.BaseReportName = ReportTitle

            Me.chkShowTerminated.Checked = False
            Me.chknonterminated.Checked = True
            Me.chkIncludePayrollStaff.Checked = True
            Me.chkNonPayrollStaff.Checked = False
            Me.lblCurrentStatus.Visible = False

            ' The payroll filters are shown only for a centralised payroll bureau. When hidden,
            ' they keep their defaults.
            Me.chkNonPayrollStaff.Visible = _comodFiles.GarviDex.CentralisedPayrollBureau
            Me.chkIncludePayrollStaff.Visible = _comodFiles.GarviDex.CentralisedPayrollBureau

            AddHandler ReportReady, AddressOf FormatGrid

        End Sub

        ''' <summary>
        ''' The base layout is discarded and replaced. Optional columns for payroll code, base rate
        ''' and non-payroll staff shift the positions of every column after them.
        ''' </summary>
        Public Overrides Sub MakeDataTable()

            MyBase.MakeDataTable()

            Dim oDT As DataTable = Me.StaffDataTable

            oDT.Columns.Clear()
            oDT.Columns.Add("")

            If Me.chkShowPayrollCode.Checked Then
                oDT.Columns.Add("")
            End If

            oDT.Columns.Add("")
            oDT.Columns.Add("")
            oDT.Columns.Add("")
            oDT.Columns.Add("")
            oDT.Columns.Add("")

            If Me.chkShowBaseRate.Checked Then
                oDT.Columns.Add("", GetType(Decimal))
            End If

            ' These typed columns hold numbers, so the grid can sort and total them as numbers
            ' rather than text.
            oDT.Columns.Add("", GetType(Double))
            oDT.Columns.Add("", GetType(Integer))
            oDT.Columns.Add("", GetType(Double))

            If Me.chkNonPayrollStaff.Checked Then
                oDT.Columns.Add("")
            End If

            oDT.Columns.Add("")
            oDT.Columns.Add("")
            oDT.Columns.Add("")

            ' This clears only the local reference. StaffDataTable still holds the rebuilt table.
            oDT = Nothing

        End Sub
    End Class

End Class
End Namespace
