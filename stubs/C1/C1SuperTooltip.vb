' Stand-in for the tooltip component of the C1.Win.C1SuperTooltip library that the program compiles
' against: shows text next to a control through a WinForms ToolTip, after a Popup event that may move it.
Imports System.ComponentModel

Namespace C1.Win.C1SuperTooltip

    Public Class PopupEventArgs
        Inherits CancelEventArgs
        Private ReadOnly _control As Control

        Public Sub New(control As Control, location As Point)
            _control = control
            Me.Location = location
        End Sub

        Public ReadOnly Property Control As Control
            Get
                Return _control
            End Get
        End Property

        ' Where the tip opens, in screen coordinates.
        Public Property Location As Point
    End Class

    Public Delegate Sub PopupEventHandler(sender As Object, e As PopupEventArgs)

    Public Class C1SuperTooltip
        Inherits Component

        Private ReadOnly _tip As New ToolTip()
        Private _shownOn As Control

        Public Event Popup As PopupEventHandler

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ''' <summary>
        ''' Font is stored but never applied to the tip in this stub; in C1SuperTooltip it is the
        ''' default font of the tip's content.
        ''' </summary>
        Public Property Font As Font = Control.DefaultFont

        Public Property IsBalloon As Boolean
            Get
                Return _tip.IsBalloon
            End Get
            Set(value As Boolean)
                _tip.IsBalloon = value
            End Set
        End Property

        ''' <summary>
        ''' The text goes to a WinForms ToolTip and shows as plain text here, whereas C1SuperTooltip
        ''' renders tip text as HTML.
        ''' </summary>
        Public Sub SetToolTip(control As Control, text As String)
            _tip.SetToolTip(control, text)
        End Sub

        Public Function GetToolTip(control As Control) As String
            Return _tip.GetToolTip(control)
        End Function

        Public Sub Show(text As String, control As Control)
            Show(text, control, control.PointToClient(Cursor.Position + New Size(0, 20)))
        End Sub

        ' location is relative to the control.
        Public Sub Show(text As String, control As Control, location As Point)
            Dim e As New PopupEventArgs(control, control.PointToScreen(location))
            RaiseEvent Popup(Me, e)
            If e.Cancel Then Return
            _shownOn = control
            _tip.Show(text, control, control.PointToClient(e.Location))
        End Sub

        Public Sub Hide()
            If _shownOn IsNot Nothing Then _tip.Hide(_shownOn)
            _shownOn = Nothing
        End Sub

        Public Sub Hide(control As Control)
            _tip.Hide(control)
            If control Is _shownOn Then _shownOn = Nothing
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _tip.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
