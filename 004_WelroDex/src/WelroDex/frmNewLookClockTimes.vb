' Builds a restyled clock-times admin form by taking the inherited frmAdminClock layout and
' pairing each standard date picker, button and list view with its New-prefixed counterpart. The
' constructor runs the designer setup first, so both sets of controls exist before any pairing
' happens. Each pairing goes through an AppSettings.ControlHelpers call, and both locals are then
' stored back into their fields.
Namespace WelroDex
Partial Public Class frmNewLookClockTimes
    Inherits frmAdminClock

    Public Sub New()
        Dim controlA As Control
        Dim controlB As Control
        Dim oldList As ListView
        Dim newList As NewListView

        InitializeComponent()

        controlA = dtpDate
        controlB = Me.ndtDate
        ' The A/B local names switch roles from pair to pair. Every ReplaceControl call, however,
        ' passes the original control first and its replacement second.
        AppSettings.ControlHelpers.ReplaceControl(controlA, controlB)
        ' Both locals are cast back into their fields after the call, so the fields keep whatever
        ' the helper leaves in those variables.
        Me.ndtDate = CType(controlB, NewDateTimePicker)
        dtpDate = CType(controlA, DateTimePicker)

        controlB = btnPrevDay
        controlA = Me.nbtPrevDay
        AppSettings.ControlHelpers.ReplaceControl(controlB, controlA)
        Me.nbtPrevDay = CType(controlA, NewButton)
        btnPrevDay = CType(controlB, Button)

        controlA = btnNextDay
        controlB = Me.nbtNextDay
        AppSettings.ControlHelpers.ReplaceControl(controlA, controlB)
        Me.nbtNextDay = CType(controlB, NewButton)
        btnNextDay = CType(controlA, Button)

        controlB = btnToday
        controlA = Me.nbtToday
        AppSettings.ControlHelpers.ReplaceControl(controlB, controlA)
        Me.nbtToday = CType(controlA, NewButton)
        btnToday = CType(controlB, Button)

        oldList = lvwClock
        newList = Me.nlvClock
        ' The list view is not swapped with ReplaceControl. Its settings are copied onto the new
        ' list instead.
        AppSettings.ControlHelpers.CopyListViewSettings(oldList, newList, True)
        Me.nlvClock = newList
        lvwClock = oldList

        controlA = btnPrint
        controlB = Me.nbtPrint
        AppSettings.ControlHelpers.ReplaceControl(controlA, controlB)
        Me.nbtPrint = CType(controlB, NewButton)
        btnPrint = CType(controlA, Button)

        controlB = btnCreate
        controlA = Me.nbtCreate
        AppSettings.ControlHelpers.ReplaceControl(controlB, controlA)
        Me.nbtCreate = CType(controlA, NewButton)
        btnCreate = CType(controlB, Button)

        controlA = btnDelete
        controlB = Me.nbtDelete
        AppSettings.ControlHelpers.ReplaceControl(controlA, controlB)
        Me.nbtDelete = CType(controlB, NewButton)
        btnDelete = CType(controlA, Button)

        controlB = btnEdit
        controlA = Me.nbtEdit
        AppSettings.ControlHelpers.ReplaceControl(controlB, controlA)
        Me.nbtEdit = CType(controlA, NewButton)
        btnEdit = CType(controlB, Button)

        ' The Close button is paired with nbtDone, not with a Close-named counterpart.
        controlA = btnClose
        controlB = Me.nbtDone
        AppSettings.ControlHelpers.ReplaceControl(controlA, controlB)
        Me.nbtDone = CType(controlB, NewButton)
        btnClose = CType(controlA, Button)

        controlB = btnImport
        controlA = Me.nbtImport
        AppSettings.ControlHelpers.ReplaceControl(controlB, controlA)
        Me.nbtImport = CType(controlA, NewButton)
        btnImport = CType(controlB, Button)

        ' This runs after the list settings copy.
        Me.nlvClock.OverrideNewLookColor = True

    End Sub

End Class
End Namespace
