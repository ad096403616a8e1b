' Sets the form's size and department panel visibility by sales type, then centers the form on the
' primary screen.
Namespace WelroDex
Partial Public Class frmNewLookSalesSettings
    Inherits frmSalesSettings

    Public Sub HideDeptPanel(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Sets the department panel to the opposite of tcDepts' visibility at the moment the event
        ' fires.
        nlpnlDepts.Visible = Not tcDepts.Visible


    End Sub
    Private Sub HandleEmptyEvent(ByVal a As Object, ByVal b As EventArgs)

    End Sub
    Public Overrides Sub SetSize(ByVal ForType As modEnums.enmSalesType)
        ApplyControlStyle(Me)

        Select Case ForType

            Case modEnums.enmSalesType.BLUIZE
                ' Either the site-level setting or the GarviDex flag shows the panel; the taller
                ' height of 951 makes room for it.
                If _comodFiles.SiteSettings.SiteLevelSalesByDepartment OrElse _comodFiles.GarviDex.SeparateSalesByDepartment Then
                    nlpnlDepts.Visible = True
                    Me.Size = New Size(1173, 951)
                Else
                    nlpnlDepts.Visible = False
                    Me.Size = New Size(1173, 427)
                End If
            ' Any other sales type hides the panel and uses the shorter height of 427.
            Case Else
                nlpnlDepts.Visible = False
                Me.Size = New Size(1173, 427)
        End Select
        ' Centering runs after resizing so that it uses the new size.
        ControlTools.ControlLayout.CenterFormOnPrimaryScreen(Me)
    End Sub

End Class
End Namespace
