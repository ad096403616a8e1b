' Holds the survey settings window: its constructor builds the controls, its Dispose releases the
' designer's component container, and its fields keep the controls plus the survey state the form
' works on. A set of shared helpers takes an untyped target, casts it to this form, to a
' Surveys.Survey or to a Control, and reads or writes one member of it. SuspendControlLayout and
' ResumeControlLayout are meant to be called as a pair around a batch of control changes, so that
' layout runs once rather than after every change.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSurveySettings
    Inherits System.Windows.Forms.Form

    Public Sub New()
        ' The base form is built before InitializeComponent runs, so the child controls have a
        ' live form to be added to.
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is still disposed even if disposing the component
        ' container throws.
        Try
            ' Managed components are released only on an explicit Dispose call, where disposing is
            ' True. _components can be Nothing when no component was ever placed in a container.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring these controls WithEvents lets Handles clauses bind to them, and assigning a new
    ''' control to one of these fields moves its handlers to that control.
    ''' </summary>
    Friend WithEvents SurveyNameComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents NewSurveyButton As System.Windows.Forms.Button
    Friend WithEvents FromDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents ToDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateRangeLabel As System.Windows.Forms.Label
    Friend WithEvents MainSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents DeptFilterLabel As System.Windows.Forms.Label
    Friend WithEvents MainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents QuestionsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents QuestionsSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents QuestionButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents RemoveQuestionButton As System.Windows.Forms.Button
    Friend WithEvents NewQuestionButton As System.Windows.Forms.Button
    Friend WithEvents DeptFilterTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents DoneButton As System.Windows.Forms.Button
    Friend WithEvents DeleteSurveyButton As System.Windows.Forms.Button
    Friend WithEvents AddUpdateQuestionButton As System.Windows.Forms.Button
    Friend WithEvents ClearQuestionsButton As System.Windows.Forms.Button
    Friend WithEvents SurveyNameLabel As System.Windows.Forms.Label
    Friend WithEvents SurveyNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UseDeptFilterCheck As uctGroupCheck
    Friend WithEvents DeptFilterListView As System.Windows.Forms.ListView
    Friend WithEvents PreviewButton As System.Windows.Forms.Button
    Friend WithEvents QuestionActionsPanel As System.Windows.Forms.Panel
    Friend WithEvents PrintButton As System.Windows.Forms.Button
    Friend WithEvents SendEmailCheck As uctGroupCheck
    Friend WithEvents SendToTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SendToLabel As System.Windows.Forms.Label
    Friend WithEvents SendAfterLabel As System.Windows.Forms.Label
    Friend WithEvents SendAfterPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents SendEmailLabel As System.Windows.Forms.Label
    Friend WithEvents QuestionsGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents CopyButton As System.Windows.Forms.Button
    Friend WithEvents ShowAllQuestionsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents WhenToShowLabel As System.Windows.Forms.Label
    Friend WithEvents WhenToShowComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ShowPromptFirstOrLastCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ForceCompletionCheck As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Both stay Nothing until a survey list is loaded and a survey is chosen, so code that reads
    ''' them must allow for Nothing.
    ''' </summary>
    Private mySurveys As Surveys = Nothing
    Private _currentSurvey As Surveys.Survey = Nothing
    Private ConfigText As String = "Send email"
    ''' <summary>
    ''' Both flags start False.
    ''' </summary>
    Private isClearingQuestions As Boolean = False
    Private IsSurveyLoading As Boolean = False
    ''' <summary>
    ''' Entries stay ordered by their Integer key in ascending order, and adding a key that is
    ''' already present throws ArgumentException. The field is not created here, so it is Nothing
    ''' until it is assigned.
    ''' </summary>
    Public ListOfSurveyQuestionControls As SortedList(Of Integer, ucSurveyQuestionEntry)
    Public Event GridLoaded As GridLoadedEventHandler

    ''' <summary>
    ''' DirectCast throws InvalidCastException if target is not this form. A target of Nothing casts
    ''' without error and then fails with NullReferenceException on the member access.
    ''' </summary>
    Friend Shared Function GetSendEmailCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSurveySettings).SendEmailCheck
    End Function

    Friend Shared Function GetShowAllQuestionsCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSurveySettings).ShowAllQuestionsCheck
    End Function

    Friend Shared Function GetSurveyName(ByVal target As Object) As Object
        Return DirectCast(target, Surveys.Survey).Name
    End Function

    Friend Shared Function GetSurveyNameTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSurveySettings).SurveyNameTextBox
    End Function

    Friend Shared Sub SetSurveyEndDate(ByVal target As Object, ByVal value As Date)
        DirectCast(target, Surveys.Survey).EndDate = value
    End Sub

    Friend Shared Sub SetSurveyMandatory(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, Surveys.Survey).Mandatory = value
    End Sub

    ''' <summary>
    ''' A value that is not a String throws InvalidCastException, while Nothing is passed through
    ''' and stored as the name.
    ''' </summary>
    Friend Shared Sub SetSurveyName(ByVal target As Object, ByVal value As Object)
        DirectCast(target, Surveys.Survey).Name = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' Because value is typed as eWhentoShow, callers cannot pass a plain Integer under Option
    ''' Strict.
    ''' </summary>
    Friend Shared Sub SetWhenToShow(ByVal target As Object, ByVal value As Surveys.Survey.eWhentoShow)
        DirectCast(target, Surveys.Survey).WhenToShow = value
    End Sub

    Friend Shared Function GetQuestionsSpread(ByVal target As Object) As FlowLayoutPanel
        Return DirectCast(target, frmSurveySettings).fpquestion
    End Function

    ' Layout is held while the chosen question is shown, and laid out once afterwards.
    Friend Shared Sub SuspendControlLayout(ByVal target As Object)
        ' SuspendLayout calls nest, and layout starts again only once every suspend has been
        ' matched by a resume.
        DirectCast(target, Control).SuspendLayout()
    End Sub

    Friend Shared Sub ResumeControlLayout(ByVal target As Object)
        ' Passing True runs any layout that was held back straight away, instead of waiting for
        ' the next layout event.
        DirectCast(target, Control).ResumeLayout(True)
    End Sub
End Class
End Namespace
