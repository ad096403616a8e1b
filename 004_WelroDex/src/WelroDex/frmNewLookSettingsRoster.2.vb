' Saves the roster publication-change settings for the signed-in user and then rewrites related
' rows on the server. Checkbox states are copied into the user's site record, which is saved
' first. Next, one SQL batch is built from message-table templates: one row for the site-wide
' addresses and, when departments are in use, one more row per department grid row. A second batch
' then adds one row per checked paygroup. Any exception stops the remaining steps and is shown in
' a dialog.
Imports SolriNia.clsDbUpdate
Imports WelroDex.Cloud.Session
Imports C1.Win.C1FlexGrid
Imports ObsaTo.modSportal_SharedClasses


Namespace WelroDex
Partial Public Class frmNewLookSettingsRoster
    Inherits Form

    Public Sub PubRosterChangeSave()

        ' When server changes are disabled, nothing is read or saved and no message appears.
        If DisableChangesToDataOnServer Then Exit Sub


        Try

            Dim u As New Utils
            Dim activeuser As String = Username

            Dim c As cls_WlCustomerSitesList = modSportal.GetSportalSiteRec(activeuser)

            'Set values
            c.EnablePubchange = modSportal_SharedClasses.BoolToYN(nchkPubChangesEnabled.Checked)
            c.TreatFirstPubasPubchange = modSportal_SharedClasses.BoolToYN(nchkFirstPubasChange.Checked)
            c.RequirePubChangeConfirm = modSportal_SharedClasses.BoolToYN(nchkRequireConfirm.Checked)
            c.SendEmailOnPubchange = modSportal_SharedClasses.BoolToYN(nchkSendEmailOrPush.Checked)
            c.SendEmailOnPubchangebyDept = modSportal_SharedClasses.BoolToYN(nchkSCUseDeptsEmail.Checked)
            c.UsePubChangeFooter = modSportal_SharedClasses.BoolToYN(nchkUseFooter.Checked)
            c.PubChangeFooter = txtPubChangeFoot.Text
            ' The record is saved before either SQL batch runs. If a later step throws, this save
            ' has already happened.
            c.DoUpdate(clsDbUpdate.UpdateTypes.Edit)

            Dim strPubFieldInserts As String = StringTable.GetMessageText(946252)
            Dim strPubchangeTableInsert As String = StringTable.GetMessageText(947660) & u.Squote(activeuser) & StringTable.GetMessageText(947808)
            Dim dataupdate As String = CStr(ResolveResourceText(947874))
            Dim datepiece As String = Now.ToString(CStr(ResolveResourceText(16910)))

            ' The template is appended after a separator, and its placeholders are then filled in
            ' by the Replace calls below.
            strPubchangeTableInsert = strPubchangeTableInsert & CStr(ResolveResourceText(12150)) & strPubFieldInserts
            ' Replace works on the whole accumulated string. Each placeholder is therefore
            ' substituted wherever it still remains, and single quotes are doubled so text values
            ' stay inside their literals.
            strPubchangeTableInsert = strPubchangeTableInsert.Replace(StringTable.GetMessageText(798424), activeuser.Replace("'", "''"))
            strPubchangeTableInsert = strPubchangeTableInsert.Replace(CStr(ResolveResourceText(947896)), StringTable.GetMessageText(16318))
            strPubchangeTableInsert = strPubchangeTableInsert.Replace(CStr(ResolveResourceText(947922)), dataupdate)
            strPubchangeTableInsert = strPubchangeTableInsert.Replace(CStr(ResolveResourceText(947946)), ntxtSCSiteEmail.Text.Replace("'", "''"))
            strPubchangeTableInsert = strPubchangeTableInsert.Replace(CStr(ResolveResourceText(947986)), ntxtSCSiteEmailPush.Text.Replace("'", "''"))
            strPubchangeTableInsert = strPubchangeTableInsert.Replace(StringTable.GetMessageText(948024), datepiece)
            strPubchangeTableInsert = strPubchangeTableInsert.Replace(StringTable.GetMessageText(948052), _comodFiles.Access.UserName.Replace("'", "''"))

            If _comodFiles.Depts.Use Then

                ' The loop starts at 1, so row 0 is never read. Each pass appends a fresh
                ' template. Because earlier copies already had their placeholders replaced, the
                ' Replace calls only affect the newest copy. For example, a grid with 3 rows adds
                ' 2 department rows, giving 3 templates in total.
                For i As Integer = 1 To grdSCDeptEmails.Rows.Count - 1

                    ' The department name goes through EscapeSql, while the email and push values
                    ' go through DBValue instead of quote doubling.
                    Dim dept As String = CStr(u.EscapeSql(CStr(grdSCDeptEmails(i, CStr(ResolveResourceText(44968))))))
                    Dim deptEmail As String = CStr(u.DBValue(grdSCDeptEmails(i, CStr(ResolveResourceText(339376)))))
                    Dim deptPush As String = CStr(u.DBValue(grdSCDeptEmails(i, CStr(ResolveResourceText(948078)))))

                    strPubchangeTableInsert = strPubchangeTableInsert & StringTable.GetMessageText(12150) & strPubFieldInserts
                    strPubchangeTableInsert = strPubchangeTableInsert.Replace(CStr(ResolveResourceText(798424)), activeuser.Replace("'", "''"))
                    strPubchangeTableInsert = strPubchangeTableInsert.Replace(CStr(ResolveResourceText(947896)), dept)
                    strPubchangeTableInsert = strPubchangeTableInsert.Replace(CStr(ResolveResourceText(947922)), dataupdate)
                    strPubchangeTableInsert = strPubchangeTableInsert.Replace(StringTable.GetMessageText(947946), deptEmail)
                    strPubchangeTableInsert = strPubchangeTableInsert.Replace(CStr(ResolveResourceText(947986)), deptPush)
                    strPubchangeTableInsert = strPubchangeTableInsert.Replace(StringTable.GetMessageText(948024), datepiece)
                    strPubchangeTableInsert = strPubchangeTableInsert.Replace(CStr(ResolveResourceText(948052)), _comodFiles.Access.UserName.Replace("'", "''"))

                Next

            End If

            ' The site-wide row and all department rows are sent together as a single command.
            RunSportalSqlCommand(strPubchangeTableInsert)

            Dim strPubfieldvalueinserts As String = CStr(ResolveResourceText(948136))
            strPubfieldvalueinserts = CStr(ResolveResourceText(948556))
            strPubfieldvalueinserts = strPubfieldvalueinserts & CStr(ResolveResourceText(73304)) & u.Squote(activeuser)

            For Each item As ListViewItem In lvPaygroups.Items

                ' Only checked items add values. If none are checked, the second command runs with
                ' just the prefix and the quoted user.
                If item.Checked Then
                    Dim itemValues As String = CStr(ResolveResourceText(948674))
                    itemValues = itemValues & StringTable.GetMessageText(948792)
                    itemValues = itemValues & u.Squote(activeuser)
                    itemValues = itemValues & StringTable.GetMessageText(21468) & u.Squote(item.Text)
                    itemValues = itemValues & StringTable.GetMessageText(16844)
                    strPubfieldvalueinserts = strPubfieldvalueinserts & CStr(ResolveResourceText(12150)) & itemValues
                End If

            Next

            ' This batch runs only if the first command returned without throwing.
            RunSportalSqlCommand(strPubfieldvalueinserts)

        Catch ex As Exception
            ' Only the exception message is shown. Steps that completed earlier, such as the
            ' record save, are not undone.
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
        End Try

    End Sub


End Class
End Namespace
