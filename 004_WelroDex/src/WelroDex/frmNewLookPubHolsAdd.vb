Namespace WelroDex
''' <summary>
''' The designer half inherits frmPubHolsAdd and restyles it; this opens it for a parent list and
''' a first date, as the classic dialog is opened.
''' </summary>
Public Class frmNewLookPubHolsAdd

    Public Sub New(ByVal ParentForm As frmPubHols, ByVal InitialDate As Date)
        MyBase.New()

        InitializeComponent()

        Initialise(ParentForm, InitialDate)
    End Sub

End Class
End Namespace
