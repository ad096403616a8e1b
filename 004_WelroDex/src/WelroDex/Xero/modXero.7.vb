' Drives a hosted WebBrowser page during Xero sign-in. A modal dialog collects a code from the
' user, the code is written into the page's form, and matching page controls are then clicked to
' continue. The shared fields _elapsedTimer, _retryCount, _callbackUrl and _authFailed tie this
' part of the module to the rest of it. The timer is paused while the dialog is open, and
' _authFailed is set after each completed pass so the next pass shows the dialog in its failed
' state.
Imports clAccess = WelroDex.clGlobalSettings.clAccess
Imports clComputerWL = WelroDex.clGlobalSettings.clComputerWL
Imports clCustomer = WelroDex.clGlobalSettings.clCustomer
Imports clCustomerCompany = WelroDex.clGlobalSettings.clCustomer.clCustomerCompany
Imports clCustomerCompanyLocation = WelroDex.clGlobalSettings.clCustomer.clCustomerCompany.clLocation
Imports clCustomerLocation = WelroDex.clGlobalSettings.clCustomer.clLocation
Imports clEmployee = WelroDex.clEmployees.clEmployee
Imports clGlobalSettings = WelroDex.clGlobalSettings
Imports clLeaveAccrualRatesForAllCustomers = WelroDex.clGlobalSettings.clLeaveAccrualRatesForAllCustomers
Imports clStaff = WelroDex.clGlobalSettings.clStaff
Imports clSystemImageDisplay = WelroDex.clGlobalSettings.clSystemImageDisplay

Imports enmPayrollFormat = WelroDex.modEnums.enmPayrollFormat

Namespace WelroDex.Xero
    Partial Public Module modXero

        ''' <summary>
        ''' Owner window for the modal auth dialog; ShowDialog is passed this value.
        ''' </summary>
        Private mainForm As Form

        ''' <summary>
        ''' Hands the text to the page's own setClipboardText script function as its single
        ''' argument, so the page must be loaded and define that function.
        ''' </summary>
        Private Sub RunBrowserScript(ByVal text As String, ByVal browser As WebBrowser)
            Dim v(0) As Object : v(0) = text
            browser.Document.InvokeScript("setClipboardText", v)
        End Sub


        ''' <summary>
        ''' Returns False only when the user cancels the dialog and True otherwise, even if no
        ''' matching element or link was found.
        ''' </summary>
        Private Function CheckXML(ByRef m_Browser As WebBrowser) As Boolean

            CheckXML = False
            Dim retAuthCode As String

            Dim elem As HtmlElement

            Dim p As HtmlElement
            Dim xv As String

            Dim link As HtmlElement

            ' Paused so the time spent waiting on the user is not counted while the modal dialog
            ' is open.
            Call _elapsedTimer.Stop()

            Using frm As New frmXeroAuth

            frm.Text = StringResources2.StringTable.GetMessageText(296504)
            frm.Incorrect = _authFailed
            frm.Authorisation = False

            frm.Label1.Text = "Checking Acknowledgement Form"
            frm.Size = New Size(frm.Width + 50, frm.Height + 50)

            frm.chkStayAuthed.Visible = Not _authFailed
            frm.ShowDialog(mainForm)

            ' A cancel gives back one retry and resets the callback URL before returning.
            If frm.retCancelled Then ' User clicked the Cancel Button
                Call _elapsedTimer.Start()
                _retryCount -= 1
                _callbackUrl = StringResources2.StringTable.GetMessageText(296574)
                CheckXML = False
                Exit Function
            End If

            Call _elapsedTimer.Start()

            ' The first element whose name or attribute value matches receives the code typed in
            ' the dialog; later matches are left alone.
            For Each elem In m_Browser.Document.GetElementsByTagName(StringResources2.StringTable.GetMessageText(296736))

                elem.GetAttribute(StringResources2.StringTable.GetMessageText(184690))
                retAuthCode = elem.GetAttribute(StringResources2.StringTable.GetMessageText(296750))

                If elem.Name = StringResources2.StringTable.GetMessageText(296788) OrElse (retAuthCode IsNot Nothing AndAlso retAuthCode = StringResources2.StringTable.GetMessageText(296822)) Then
                    elem.SetAttribute(StringResources2.StringTable.GetMessageText(26234), frm.retAuthCode)
                    Exit For
                End If

            Next

            ' The stay-signed-in control can be clicked only on a pass where the checkbox was
            ' visible, that is, before any failure was recorded.
            If Not _authFailed Then
                If frm.chkStayAuthed.Checked Then

                    For Each p In m_Browser.Document.GetElementsByTagName(StringResources2.StringTable.GetMessageText(296736))

                        xv = p.GetAttribute(StringResources2.StringTable.GetMessageText(296750))

                        If p.Name = StringResources2.StringTable.GetMessageText(296880) OrElse (xv IsNot Nothing AndAlso xv = StringResources2.StringTable.GetMessageText(296904)) Then
                            p.InvokeMember("Click")
                            Exit For
                        End If

                    Next

                End If
            End If
            End Using

            ' Clicks the first link whose text matches any of three captions, moving the page on.
            For Each link In m_Browser.Document.GetElementsByTagName(StringResources2.StringTable.GetMessageText(188440))

                If link.InnerText = StringResources2.StringTable.GetMessageText(188550) Then
                    link.InvokeMember("Click")
                    Exit For
                ElseIf link.InnerText = StringResources2.StringTable.GetMessageText(252502) Then
                    link.InvokeMember("Click")
                    Exit For
                ElseIf link.InnerText = StringResources2.StringTable.GetMessageText(296968) Then
                    link.InvokeMember("Click")
                    Exit For
                End If

            Next

            ' Records that a code has been submitted, so a later call shows the dialog as
            ' incorrect and hides the checkbox.
            _authFailed = True

            CheckXML = True

        End Function

    End Module


End Namespace
