' Fills the selector nssMain with up to three headings and moves its current value between them.
' The constructor picks the headings and sets _isInitializing from the payroll format. The change
' handler steps forward through the headings and the reset handler steps back, and both skip the
' middle heading when the flag is True.
Namespace WelroDex
Partial Public Class frmNewLookImportStaff_API
    Inherits WelroDex.frmImportStaff_API

    Public Sub New(ByVal RunningParallel As Boolean, ByVal GarvidexSettings As clGarviDexSettings, ByVal Mappings As clGlobalSettings.MyobSettings)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitializeNewLookControls()

        'Add any initialization after the InitializeComponent() call.
        Dim Headings As New List(Of String)
        Headings.Add(CStr(ResolveFormattedValue(288828)))
        ' The middle heading is added only when UsingXero returns False, so the list holds two or
        ' three entries.
        If UsingXero(RunningParallel) = False Then
            Headings.Add(CStr(ResolveFormattedValue(874764)))
        End If
        Headings.Add(StringResources2.StringTable.GetMessageText(323864))

        'NOTE: Only allow them to perform the ImportStaff Function if they are on a Payroll Format in the ImportStaff_API class
        Select Case GarvidexSettings.PayrollFormat
            ' Each listed format sets _isInitializing to True, and a format not listed leaves the
            ' flag as it was.
            Case modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE, modEnums.enmPayrollFormat.RECKON_HOSTED, modEnums.enmPayrollFormat.KEYPAY,
                 modEnums.enmPayrollFormat.PAYROLL_HERO, modEnums.enmPayrollFormat.SMARTPAY,
                 modEnums.enmPayrollFormat.PAYAUTOMATE_MACH1
                _isInitializing = True
            Case modEnums.enmPayrollFormat.XERO_API, modEnums.enmPayrollFormat.XERO_RAAS, modEnums.enmPayrollFormat.HR3
                _isInitializing = True
            Case modEnums.enmPayrollFormat.F1,
                 modEnums.enmPayrollFormat.REALTIME
                _isInitializing = True
            Case modEnums.enmPayrollFormat.MYOB_CLOUD,
                 modEnums.enmPayrollFormat.PAY_GLIDE, modEnums.enmPayrollFormat.PAY_TO_GO,
                 modEnums.enmPayrollFormat.PAYDAY_FILLER
                _isInitializing = True
        End Select

        Me.RunningParallel = RunningParallel
        Me.GarvidexSettings = GarvidexSettings
        Me.Mappings = Mappings
        Me.nssMain.SetItems(Headings)
    End Sub

    Private Sub OnSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Select Case CStr(nssMain(False))
            ' For a forward step, the first heading goes to the third when _isInitializing is True
            ' and to the second otherwise, and the second goes to the third.
            Case CStr(ResolveFormattedValue(288828))
                If _isInitializing Then
                    nssMain(False) = CStr(ResolveFormattedValue(323864))
                Else
                    nssMain(False) = CStr(ResolveFormattedValue(874764))
                End If
            Case CStr(ResolveFormattedValue(874764))
                nssMain(False) = StringResources2.StringTable.GetMessageText(323864)
        End Select
    End Sub

    Private Sub OnSelectionReset(ByVal sender As Object, ByVal e As System.EventArgs)
        ' For a backward step, the second heading goes to the first, and the third goes to the
        ' first when _isInitializing is True and to the second otherwise.
        Select Case CStr(nssMain(False))
            Case StringResources2.StringTable.GetMessageText(874764)
                nssMain(False) = CStr(ResolveFormattedValue(288828))
            Case CStr(ResolveFormattedValue(323864))
                If _isInitializing Then
                    nssMain(False) = StringResources2.StringTable.GetMessageText(288828)
                Else
                    nssMain(False) = StringResources2.StringTable.GetMessageText(874764)
                End If
        End Select
    End Sub

End Class
End Namespace
