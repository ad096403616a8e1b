' Partial roster form whose constructor builds its controls, then sets the splitter, skin and
' double buffering.
Namespace WelroDex
Partial Public Class frmNewLookEmailSend
    Inherits WelroDex.frmEmailRoster

    ''' <summary>
    ''' Starts True, so the form reads as cancelled unless something sets it otherwise.
    ''' </summary>
    Public retCancelled As Boolean = True

    Private _rosterItems As List(Of ListViewItem) = New List(Of ListViewItem)

    Private _refreshDelay As Integer = 300

    Private _hasChanges As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        nlSplitterMain.SplitterDistance = 300

        ' Runs after InitializeComponent, once the controls exist.
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        DoubleBuffered = True
    End Sub
End Class
End Namespace
