Imports WelroDex
Imports RosterPrinting
Imports AppSettings

Namespace PayrollPrinting
    Partial Friend Class PrintOptionsForm
        Inherits RosterPrintForm

        Friend WithEvents nlpnlPays As Panel
        Friend WithEvents nlpnldepts As Panel

        Friend WithEvents nlpnlstandard As Panel

        Public Sub New(text1 As String, text2 As String, text3 As String, text4 As String, text5 As String, printData As clPrintData,
                       Optional option1 As Boolean = False, Optional option2 As Boolean = False,
                       Optional printData2 As clPrintData = Nothing, Optional printData3 As clPrintData = Nothing,
                       Optional text6 As String = "", Optional ownerForm As Form = Nothing,
                       Optional option3 As Boolean = False, Optional option4 As Boolean = False,
                       Optional text7 As String = "", Optional option5 As Boolean = True, Optional option6 As Boolean = True,
                       Optional option7 As Boolean = False, Optional option8 As Boolean = False,
                       Optional departments As List(Of String) = Nothing, Optional option9 As Boolean = False,
                       Optional text8 As String = "", Optional text9 As String = "", Optional option10 As Boolean = False,
                       Optional rosterType As modEnums.enumRosterType = modEnums.enumRosterType.NORMAL_ROSTER)
            InitializeComponent()
            ControlHelpers.ApplyRoundedCorners(Me)
            BuildLayout()
            InitializeForm(text1, text2, text3, text4, text5, printData, option1, option2, printData2, printData3, text6, ownerForm, option3, option4, text7, option5, option6, option7, option8, departments, option9, text8, text9, option10, rosterType)
        End Sub
    End Class
End Namespace
