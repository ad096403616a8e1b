' Form derived from frmDeptSelection that, once the designer controls exist, passes each base list
' view, button and checkbox, paired with its New-prefixed counterpart, to helper routines. Both
' constructors run InitializeComponent before TransferEvents.
Namespace WelroDex
Public Class frmNewLookDeptSelection
    Inherits frmDeptSelection

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TransferEvents()

    End Sub

    Sub New(ByVal DisplayTheseDepartments As List(Of String))
        ' The department list goes to the base constructor before this form's designer setup runs.
        MyBase.New(DisplayTheseDepartments)
        InitializeComponent()
        TransferEvents()
    End Sub

    ''' <summary>
    ''' Must run after InitializeComponent, because it reads the designer-created fields.
    ''' </summary>
    Sub TransferEvents()
        Dim tempListView As ListView
        Dim tempNewListView As NewListView

        tempListView = lvDepts
        tempNewListView = nlvDepts
        AppSettings.ControlHelpers.CopyListViewSettings(tempListView, tempNewListView, True)
        ' The fields are reassigned from the temporaries, so a reference replaced by the helper is
        ' kept.
        Me.nlvDepts = tempNewListView
        lvDepts = tempListView

        Dim tempControl As Control
        Dim tempNewControl As Control

        tempControl = btnOk
        tempNewControl = nlbtnOk
        AppSettings.ControlHelpers.ReplaceControl(tempControl, tempNewControl)
        ' CType throws if the returned control is not a NewButton.
        nlbtnOk = CType(tempNewControl, NewButton)
        btnOk = CType(tempControl, Button)

        tempControl = btnCancel
        tempNewControl = nlbtnCancel
        AppSettings.ControlHelpers.ReplaceControl(tempControl, tempNewControl)
        nlbtnCancel = CType(tempNewControl, NewButton)
        btnCancel = CType(tempControl, Button)

        tempControl = chkSelall
        tempNewControl = nlchkSelall
        AppSettings.ControlHelpers.ReplaceControl(tempControl, tempNewControl)
        nlchkSelall = CType(tempNewControl, NewCheckBox)
        chkSelall = CType(tempControl, CheckBox)

    End Sub

End Class
End Namespace
