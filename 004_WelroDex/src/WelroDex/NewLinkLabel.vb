Imports System.Drawing
Imports WelroDex.NewLook.Colours

Namespace WelroDex
Public Class NewLinkLabel

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyBase.Cursor = AppSettings.ControlHelpers.GetHandCursor()

        ' Without the rebrand, LinkColor keeps its default.
        If modRebrand.ENABLE_REBRAND Then
            LinkColor = modNewLookColours.REBRAND_MAGENTA
        End If
    End Sub

    ''' <summary>
    ''' Always reports the hand cursor and ignores any assigned cursor; hidden from the designer so
    ''' no Cursor value is written into forms.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Overrides Property Cursor As Cursor
        Get
            Return AppSettings.ControlHelpers.GetHandCursor()
        End Get
        Set(value As Cursor)
            ' Don't allow changing the mouse pointer for these so that users don't see the spinner.
        End Set
    End Property

    Private Sub NewLinkLabel_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        Static resizingFont As Boolean = False

        ' Assigning Me.Font below raises FontChanged again; this flag makes that second call
        ' return at once instead of recursing.
        If resizingFont Then
            resizingFont = False
            Return
        End If

        resizingFont = True

        Dim fontCopy As Font = Me.Font

        AppSettings.ControlHelpers.EnsureMontserratFont(fontCopy)
        Me.Font = fontCopy
        resizingFont = False
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        MyBase.OnMouseEnter(e)

        'Don't let the mouse pointer go for a spin.
        If Not Me.Enabled Then
            Me.OverrideCursor = Nothing
            Return
        End If

        'Change the mouse pointer to a hand so the user doesn't get annoyed.
        Me.OverrideCursor = AppSettings.ControlHelpers.GetHandCursor()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)

        'Set the mouse pointer back to default.
        Me.OverrideCursor = Nothing
    End Sub

    ''' <summary>
    ''' Rechecked on every move, so a label disabled while hovered drops the hand before the pointer
    ''' leaves.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        'Don't let the mouse pointer go for a spin.
        If Not Me.Enabled Then
            Me.OverrideCursor = Nothing
            Return
        End If

        Me.OverrideCursor = AppSettings.ControlHelpers.GetHandCursor()
    End Sub

End Class
End Namespace
