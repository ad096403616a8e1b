' Shows qualifications in a checked list box, pre-checking any whose code was passed in, and on OK
' copies the codes of checked rows into SelectedQualifications and returns DialogResult OK. On
' load, an empty staff code lists every entry of _comodFiles.Qualification, showing the name and
' storing the internal code. Otherwise it lists the keys returned by GetQualifications for that
' staff member. Callers read SelectedQualifications after ShowDialog returns OK.
Namespace WelroDex
Public Class frmQualificationsSelect
    ''' <summary>
    ''' Starts empty so Contains works when the caller passes Nothing; a non-null argument replaces
    ''' it with the caller's own list object.
    ''' </summary>
    Dim _Codes As New List(Of String)
    Dim _StaffCode As String
    Public SelectedQualifications As New List(Of String)

    Public Sub New(ByVal QualificationCodes As List(Of String), ByVal StaffCode As String)
        MyBase.New
        InitializeComponent
        If QualificationCodes Is Nothing = False Then
            _Codes = QualificationCodes
        End If
        _StaffCode = StaffCode
    End Sub

    ''' <summary>
    ''' ToString returns Name, so the list shows the name while Code travels with the item.
    ''' </summary>
    Private Class QualificationItem2
        Public Name As String
        Public Code As String
        ' The constructor.
        Public Sub New(ByVal itemName As String, ByVal itemCode As String)
            Me.Name = itemName
            Me.Code = itemCode
        End Sub
        ' This function is called to convert a QualificationItem2
        ' object to text for the ListBox or ComboBox.
        Public Overrides Function ToString() As String
            ' Return the text to display in the list.
            Return Name
        End Function
    End Class

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        'Iterate over the list and add all the checked ones to the selected list
        Dim EndCount As Integer
        ' Count - 1 is the last index; an empty list gives -1, so the loop never runs and nothing
        ' is added.
        EndCount = chkListQualifications.Items.Count - 1
        Dim loopcount As Integer = 0
        Dim thisitem As QualificationItem2

        Do While loopcount <= EndCount

            If chkListQualifications.GetItemChecked(loopcount) = True Then
                ' Every item was added in Load as a QualificationItem2, so this conversion
                ' succeeds.
                thisitem = chkListQualifications.Items(loopcount)
                SelectedQualifications.Add(thisitem.Code)
            End If
            loopcount = loopcount + 1
        Loop

        ' Setting DialogResult on a form shown modally closes it and returns OK to the caller.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub frmQualificationsSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Populate the qualifications list
        Dim DetailDict As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Qualification)
        DetailDict = RosterRules2.StaffRosterHelpers.GetQualifications(WelroDex.Cloud.Session.modSession.Username, _StaffCode)

        Dim ThisKey As String

        Dim loopcount As Integer
        Dim EndCount As Integer
        Dim Selected As Boolean

        ' VB's = treats Nothing as equal to "", so a null staff code also takes this branch.
        If _StaffCode = "" Then
            EndCount = _comodFiles.Qualification.Count - 1
            For loopcount = 0 To EndCount
                ' With no codes given, no row is pre-checked.
                Selected = If(_Codes.Count > 0, _Codes.Contains(_comodFiles.Qualification(loopcount).InternalCode), False)
                chkListQualifications.Items.Add(New QualificationItem2(_comodFiles.Qualification(loopcount).Name, _comodFiles.Qualification(loopcount).InternalCode), Selected)
            Next loopcount
        Else
            EndCount = DetailDict.Count - 1
            For loopcount = 0 To EndCount
                ThisKey = DetailDict.Keys(loopcount)
                Selected = _Codes.Contains(ThisKey)
                ' The key serves as both the displayed name and the stored code.
                chkListQualifications.Items.Add(New QualificationItem2(ThisKey, ThisKey), Selected)
            Next loopcount
        End If

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub
End Class
End Namespace
