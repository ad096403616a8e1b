' Wraps the inner date control ndtMain and forwards the text, value, font and sizing properties to
' it. Assigned or typed text goes through setValue, which parses it as a date and rewrites it in a
' short-date format. msInitVal holds the text from when ndtMain gained focus or last changed, and
' the value-changed event is raised against it. The AutoSize flag decides which control's size
' drives the other's.
Namespace WelroDex
Partial Public Class NewuctDate

    ''' <summary>
    ''' Chooses which format string setValue uses and is mirrored into
    ''' ndtMain.UseExtendedDateFormat.
    ''' </summary>
    Private mbUseExtendedFormat As Boolean
    Private mbAutoSize As Boolean

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always), _
      System.ComponentModel.Browsable(True), _
      System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)>
    Public Overrides Property AutoSize() As Boolean
        Get
            Return Me.mbAutoSize
        End Get
        Set(ByVal value As Boolean)
            Me.ndtMain.AutoSize = value
            MyBase.AutoSize = value
            Me.mbAutoSize = value
            ' With auto-size on, this control takes ndtMain's size; with it off, ndtMain's width
            ' follows this control's width instead.
            If value Then
                Me.SetBounds(0, 0, Me.ndtMain.Width, Me.ndtMain.Height, System.Windows.Forms.BoundsSpecified.Size)
            Else
                Me.ndtMain.SetWidth = Me.Width
            End If
            Refresh()
        End Set
    End Property

    Public Overrides Property Value As String
        Get
            Return Me.ndtMain.Text
        End Get
        Set(ByVal value As String)
            setValue(value)
        End Set
    End Property

    Public Property UseExtendedDateFormat As Boolean
        Get
            Return mbUseExtendedFormat
        End Get
        Set(ByVal value As Boolean)
            mbUseExtendedFormat = value
            ndtMain.UseExtendedDateFormat = value
            Refresh()
        End Set
    End Property

    Public Overrides Property Text() As String
        Get
            Return Me.ndtMain.Text
        End Get
        Set(ByVal value As String)
            setValue(value)
        End Set
    End Property

    ''' <summary>
    ''' Both Value and Text setters and the focus-loss handler come here, so text set in code and
    ''' typed text are normalised the same way.
    ''' </summary>
    Private Sub setValue(ByVal strValue As String)
        Dim d As Date
        Try
            d = CDate(strValue)
            If Not mbUseExtendedFormat Then
                Me.ndtMain.Text = Format(d, "d")
            Else
                Me.ndtMain.Text = Format(d, "Short Date")
            End If
        Catch ex As Exception
            Me.ndtMain.Text = ""
            If Me.ndtMain.Text <> msInitVal Then
                msInitVal = Me.ndtMain.Text
                RaiseValueChangedEvent()
            End If
        End Try
    End Sub

    Private Sub ndtMain_DateSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles ndtMain.DateSelected
        msInitVal = ndtMain.Text
        RaiseValueChangedEvent()
    End Sub

    ''' <summary>
    ''' Records the text on entry so a later change can be compared against it.
    ''' </summary>
    Private Sub NewuctDate_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ndtMain.GotFocus
        msInitVal = Me.ndtMain.Text
    End Sub

    ''' <summary>
    ''' Leaving the inner box re-parses and reformats whatever was typed.
    ''' </summary>
    Private Sub NewuctDate_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ndtMain.LostFocus
        setValue(Me.ndtMain.Text)
    End Sub

    Private Sub ndtMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles ndtMain.Resize
        If Me.mbAutoSize Then
            Me.SetBounds(0, 0, Me.ndtMain.Width, Me.ndtMain.Height, System.Windows.Forms.BoundsSpecified.Size)
        End If
    End Sub

    Private Sub NewuctDate_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' In auto-size mode the size comes from ndtMain, so the width is not pushed back to it.
        If mbAutoSize Then Exit Sub
        Me.ndtMain.SetWidth = Me.Width
    End Sub

    Public Overloads Property Font As Font
        Get
            Return Me.ndtMain.Font
        End Get
        Set(value As Font)
            Me.ndtMain.Font = value
        End Set
    End Property

    Public Overrides Function TextControl() As System.Windows.Forms.Control
        Return Me.ndtMain.C1TextBox1
    End Function
End Class
End Namespace
