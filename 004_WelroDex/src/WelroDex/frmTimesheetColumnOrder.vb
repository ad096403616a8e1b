' Lets the user set the order number of each payroll-bound pay-group column for one batch, plus an
' overall timesheet column count. On load, the grid is filled from the saved order entries in
' Mappings. OK replaces that batch's entries with the grid's values. Cancel closes without writing
' anything.
Imports WelroDex.clGroups

Namespace WelroDex
Public Class frmTimesheetColumnOrder

    Private Groups As clGroups.clPayGroup
    Private BatchName As String
    Private Mappings As clGlobalSettings.MyobSettings


    ''' <summary>
    ''' Groups is stored after passing through _comodMain.Clone, while Mappings is kept as given,
    ''' since OK writes back into it.
    ''' </summary>
    Sub New(ByVal Groups As clGroups.clPayGroup, ByVal BatchName As String, ByRef Mappings As clGlobalSettings.MyobSettings)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Groups = _comodMain.Clone(Groups)
        Me.BatchName = BatchName
        Me.Mappings = Mappings

    End Sub

    Private Sub Load_Form(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim thisForm As Form = Me

        Helpers2.SkinModule.SkinFormAndFitScreen(thisForm, True)

        Me.NumericUpDown1.Value = Me.Mappings.TimesheetColumnCount

        Me.loadTimesheetsOrder()


    End Sub

    ''' <summary>
    ''' Adds one grid row, keyed by name, for each column whose NotToPayroll is False. The row's
    ''' order is the first saved entry matching both this batch and the column's NameOrAlias, or 0
    ''' when none matches.
    ''' </summary>
    Private Sub loadTimesheetsOrder()

        Dim colName As String
        Dim pyGrdColIndex As Integer

        Dim cCount As Integer = Me.Groups.Columns.Count - 1
        Dim thisColumn As clColumn

        For counter As Integer = 0 To cCount

            thisColumn = Me.Groups.Columns(counter)

            If thisColumn.NotToPayroll = False Then

                colName = thisColumn.NameOrAlias
                pyGrdColIndex = 0

                For tsIndex = 0 To Me.Mappings.TimesheetColumnOrder.Count - 1

                    If Me.Mappings.TimesheetColumnOrder(tsIndex).Batch = Me.BatchName AndAlso Me.Mappings.TimesheetColumnOrder(tsIndex).ColumnName = colName Then

                        ' Any exception while reading OrderNumber is swallowed, so the row keeps
                        ' the default of 0.
                        Try
                            pyGrdColIndex = Me.Mappings.TimesheetColumnOrder(tsIndex).OrderNumber
                        Catch
                        End Try

                        Exit For
                    End If

                Next

                grdTSOrder.usrRows.Add(colName, New Object() {colName, pyGrdColIndex})

            End If

            thisColumn = Nothing

        Next

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' Clear the existing order for this batch
        For tsIndex = Me.Mappings.TimesheetColumnOrder.Count - 1 To 0 Step -1
            If Me.Mappings.TimesheetColumnOrder(tsIndex).Batch = Me.BatchName Then Me.Mappings.TimesheetColumnOrder.RemoveAt(tsIndex)
        Next
        Me.Mappings.TimesheetColumnCount = Convert.ToInt32(Me.NumericUpDown1.Value)
        For index = 0 To Me.grdTSOrder.usrRows.Count - 1
            ' Grid cell 0 holds the column name and cell 1 the order number.
            Me.Mappings.TimesheetColumnOrder.Add(New clGlobalSettings.MyobSettings.clTimesheetColOrder(Me.BatchName, CStr(Me.grdTSOrder(0, index).Value), CInt(Me.grdTSOrder(1, index).Value)))
        Next

        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub


End Class
End Namespace
