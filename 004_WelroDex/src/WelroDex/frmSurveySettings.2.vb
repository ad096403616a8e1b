' Reads all surveys for the current session user into the form and refreshes the form's dropdown.
' When the form loads, it clears the question area, reads the surveys and drops the department
' filter tab. WriteSurveys saves the same collection that the last read stored in mSurveys.
Namespace WelroDex
Partial Public Class frmSurveySettings
    Inherits System.Windows.Forms.Form

    Protected WithEvents btnPreview As System.Windows.Forms.Button
    Protected WithEvents fpquestion As System.Windows.Forms.FlowLayoutPanel
    Protected WithEvents pnlqButtons As System.Windows.Forms.Panel
    Protected WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents chkSendEmail As uctGroupCheck
    Friend WithEvents txtSendTo As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents dtSendafter As DateTimePicker
    Friend WithEvents Label4 As Label
    Friend WithEvents grdQuestions As C1.Win.C1FlexGrid.C1FlexGrid
    Protected WithEvents btnCopy As Button
    Friend WithEvents chkShowAllQuestions As CheckBox
    Friend WithEvents Label8 As Label
    Friend WithEvents cmbWhenToShowSurvey As ComboBox
    Friend WithEvents chkShowPromptForFirstOrLast As CheckBox
    Friend WithEvents chkForceCompletion As CheckBox

    ''' <summary>
    ''' Holds the survey collection shared by the read and write methods. ReadSurveys replaces it,
    ''' so WriteSurveys needs a prior read or mSurveys is Nothing.
    ''' </summary>
    Dim mSurveys As Surveys

    Private Sub OnFormLoad(sender As Object, e As EventArgs)

        LoadSurveys()
        ' Runs after loading, so the department filter tab is never shown on this form.
        tcMain.TabPages.Remove(tpDeptFilter)

    End Sub

    Public Function ReadSurveys() As Boolean
        Dim tmpReturn As Boolean

        Dim tmpSurveys As New Surveys(Cloud.Session.modSession.Username)

        ' Both branches store the new collection, so mSurveys is replaced even when Read fails;
        ' only the return value tells the two cases apart.
        If tmpSurveys.Read(Surveys.eSurveyStatus.All) Then
            mSurveys = tmpSurveys
            tmpReturn = True
        Else
            mSurveys = tmpSurveys
            tmpReturn = False
        End If

        Return tmpReturn
    End Function
    Public Function WriteSurveys() As Boolean
        mSurveys.Write()

        WriteSurveys = True
    End Function

    Public Function LoadSurveys() As Boolean
        ClearQuestion()
        ' The result of ReadSurveys is not checked, so LoadSurveys returns True either way.
        ReadSurveys()

        LoadDropDown("")

        LoadSurveys = True
    End Function

End Class
End Namespace
