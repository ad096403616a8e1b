' Sets up a form's constructor: the designer builds the controls first, then each designer
' ListView and Button is paired with a NewListView or NewButton through shared helper calls, and
' the parallel-run flag, payroll format and settings object are kept in fields.
Namespace WelroDex
Public Class frmNewLookStoreMap

    ''' <summary>
    ''' InitializeComponent must run first because every pairing below reads designer-created
    ''' fields.
    ''' </summary>
    Sub New(ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings)

        ' This call is required by the designer.
        InitializeComponent()

        Dim nlv As ListView, nlvInherited As NewListView

        'Inherit the properties of the original ListView (or else new controls will be made from the contents of the InitializeComponent sub
        nlv = Me.lvwMap
        nlvInherited = Me.nlvMain
        AppSettings.ControlHelpers.CopyListViewSettings(nlv, nlvInherited, True)
        ' Both locals are written back to the fields, so if the helper replaced either reference,
        ' the form keeps the result.
        Me.nlvMain = nlvInherited
        Me.lvwMap = nlv

        Dim b As Control, b2 As Control

        ' Each pair uses the same steps: load both controls into Control locals, call
        ' ReplaceControl, then cast each back into its typed field, where a mismatched type makes
        ' CType throw InvalidCastException.
        b = Me.btnAdd
        b2 = Me.nbtCreate

        AppSettings.ControlHelpers.ReplaceControl(b, b2)
        Me.nbtCreate = CType(b2, NewButton)
        Me.btnAdd = CType(b, Button)

        b = Me.btnEdit
        b2 = Me.nbtEdit

        AppSettings.ControlHelpers.ReplaceControl(b, b2)
        Me.nbtEdit = CType(b2, NewButton)
        Me.btnEdit = CType(b, Button)

        b = Me.btnDelete
        b2 = Me.nbtDelete

        AppSettings.ControlHelpers.ReplaceControl(b, b2)
        Me.nbtDelete = CType(b2, NewButton)
        Me.btnDelete = CType(b, Button)

        b = Me.btnOK
        b2 = Me.nbtDone

        AppSettings.ControlHelpers.ReplaceControl(b, b2)
        Me.nbtDone = CType(b2, NewButton)
        Me.btnOK = CType(b, Button)

        b = Me.btnCancel
        b2 = Me.nbtCancel

        AppSettings.ControlHelpers.ReplaceControl(b, b2)
        Me.nbtCancel = CType(b2, NewButton)
        Me.btnCancel = CType(b, Button)

        ' The constructor only stores these values and does nothing else with them.
        Me.RunningParallel = RunningParallel
        Me.PayrollFormat = PayrollFormat
        Me.Mappings = Mappings

    End Sub
End Class
End Namespace
