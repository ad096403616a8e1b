' Passes every roster option unchanged to the base day roster form's constructor, then initializes
' this form's own components.
Imports WelroDex

Namespace App.RosterSelection
Partial Friend Class DayGroupForm
    Inherits ReportLibrary.DayRosterForm

#Region "Roster Options"

    Public Sub New(frm As IRosterCopier,
                   sortbydept As Boolean,
                   departemnt_header As Boolean,
                   subtotal_by_dept As Boolean,
                   lstNames As List(Of String),
                   clS As clSubmitted,
                   Optional dtDateCurrent As Date? = Nothing)
        ' MyBase.New must come first in the constructor, so the base form is built from these
        ' options, including a possibly Nothing date, before InitializeComponent runs.
        MyBase.New(frm, sortbydept, departemnt_header, subtotal_by_dept, lstNames, clS, dtDateCurrent)
        InitializeComponent()
    End Sub

#End Region

End Class
End Namespace
