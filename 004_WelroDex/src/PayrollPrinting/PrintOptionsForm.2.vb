' Swaps the form's designer controls for replacement panels, buttons, check boxes, a checked list
' box and radio buttons, and keeps a title bar caption matching the form's text. BuildLayout
' handles each old and new pair the same way: it copies both fields into shared locals, passes
' them to ControlHelpers.ReplaceControl, then casts both locals back into the fields. The casts
' mean any control the helper leaves in either local becomes the field's value, so later code
' should read whichever field BuildLayout wrote. ApplyLayout then sizes the form and shows or
' hides pnldepts based on department data.
#Region "Imports"

Imports System
Imports System.Math
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports AppSettings
Imports WelroDex

#End Region

Namespace PayrollPrinting

    Partial Friend Class PrintOptionsForm
        Inherits RosterPrinting.RosterPrintForm

#Region "Functions"

        ''' <summary>
        ''' Each replacement follows the same copy, replace and write-back sequence, so a new pair
        ''' is added by repeating that block with the matching concrete types.
        ''' </summary>
        Public Sub BuildLayout()
            ' These two locals are reused for every pair, so each block must reload both before
            ' calling the helper.
            Dim oldControl As Control
            Dim newControl As Control

            oldControl = pnlcolors
            newControl = nlPnlColors
            ' The helper receives both controls together. Any reassignment it makes through these
            ' variables is picked up by the casts that follow.
            ControlHelpers.ReplaceControl(oldControl, newControl)
            ' DirectCast needs the local to still hold a Panel here. Any other control type throws
            ' InvalidCastException, while Nothing passes through unchanged.
            nlPnlColors = DirectCast(newControl, Panel)
            pnlcolors = DirectCast(oldControl, Panel)

            oldControl = pnlsepdepts
            newControl = nlpnldeptPerPage
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlpnldeptPerPage = DirectCast(newControl, Panel)
            pnlsepdepts = DirectCast(oldControl, Panel)

            oldControl = pnldepts
            newControl = DepartmentsPanel
            ControlHelpers.ReplaceControl(oldControl, newControl)
            DepartmentsPanel = DirectCast(newControl, Panel)
            pnldepts = DirectCast(oldControl, Panel)

            oldControl = pnlFilters
            newControl = nlpnlFilters
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlpnlFilters = DirectCast(newControl, Panel)
            pnlFilters = DirectCast(oldControl, Panel)

            oldControl = pnlPays
            newControl = PaysPanel
            ControlHelpers.ReplaceControl(oldControl, newControl)
            PaysPanel = DirectCast(newControl, Panel)
            pnlPays = DirectCast(oldControl, Panel)

            oldControl = pnlhidenames
            newControl = nlpnlhidenames
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlpnlhidenames = DirectCast(newControl, Panel)
            pnlhidenames = DirectCast(oldControl, Panel)

            oldControl = pnlstandard
            newControl = StandardPanel
            ControlHelpers.ReplaceControl(oldControl, newControl)
            StandardPanel = DirectCast(newControl, Panel)
            pnlstandard = DirectCast(oldControl, Panel)

            oldControl = pnlcompact
            newControl = nlpnlCompact
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlpnlCompact = DirectCast(newControl, Panel)
            pnlcompact = DirectCast(oldControl, Panel)

            oldControl = pnlmanagement
            newControl = nlpnlManagement
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlpnlManagement = DirectCast(newControl, Panel)
            pnlmanagement = DirectCast(oldControl, Panel)

            ' From here on, the new fields are typed as NewButton and the old ones as Button. Each
            ' cast must match the field's declared type, or the assignment fails at run time.
            oldControl = btnClose
            newControl = nlbtnClose
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlbtnClose = DirectCast(newControl, NewButton)
            btnClose = DirectCast(oldControl, Button)

            oldControl = btnExport
            newControl = nlbtnExport
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlbtnExport = DirectCast(newControl, NewButton)
            btnExport = DirectCast(oldControl, Button)

            oldControl = btnPrint
            newControl = nlbtnPrint
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlbtnPrint = DirectCast(newControl, NewButton)
            btnPrint = DirectCast(oldControl, Button)

            oldControl = btnPageSetup
            newControl = nlbtnPageSetup
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlbtnPageSetup = DirectCast(newControl, NewButton)
            btnPageSetup = DirectCast(oldControl, Button)

            oldControl = btnPreview
            newControl = nlbtnPreview
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlbtnPreview = DirectCast(newControl, NewButton)
            btnPreview = DirectCast(oldControl, Button)

            oldControl = butScrnPrint
            newControl = nlbutScrnPrint
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlbutScrnPrint = DirectCast(newControl, NewButton)
            butScrnPrint = DirectCast(oldControl, Button)

            oldControl = btnPrintByEmployee
            newControl = nlbtnPrintByEmployee
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlbtnPrintByEmployee = DirectCast(newControl, NewButton)
            btnPrintByEmployee = DirectCast(oldControl, Button)

            ' Check boxes use NewCheckBox for the new field and CheckBox for the old one, with the
            ' same write-back rule.
            oldControl = chkDepartmentPerPage
            newControl = nlchkDepartmentPerPage
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlchkDepartmentPerPage = DirectCast(newControl, NewCheckBox)
            chkDepartmentPerPage = DirectCast(oldControl, CheckBox)

            ' This pair is the only list control, so its casts use NewCheckedListBox and
            ' CheckedListBox.
            oldControl = chkDepartmentsList
            newControl = nlchkDepartmentsList
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlchkDepartmentsList = DirectCast(newControl, NewCheckedListBox)
            chkDepartmentsList = DirectCast(oldControl, CheckedListBox)

            oldControl = chkOnlyInclude
            newControl = nlchkOnlyInclude
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlchkOnlyInclude = DirectCast(newControl, NewCheckBox)
            chkOnlyInclude = DirectCast(oldControl, CheckBox)

            oldControl = chkPrintColours
            newControl = nlchkPrintColours
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlchkPrintColours = DirectCast(newControl, NewCheckBox)
            chkPrintColours = DirectCast(oldControl, CheckBox)

            oldControl = chkPrintNames
            newControl = nlchkPrintNames
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlchkPrintNames = DirectCast(newControl, NewCheckBox)
            chkPrintNames = DirectCast(oldControl, CheckBox)

            oldControl = chkSelectAll
            newControl = nlchkSelectAll
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlchkSelectAll = DirectCast(newControl, NewCheckBox)
            chkSelectAll = DirectCast(oldControl, CheckBox)

            ' The last five pairs are radio buttons, cast to NewRadioButton and RadioButton.
            oldControl = radCompact
            newControl = nlradCompact
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlradCompact = DirectCast(newControl, NewRadioButton)
            radCompact = DirectCast(oldControl, RadioButton)

            oldControl = radManagement
            newControl = nlradManagement
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlradManagement = DirectCast(newControl, NewRadioButton)
            radManagement = DirectCast(oldControl, RadioButton)

            oldControl = radStandard
            newControl = nlradstandard
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlradstandard = DirectCast(newControl, NewRadioButton)
            radStandard = DirectCast(oldControl, RadioButton)

            oldControl = radShowHours
            newControl = nlradShowHours
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlradShowHours = DirectCast(newControl, NewRadioButton)
            radShowHours = DirectCast(oldControl, RadioButton)

            oldControl = radShowTimes
            newControl = nlradShowTimes
            ControlHelpers.ReplaceControl(oldControl, newControl)
            nlradShowTimes = DirectCast(newControl, NewRadioButton)
            radShowTimes = DirectCast(oldControl, RadioButton)

            ' The handler is attached only after every swap is done. Each further call to
            ' BuildLayout attaches it again, so OnTextChanged would then run once per call
            ' whenever the text changes.
            AddHandler Me.TextChanged, AddressOf OnTextChanged
        End Sub

        ''' <summary>
        ''' The two-argument signature does not replace the base OnTextChanged(EventArgs) method; it
        ''' sits beside it as an overload. Here it copies the current form caption to nlTitleBar
        ''' whenever TextChanged fires.
        ''' </summary>
        Public Overloads Sub OnTextChanged(ByVal sender As Object, ByVal e As EventArgs)
            nlTitleBar.Text = Me.Text
        End Sub

        ''' <summary>
        ''' This method has an event-handler signature and reads nlTitleBar, pnldepts and pnlPays.
        ''' It therefore expects BuildLayout to have already settled those fields.
        ''' </summary>
        Private Sub ApplyLayout(ByVal sender As Object, ByVal e As EventArgs)
            ' Setting the caption here as well keeps the title bar correct even when the text was
            ' set before the TextChanged handler was attached.
            nlTitleBar.Text = Me.Text

            ' AndAlso stops evaluation at the first false test, so Count is never read when
            ' Departments is Nothing. For example, with three departments and ShowAllDepartments
            ' True, pnldepts is shown and the form becomes 845 by 548.
            If _comodFiles.GarviDex.Departments IsNot Nothing AndAlso _comodFiles.GarviDex.Departments.Count > 0 AndAlso ShowAllDepartments Then
                pnldepts.Visible = True
                Me.Width = 845
                Me.Height = 548
            ElseIf pnlPays.Visible Then
                pnldepts.Visible = False
                ' Setting Size to MinimumSize gives the smallest size the form allows, so no
                ' further clamping is needed.
                Me.Size = Me.MinimumSize
            Else
                pnldepts.Visible = False
                Me.Size = Me.MinimumSize
            End If
        End Sub

#End Region

    End Class

End Namespace
