' Sends a message composed on the form to every staff grid row whose flag column is set, either as
' one email per row or as one shared email sent to the sender with every recipient in BCC.
' Sendemails totals the attachment sizes in _attachmentPaths, runs two size limits, and builds the
' list of EmailMessage objects from the flagged rows. It then asks the user to confirm the
' recipient count and hands the whole list to one Send call. It reports the outcome and finally
' calls InitialiseMessageCentre.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmNewLookMessageCentre
    Inherits System.Windows.Forms.Form

    Public Sub Sendemails()
        Dim MultipleEmails As List(Of EmailMessage)
        Dim FromAddr As String
        Dim Subject As String
        Dim blnAttachmentsFound As Boolean
        Dim TotalFilesize As Single
        Dim ccText As String
        Dim bccText As String
        Dim SingleEmail As EmailMessage
        Dim useBcc As Boolean
        Dim blnFileFound As Boolean
        Dim LocalRecCount As Integer
        Dim recipientCount As Integer
        Dim blnConfirmed As Boolean
        Dim failedCount As Integer
        Dim ToEmailAddr As String
        Dim sValue As String
        Dim sCheckMessage As String
        Dim strMessage As String
        Dim errorText As String

        MultipleEmails = New List(Of EmailMessage)
        FromAddr = CStr(TrimText(GetNewTextBoxText(GetFromEmailTextBox(Me))))
        Subject = CStr(GetNewTextBoxText(GetEmailSubjectTextBox(Me)))
        blnAttachmentsFound = False
        TotalFilesize = 0
        ccText = ""
        bccText = ""
        SingleEmail = Nothing
        ' Checking rdSingleEmail selects one email per row; otherwise all rows share one BCC
        ' email.
        useBcc = Not rdSingleEmail.Checked
        blnFileFound = False

        For Each filePath As String In _attachmentPaths
            ' File lengths are divided by 1,000,000, so TotalFilesize is in megabytes, e.g.
            ' 400,000 + 700,000 bytes gives 1.1 and fails the check below.
            TotalFilesize = TotalFilesize + GetFileLength(GetFileInfoAt(GetFileSystem(GetPlaceholderImage()), filePath)) / 1000000
        Next

        If TotalFilesize > 1 Then
            Dim sizeMessage As String = CStr(GetStringResource(890212))
            sizeMessage = CStr(ConcatTwoStrings(sizeMessage, GetStringResource(890298)))
            Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, sizeMessage, MsgBoxStyle.OkOnly, Nothing)
            Return
        End If

        LocalRecCount = CountRows(Global.GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(nlGrdStaff, CStr(GetStringResource(320574)), True))

        If Not useBcc Then
            ' Only the per-row mode multiplies size by recipients, since each email carries its
            ' own copy of the attachments, e.g. 60 rows × 0.9 MB = 54 stops the send.
            If Not (LocalRecCount * TotalFilesize <= 50) Then
                strMessage = Global.StringTable.StringTable.GetMessageText(890476)
                strMessage &= CStr(GetStringResource(890592))
                Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, strMessage, MsgBoxStyle.OkOnly, Nothing)
                Return
            End If
        End If

        For Each row As C1.Win.C1FlexGrid.Row In Global.GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(nlGrdStaff, CStr(GetStringResource(320574)), True)

            ToEmailAddr = CStr(GetRowValue(row, GetStringResource(101256)))
            sValue = CStr(GetRowValue(row, GetStringResource(25410)))

            ' The same message text replaces all three resource tokens in the body.
            Dim messageBody As String = CStr(GetTextBoxText(GetMessageBodyTextBox(Me))).Replace(CStr(GetStringResource(4824)), Global.StringTable.StringTable.GetMessageText(12504)).Replace(CStr(GetStringResource(12150)), Global.StringTable.StringTable.GetMessageText(12504)).Replace(CStr(GetStringResource(30332)), Global.StringTable.StringTable.GetMessageText(12504))
            Dim rowEmail As EmailMessage = Nothing

            If Not useBcc Then
                ' Per-row emails get a prefix built from the row's second column value.
                messageBody = Global.StringTable.StringTable.GetMessageText(71492) & sValue & CStr(GetStringResource(890698)) & messageBody
                ' The read-receipt address is the sender when the checkbox is ticked, otherwise
                ' empty.
                rowEmail = New EmailMessage(FromAddr, ToEmailAddr, Subject, messageBody, ccText, bccText, CStr(ToStringValue(IIf(IsCheckBoxChecked(GetReadReceiptCheckBox(Me)), FromAddr, ""))), False)
            Else
                If SingleEmail Is Nothing Then
                    ' The shared email is created on the first flagged row and addressed to the
                    ' sender, with real recipients added to BCC.
                    SingleEmail = New EmailMessage(FromAddr, FromAddr, Subject, messageBody, ccText, bccText, CStr(ToStringValue(ChooseValue(IsCheckBoxChecked(GetReadReceiptCheckBox(Me)), FromAddr, ""))), False)
                End If
                SingleEmail.BCC.Add(ToEmailAddr)
                rowEmail = SingleEmail
            End If

            ' Resetting the flag per row makes every individual email get its own attachments; in
            ' BCC mode it stays set, so the shared email gets them only once.
            If Not useBcc Then
                blnFileFound = False
            End If

            If GetStringListCount(_attachmentPaths) > 0 Then
                If Not blnFileFound Then
                    ' This loop reuses sValue, overwriting the row value, which is read again on
                    ' the next row.
                    For Each sValue In _attachmentPaths
                        Dim attachment As New EmailMessage.Attachment(sValue)
                        rowEmail.Attachments.Add(attachment)
                        blnFileFound = True
                    Next
                    blnAttachmentsFound = True
                End If
            End If

            If useBcc Then
                ' The shared email is added to the list only once, however many rows there are.
                If CountEmailMessages(MultipleEmails) = 0 Then
                    MultipleEmails.Add(rowEmail)
                End If
            Else
                MultipleEmails.Add(rowEmail)
            End If

        Next

        recipientCount = 0
        ' The count is taken again from the grid that GetStaffGrid returns.
        recipientCount = CountRows(Global.GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(CType(GetStaffGrid(Me), C1.Win.C1FlexGrid.C1FlexGrid), Global.StringTable.StringTable.GetMessageText(320574), True))

        If useBcc Then
            ' In BCC mode one email is sent, so the count becomes 1, or 0 when no row is flagged.
            recipientCount = If(recipientCount > 0, 1, 0)
        End If

        blnConfirmed = False

        If blnAttachmentsFound Then
            ' TotalFilesize is at most 1 here, so this prompt can only appear in per-row mode with
            ' more than 10 recipients.
            If TotalFilesize * recipientCount > 10 Then
                sCheckMessage = ""
                blnConfirmed = True
                Dim estimatedTime As Single = TotalFilesize * recipientCount
                ' Estimate: size × count ÷ 0.125 ÷ 60, e.g. 0.8 MB × 20 = 16, 16 ÷ 0.125 = 128,
                ' 128 ÷ 60 ≈ 2.13.
                estimatedTime = estimatedTime / 0.125
                estimatedTime /= 60
                sCheckMessage = ""
                sCheckMessage = CStr(ConcatTwoStrings(sCheckMessage, GetStringResource(890718)))
                sCheckMessage = sCheckMessage & estimatedTime.ToString(CStr(GetStringResource(17134))) & CStr(GetStringResource(890786))
                sCheckMessage = CStr(ConcatTwoStrings(sCheckMessage, Global.StringTable.StringTable.GetMessageText(12150)))
                sCheckMessage = CStr(ConcatTwoStrings(sCheckMessage, GetStringResource(890816)))
                If Not useBcc Then
                    sCheckMessage = CStr(ConcatTwoStrings(sCheckMessage, GetStringResource(890984)))
                End If
                sCheckMessage = CStr(ConcatFourStrings(sCheckMessage, GetStringResource(767792), CStr(recipientCount), GetStringResource(891146)))
                Dim confirmText As String = sCheckMessage
                ' No is the default button, so pressing Enter cancels the send.
                If Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, confirmText, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
                    Return
                End If
            End If
        End If

        ' The plain count confirmation is shown only when the size-based prompt above did not
        ' appear.
        If Not blnConfirmed Then
            If Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetStringResource(767792)) & CStr(IntToText(recipientCount)) & CStr(GetStringResource(891146)), MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                Return
            End If
        End If

        failedCount = 0
        errorText = ""

        ' All messages go in one call; a false result counts every message as failed and shows the
        ' returned errorText.
        If Global.WelroDex.EmailUtilsv2_0.modAPIEmailsv2_0.Send(_comodMain.BridaToAPIv2_0, Global.WelroDex.Cloud.Session.modSession.Username, MultipleEmails, errorText, 0L) Then
            failedCount = 0
        Else
            Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, errorText, MsgBoxStyle.OkOnly, Nothing)
            failedCount = CountEmailMessages(MultipleEmails)
        End If

        If failedCount <> 0 Then
            Dim failureText As String = Global.StringTable.StringTable.GetMessageText(891248)
            Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, failureText, MsgBoxStyle.OkOnly, Nothing)
        Else
            Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetStringResource(891166)), MsgBoxStyle.OkOnly, Nothing)
        End If

        ' The form is reset after either outcome.
        InitialiseMessageCentre()

    End Sub

End Class
End Namespace
