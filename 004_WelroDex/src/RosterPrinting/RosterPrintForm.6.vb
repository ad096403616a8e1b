' Turns a range of roster pages into bitmaps collected in _pageImages, then shows them in a
' maximized print preview. When a capture is already in progress, it pages through live form
' controls. Otherwise it drives RosterApi through late-bound property calls. In landscape mode,
' each page also adds one entry to DeptNames, EmployeeNames and SelectedDepts, so those lists stay
' in step with the images. Afterwards the first page is selected again, and the print document
' from GetPrintOptions gets its orientation.
#Region "Imported Namespaces"
#End Region ' Imported Namespaces
Namespace RosterPrinting
Partial Friend Class RosterPrintForm
    Inherits System.Windows.Forms.Form

#Region "Class Variables"
#End Region

#Region "Controls"
#End Region

#Region "Form Events"

#End Region ' Form Events

#Region "Functions"
    ''' <summary>
    ''' startrow is inclusive and endrow is exclusive, so startrow 2 and endrow 5 capture rows 2, 3
    ''' and 4. If endrow is not greater than startrow, no page is captured, but the preview still
    ''' opens.
    ''' </summary>
    Private Sub doprint(ByVal startrow As Integer, ByVal endrow As Integer)
        Dim prr As String
        prr = ""
        ' Each call starts a new image list, but the name lists are only appended to here and are
        ' never cleared.
        _pageImages = New List(Of Bitmap)
        Dim landscape As Boolean
        Dim prt As Object
        Dim counter As Integer
        Dim tr As Bitmap

        If AppSettings.ControlHelpers.CaptureInProgress Then
            Dim pagectrl As Control
            pagectrl = CType(PendingState, Control)
            Dim pages As ClientControls.ButtonListPanel
            ' The search includes all child controls and takes the first match, so this throws if
            ' no control is found.
            pages = CType(pagectrl.Controls.Find(StringTable.StringTable.GetMessageText(783784), True)(0), ClientControls.ButtonListPanel)

            For counter = startrow To endrow - 1
                ' The first row is captured as currently shown, without switching pages.
                If counter > startrow Then
                    pages.ShowPage(False, counter)
                End If

                If IsLandscape2 Then
                    Dim editor As RosterForms2.RosterEditor
                    editor = CType(PendingState, RosterForms2.RosterEditor)
                    tr = CaptureControl(GetRosterPanel(editor))
                    DeptNames.Add(pages(False))
                    EmployeeNames.Add(CType(editor.nlbHoursRostered, Label).Text)
                    ' In multi-page mode prr is never assigned in this branch, so every
                    ' SelectedDepts entry stays empty.
                    If Not IsMultiPage Then
                        prr = CStr(GetLabelText(GetCostLabel(editor)))
                    End If
                    SelectedDepts.Add(prr)
                Else
                    tr = CaptureControl(pagectrl)
                End If
                _pageImages.Add(tr)
            Next

            ' Puts the page panel back on the starting row once all pages have been captured.
            pages.SelectedIndex = startrow
        Else
            prt = RosterApi

            For counter = startrow To endrow - 1
                If counter > startrow Then
                    ' Late-bound step that sets one property of a sub-object of RosterApi to the
                    ' item at index counter, which moves it to that row before capture.
                    CallByName(CallByName(prt, StringTable.StringTable.GetMessageText(28388), CallType.Get),
                               StringTable.StringTable.GetMessageText(784136), CallType.Let,
                               CallByName(CallByName(prt, StringTable.StringTable.GetMessageText(28388), CallType.Get),
                                          StringTable.StringTable.GetMessageText(28410), CallType.Get, counter))
                End If

                If IsLandscape2 Then
                    tr = CaptureControl(CallByName(CallByName(prt, StringTable.StringTable.GetMessageText(28388), CallType.Get),
                                                   StringTable.StringTable.GetMessageText(784136), CallType.Get))
                    DeptNames.Add(CStr(CallByName(CallByName(CallByName(prt, StringTable.StringTable.GetMessageText(28388), CallType.Get),
                                                             StringTable.StringTable.GetMessageText(784136), CallType.Get),
                                                  StringTable.StringTable.GetMessageText(32438), CallType.Get)))
                    EmployeeNames.Add(CStr(CallByName(CallByName(prt, StringTable.StringTable.GetMessageText(619946), CallType.Get),
                                                      StringTable.StringTable.GetMessageText(32438), CallType.Get)))
                    ' Adds an empty string when the flag is false, so SelectedDepts still gains
                    ' exactly one entry per page.
                    If CBool(CallByName(CallByName(prt, StringTable.StringTable.GetMessageText(619918), CallType.Get),
                                        StringTable.StringTable.GetMessageText(29592), CallType.Get)) Then
                        prr = CStr(CallByName(CallByName(prt, StringTable.StringTable.GetMessageText(619918), CallType.Get),
                                              StringTable.StringTable.GetMessageText(32438), CallType.Get))
                    Else
                        prr = ""
                    End If
                    SelectedDepts.Add(prr)
                Else
                    tr = CaptureControl(prt)
                End If
                _pageImages.Add(tr)
            Next

            ' Resets the API's current item back to startrow, as the control branch does.
            CallByName(CallByName(prt, StringTable.StringTable.GetMessageText(28388), CallType.Get),
                       StringTable.StringTable.GetMessageText(784136), CallType.Let,
                       CallByName(CallByName(prt, StringTable.StringTable.GetMessageText(28388), CallType.Get),
                                  StringTable.StringTable.GetMessageText(28410), CallType.Get, startrow))
        End If

        Dim pd As New WelroDex.GoodPrintPreviewDialog
        ' Orientation defaults to landscape and is asked of the user only in landscape mode, where
        ' answering No gives portrait.
        landscape = True
        If IsLandscape2 Then
            landscape = MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(784162), MsgBoxStyle.YesNo, StringTable.StringTable.GetMessageText(784280)) = DialogResult.Yes
        End If

        pd.Document = CType(GetPrintOptions(Me), System.Drawing.Printing.PrintDocument)
        pd.Document.DefaultPageSettings.Landscape = landscape
        pd.WindowState = FormWindowState.Maximized
        pd.ShowDialog(Me)
        ' ShowDialog is modal, so the preview is disposed only after the user closes it.
        pd.Dispose()

    End Sub

    ''' <summary>
    ''' Casts target to Control and renders it at its full Width and Height, so an 800 by 600
    ''' control gives an 800 by 600 bitmap. The caller owns the returned bitmap.
    ''' </summary>
    Private Function CaptureControl(ByVal target As Object) As Bitmap
        Dim ctrl As Control
        ctrl = target
        Dim bmp As New System.Drawing.Bitmap(ctrl.Width, ctrl.Height)
        ctrl.DrawToBitmap(bmp, ctrl.ClientRectangle)
        Return bmp

    End Function

#End Region ' Functions

End Class
End Namespace
