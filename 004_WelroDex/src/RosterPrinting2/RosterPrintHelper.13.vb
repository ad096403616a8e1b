' Wraps single Windows Forms operations and calls on the application's roster, sales, accrual and
' access objects in one-line Friend helpers that take Object arguments, cast them to a concrete
' type and do one property read, property write or call. The parameters carry no types, so callers
' can pass values around as Object and every type check happens at run time: an argument of the
' wrong type throws InvalidCastException from CType or DirectCast. The helpers hold no state of
' their own, so the only order they need is that a collection, row, column or style object comes
' from an earlier getter before it is passed to a setter. Arithmetic, concatenation and comparison
' helpers use late binding, so their result type depends on the run-time operands. A small
' serializable text pair class sits at the end.
Imports WelroDex

Namespace RosterPrinting2
Partial Friend Module RosterPrintHelper
    ''' <summary>
    ''' CStr formats numbers and dates with the current culture, so the same value can produce
    ''' different text on machines with different regional settings.
    ''' </summary>
    Friend Function ConvertToString(a) As Object
        Return CStr(a)
    End Function
    Friend Function GetListViewSubItems(a) As Object
        Return CType(a, ListViewItem).SubItems
    End Function
    Friend Function GetListViewColumns(a) As Object
        Return CType(a, ListView).Columns
    End Function
    ''' <summary>
    ''' Index 0 of a ListView sub-item collection is the item's own text, so the first extra column
    ''' is at index 1.
    ''' </summary>
    Friend Function GetSubItemAt(a As Object, b As Integer) As Object
        Return CType(a, ListViewItem.ListViewSubItemCollection).Item(b)
    End Function
    Friend Function GetColumnHeaderCount(a) As Integer
        Return CType(a, System.Windows.Forms.ListView.ColumnHeaderCollection).Count
    End Function
    Friend Function GetSubItemTag(a) As Object
        Return CType(a, System.Windows.Forms.ListViewItem.ListViewSubItem).Tag
    End Function
    Friend Function IsPermissionAllowed(a As Object, Action As WelroDex.enumUserPerm) As Boolean
        Return CType(a, clAccess).Allowed(Action)
    End Function
    ''' <summary>
    ''' With Object operands the operator is resolved at run time: two numbers are added and two
    ''' strings are concatenated.
    ''' </summary>
    Friend Function AddValues(a, b) As Object
        Return a + b
    End Function
    Friend Function ToSingleValue(a) As Single
        Return CSng(a)
    End Function
    ''' <summary>
    ''' Returns the newly created sub-item, so the caller can go on to set its colours through the
    ''' setters below.
    ''' </summary>
    Friend Function AddSubItemText(a, b) As Object
        Return CType(a, ListViewItem.ListViewSubItemCollection).Add(DirectCast(b, String))
    End Function
    Friend Sub SetSubItemBackColor(a As Object, b As Color)
        CType(a, ListViewItem.ListViewSubItem).BackColor = b
    End Sub
    Friend Function GetWhiteColor() As Color
        Return Color.White
    End Function
    Friend Sub SetSubItemForeColor(a As Object, b As Color)
        CType(a, ListViewItem.ListViewSubItem).ForeColor = b
    End Sub
    ''' <summary>
    ''' DirectCast requires a String at run time, so a boxed Date throws here instead of passing
    ''' through; CDate then parses the text using the current culture.
    ''' </summary>
    Friend Function ParseDate(a) As DateTime
        Return CDate(DirectCast(a, String))
    End Function
    ''' <summary>
    ''' AddHandler adds a new subscription on each call, so attaching the same handler twice makes
    ''' it run twice for every formatted cell.
    ''' </summary>
    Friend Sub AttachCellFormatting(a, b)
        AddHandler CType(a, System.Windows.Forms.DataGridView).CellFormatting, CType(b, System.Windows.Forms.DataGridViewCellFormattingEventHandler)
    End Sub
    Friend Sub SetColumnReadOnly(a As Object, b As Boolean)
        CType(a, System.Windows.Forms.DataGridViewColumn).ReadOnly = b
    End Sub
    Friend Sub SetColumnDisplayIndex(a As Object, b As Integer)
        CType(a, System.Windows.Forms.DataGridViewColumn).DisplayIndex = b
    End Sub
    Friend Sub SetColumnName(a, b)
        CType(a, System.Windows.Forms.DataGridViewColumn).Name = DirectCast(b, String)
    End Sub
    Friend Function GetColumnDefaultStyle(a) As Object
        Return CType(a, System.Windows.Forms.DataGridViewColumn).DefaultCellStyle
    End Function
    Friend Sub SetCellStyleAlignment(a As Object, b As System.Windows.Forms.DataGridViewContentAlignment)
        CType(a, System.Windows.Forms.DataGridViewCellStyle).Alignment = b
    End Sub
    Friend Sub SetColumnCellTemplate(a, b)
        CType(a, System.Windows.Forms.DataGridViewColumn).CellTemplate = CType(b, System.Windows.Forms.DataGridViewCell)
    End Sub
    Friend Function GetCellStyle(a) As Object
        Return CType(a, System.Windows.Forms.DataGridViewCell).Style
    End Function
    Friend Sub SetCellStyleFormat(a, b)
        CType(a, System.Windows.Forms.DataGridViewCellStyle).Format = DirectCast(b, String)
    End Sub
    Friend Sub SetColumnWidth(a As Object, b As Integer)
        CType(a, System.Windows.Forms.DataGridViewColumn).Width = b
    End Sub
    ''' <summary>
    ''' Rows and columns both derive from DataGridViewBand, so this one setter tags either kind;
    ''' GetBandIndex below accepts both the same way.
    ''' </summary>
    Friend Sub SetBandTag(a, b)
        CType(a, System.Windows.Forms.DataGridViewBand).Tag = b
    End Sub
    Friend Function GetGridColumns(a) As Object
        Return CType(a, System.Windows.Forms.DataGridView).Columns
    End Function
    ''' <summary>
    ''' Returns the index at which the column was added, which a caller can later pass to
    ''' GetGridColumnAt.
    ''' </summary>
    Friend Function AddGridColumn(a, b) As Integer
        Return CType(a, System.Windows.Forms.DataGridViewColumnCollection).Add(CType(b, System.Windows.Forms.DataGridViewColumn))
    End Function
    Friend Function GetColumnCellTemplate(a) As Object
        Return CType(a, System.Windows.Forms.DataGridViewColumn).CellTemplate
    End Function
    ''' <summary>
    ''' RowCount includes the placeholder new row when the grid allows users to add rows.
    ''' </summary>
    Friend Function GetGridRowCount(a) As Integer
        Return CType(a, System.Windows.Forms.DataGridView).RowCount
    End Function
    Friend Function GetGridRowAt(a As Object, b As Integer) As Object
        Return CType(a, System.Windows.Forms.DataGridViewRowCollection).Item(b)
    End Function
    Friend Function GetRowCells(a) As Object
        Return CType(a, System.Windows.Forms.DataGridViewRow).Cells
    End Function
    Friend Function GetRowCellAt(a As Object, b As Integer) As Object
        Return CType(a, System.Windows.Forms.DataGridViewCellCollection).Item(b)
    End Function
    Friend Function GetCellValue(a) As Object
        Return CType(a, System.Windows.Forms.DataGridViewCell).Value
    End Function
    ''' <summary>
    ''' Like ParseDate, the argument must already be a String; CDbl parses it using the current
    ''' culture.
    ''' </summary>
    Friend Function ParseDouble(a) As Double
        Return CDbl(DirectCast(a, String))
    End Function
    Friend Function GetGridRows(a) As Object
        Return CType(a, System.Windows.Forms.DataGridView).Rows
    End Function
    Friend Sub SetCellValue(a, b)
        CType(a, System.Windows.Forms.DataGridViewCell).Value = b
    End Sub
    Friend Function GetGridColumnByName(a, b) As Object
        Return CType(a, System.Windows.Forms.DataGridViewColumnCollection).Item(DirectCast(b, String))
    End Function
    Friend Function GetBandIndex(a) As Integer
        Return CType(a, System.Windows.Forms.DataGridViewBand).Index
    End Function
    Friend Function GetGridColumnAt(a As Object, b As Integer) As Object
        Return CType(a, System.Windows.Forms.DataGridViewColumnCollection).Item(b)
    End Function
    ''' <summary>
    ''' The &amp; operator converts both operands to text, so 3 and 4 give "34" and Nothing
    ''' contributes an empty string.
    ''' </summary>
    Friend Function ConcatObjects(a, b) As Object
        Return a & b
    End Function
    Friend Function GetColumnHeaderText(a) As Object
        Return CType(a, System.Windows.Forms.DataGridViewColumn).HeaderText
    End Function
    Friend Function IsRowVisible(a) As Boolean
        Return CType(a, System.Windows.Forms.DataGridViewRow).Visible
    End Function
    Friend Function GetRowHeaderCell(a) As Object
        Return CType(a, System.Windows.Forms.DataGridViewRow).HeaderCell
    End Function
    Friend Function GetBaseCollectionCount(a) As Integer
        Return CType(a, System.Windows.Forms.BaseCollection).Count
    End Function
    ''' <summary>
    ''' The third argument selects text comparison (True) or binary comparison (False) when both
    ''' operands are strings; numeric operands are compared as numbers.
    ''' </summary>
    Friend Function IsObjectEqual(a As Object, b As Object, c As Boolean) As Boolean
        Return Microsoft.VisualBasic.CompilerServices.Operators.ConditionalCompareObjectEqual(a, b, c)
    End Function
    ''' <summary>
    ''' FormattedValue applies the cell style's Format, so after SetCellStyleFormat sets "N2" a
    ''' value of 3 reads back as "3.00" text in the usual cultures.
    ''' </summary>
    Friend Function GetFormattedCellValue(a) As Object
        Return CType(a, System.Windows.Forms.DataGridViewCell).FormattedValue
    End Function
    Friend Function DoubleToText(a As Double) As Object
        Return CStr(a)
    End Function
    Friend Function GetConvertEventValue(a) As Object
        Return CType(a, System.Windows.Forms.ConvertEventArgs).Value
    End Function
    ''' <summary>
    ''' The operator is resolved at run time from the operand types, as in IsObjectEqual.
    ''' </summary>
    Friend Function IsObjectNotEqual(a As Object, b As Object, c As Boolean) As Boolean
        Return a <> b
    End Function
    ''' <summary>
    ''' Writing the value back into ConvertEventArgs is how a binding's Format or Parse handler
    ''' replaces the value being converted.
    ''' </summary>
    Friend Sub SetConvertEventValue(a, b)
        CType(a, System.Windows.Forms.ConvertEventArgs).Value = b
    End Sub
    Friend Function GetControlForeColor(a) As Color
        Return CType(a, System.Windows.Forms.Control).ForeColor
    End Function
    Friend Function GetFormBackColor(a) As Color
        Return CType(a, System.Windows.Forms.Form).BackColor
    End Function
    Friend Function GetProjectedSales(a, b) As Single
        Return CType(a, clRoster.clDay).ProjectedSales(DirectCast(b, String))
    End Function
    Friend Function GetBlackColor() As Color
        Return Color.Black
    End Function
    Friend Function AddSingles(a As Single, b As Single) As Single
        Return SafeScaledSum(a, b)
    End Function
    Friend Function GetOverrideActualSales(a, b) As Single
        Return CType(a, clRoster.clDay).OverrideActualSales(DirectCast(b, String))
    End Function
    Friend Function GetActualSales(a As Object, Day As Integer, b As Object) As Single
        Return CType(a, clSubmitted).ActualSales(Day, DirectCast(b, String))
    End Function
    Friend Function GetDay(a As Object, Index As Integer) As Object
        Return CType(a, clRoster).Days(Index)
    End Function
    ''' <summary>
    ''' The / operator is floating-point division, so 7 and 2 give 3.5 rather than 3.
    ''' </summary>
    Friend Function DivideValues(a, b) As Object
        Return a / b
    End Function
    Friend Function MultiplyValues(a, b) As Object
        Return a * b
    End Function
    ''' <summary>
    ''' Every argument must be a String or Nothing; a number passed here throws, unlike
    ''' ConcatObjects, which converts it.
    ''' </summary>
    Friend Function ConcatStrings(a, b, c) As Object
        Return DirectCast(a, String) & DirectCast(b, String) & DirectCast(c, String)
    End Function
    Friend Function GetDepartmentCount(a) As Integer
        Return CType(a, List(Of clGarviDexSettings.clDepartment)).Count
    End Function
    Friend Function GetCellTag(a) As Object
        Return CType(a, System.Windows.Forms.DataGridViewCell).Tag
    End Function
    ''' <summary>
    ''' Math.Round with only a digit count rounds midpoints to the even neighbour, so 2.5 becomes 2
    ''' and 3.5 becomes 4 when b is 0.
    ''' </summary>
    Friend Function RoundValue(a As Double, b As Integer) As Double
        Return Math.Round(a, b)
    End Function
    ''' <summary>
    ''' Color.FromArgb with one Integer reads the alpha channel from the high byte, so a value whose
    ''' top byte is zero gives a fully transparent colour.
    ''' </summary>
    Friend Function ColorFromArgb(a As Integer) As Color
        Return Color.FromArgb(a)
    End Function
    Friend Sub SetCellStyleBackColor(a As Object, b As Color)
        CType(a, System.Windows.Forms.DataGridViewCellStyle).BackColor = b
    End Sub
    ''' <summary>
    ''' Returned as Object so it can be handed straight to SetCellStyleFont, which casts it back to
    ''' Font.
    ''' </summary>
    Friend Function GetControlFont(a) As Object
        Return CType(a, System.Windows.Forms.Control).Font
    End Function
    Friend Sub SetCellStyleFont(a, b)
        CType(a, System.Windows.Forms.DataGridViewCellStyle).Font = CType(b, System.Drawing.Font)
    End Sub
    Friend Sub SetCellStyleForeColor(a As Object, b As Color)
        CType(a, System.Windows.Forms.DataGridViewCellStyle).ForeColor = b
    End Sub
    Friend Function ParseSingleText(a) As Single
        Return ParseFloatOrZero(DirectCast(a, String))
    End Function
    Friend Function GetGridColumnCount(a) As Integer
        Return CType(a, System.Windows.Forms.DataGridView).ColumnCount
    End Function
    Friend Function GetCurrentTime() As DateTime
        Return Now
    End Function
    ''' <summary>
    ''' The result is passed back as Object, so callers cast it to whatever type they expect.
    ''' </summary>
    Friend Function UseCustomAwardForTimesheet(a, b) As Object
        Return _comodMain.UseCustomisedAwardFromTimesheetOrServer(CType(a, clSubmitted), CType(b, ObsaTo.Core.CustomisedAward))
    End Function
    ''' <summary>
    ''' Forwards the owning form, a date and a flag unchanged and returns the result as Object.
    ''' </summary>
    Friend Function ShowDateDialog(a As Object, b As Date, c As Boolean) As Object
        Return App.RosterHelpers.GetSubmittedForPrinting(CType(a, Form), b, c)
    End Function
    Friend Function GetStaffEntryCount(a) As Integer
        Return CType(a, List(Of clStaff.Entry)).Count
    End Function
    Friend Function FindGroupIndex(a, b) As Integer
        Return CType(a, clGroups.clPayGroup).IndexOfGroup(DirectCast(b, String))
    End Function
    Friend Function GetAccrualEntryCount(a) As Integer
        Return CType(a, List(Of clAccruals.clEntry)).Count
    End Function
    Friend Function GetAccrualCount(a) As Integer
        Return CType(a, List(Of clAccruals.clAccrual)).Count
    End Function
    ''' <summary>
    ''' Same pattern as FindGroupIndex: the String argument is the lookup key and the group object
    ''' returns the index it finds.
    ''' </summary>
    Friend Function FindAccrualIndex(a, b) As Integer
        Return CType(a, clGroups.clGroup).IndexOfAccrual(DirectCast(b, String))
    End Function
    Friend Sub SetSubItemText(a, b)
        CType(a, System.Windows.Forms.ListViewItem.ListViewSubItem).Text = DirectCast(b, String)
    End Sub
    Friend Sub SetListViewItemTag(a, b)
        CType(a, System.Windows.Forms.ListViewItem).Tag = b
    End Sub
    Friend Function GetListViewItemTag(a) As Object
        Return CType(a, System.Windows.Forms.ListViewItem).Tag
    End Function
    Friend Sub SetListViewItemText(a, b)
        CType(a, System.Windows.Forms.ListViewItem).Text = DirectCast(b, String)
    End Sub

    ''' <summary>
    ''' Serializable lets the two public fields be written out with the object when a formatter
    ''' serializes it.
    ''' </summary>
    <Serializable()>
    Private Class TextPair
        Public FirstText As String
        Public SecondText As String
        Public Sub New(a As String, b As String)
            Me.FirstText = a
            Me.SecondText = b
        End Sub

        ''' <summary>
        ''' VB string equality treats Nothing as equal to "", so ("A", "") and ("A", Nothing) both
        ''' return "A", while ("A", "B") returns "B".
        ''' </summary>
        Public Function GetPreferredText() As String
            If Me.SecondText = "" Then Return Me.FirstText
            Return Me.SecondText
        End Function
    End Class

End Module
End Namespace
