Option Strict On
Option Explicit On

Namespace WelroDex
''' <summary>
''' Group usercontrol which contains a radio button
''' </summary>
<System.ComponentModel.DefaultEventAttribute("CheckedChanged")> _
<System.ComponentModel.Designer(GetType(RosterDesigners.GroupOptionSnapDesigner))> _
Public Class uctGroupOption

#Region "Members"
    Private mbHideContainer As Boolean
    Private mbIgnoreEvents As Boolean
    Protected mbInitialised As Boolean
    Protected miDisabledControls As New List(Of System.IntPtr)
#End Region

    ''' <summary>
    ''' Checked status of the inner radio button has changed
    ''' </summary>
    Public Event CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Container this user control uses
    ''' </summary>
    Public Overridable Function ContainerControl() As System.Windows.Forms.Control
        '
        ' Return container
        '
        Return grpMain
    End Function

    ''' <summary>
    ''' Fix text propery to display main radio button text
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute( _
        System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            ' The group box shows no caption of its own; the radio button's text stands in for it.
            Return radMain.Text
        End Get
        Set(ByVal Value As String)
            radMain.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Should the container/body grpMain be hidden
    ''' </summary>
    Public Overridable Property HideContainer() As Boolean
        Get
            Return mbHideContainer
        End Get
        Set(ByVal Value As Boolean)
            '
            ' Set flag
            '
            mbHideContainer = Value
            '
            ' hide
            '
            grpMain.Visible = Not HideContainer
        End Set
    End Property

    Public Property [Checked](ByVal DoNotFireEvent As Boolean) As Boolean
        Get
            Return radMain.Checked
        End Get
        Set(ByVal Value As Boolean)

            ' RadioButton raises CheckedChanged inside its setter, so the flag must be set before
            ' the assignment to be seen by the handler.
            mbIgnoreEvents = DoNotFireEvent
            '
            ' Set checked status
            '
            radMain.Checked = Value

            ' Reset so that later clicks raise the event again. If the value does not change, no
            ' event fires and the flag is simply cleared.
            mbIgnoreEvents = False

        End Set
    End Property

    ''' <summary>
    ''' Checked status of inner radio button
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute( _
        System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property [Checked]() As Boolean
        Get
            Return radMain.Checked
        End Get
        Set(ByVal Value As Boolean)
            radMain.Checked = Value
        End Set
    End Property

    ''' <summary>
    ''' Disable the controls inside this control while the radio button is unchecked
    ''' </summary>
    Private Sub uctGroupOption_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged

        If Not AppSettings.ControlHelpers.CaptureInProgress Then

            For iIndex As Integer = 0 To Me.Controls.Count - 1

                If CType(Me.Controls, ControlCollection).Item(iIndex).Equals(radMain) Then

                    Continue For

                ElseIf CType(Me.Controls, ControlCollection).Item(iIndex).Enabled AndAlso Not radMain.Checked Then

                    '
                    ' Add to disabled list AND disable it
                    '
                    miDisabledControls.Add(CType(Me.Controls, ControlCollection).Item(iIndex).Handle)
                    CType(Me.Controls, ControlCollection).Item(iIndex).Enabled = radMain.Checked

                End If


            Next

            ' Each SendToBack moves a control to the bottom, so after both calls grpMain is lowest
            ' and radMain sits just above it, drawn over the group's caption.
            radMain.SendToBack()
            grpMain.SendToBack()
            '
            'Tell as we've done the initialisation stage
            '
            mbInitialised = True

        End If

    End Sub

    ''' <summary>
    ''' Something added to 'our' container
    ''' </summary>
    ''' <param name="sender">Control that has been added</param>
    ''' <param name="e">Control added</param>
    Private Sub uctGroupOption_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        '
        ' Only once initialised
        '
        If mbInitialised Then
            '
            ' If the control being added is not the radio button, disable it if required
            '
            If Not e.Control.Equals(radMain) AndAlso e.Control.Enabled AndAlso Not radMain.Checked Then
                '
                ' Add to disabled list
                '
                miDisabledControls.Add(e.Control.Handle)
                '
                ' Ensure the control that has been added can NOT be clicked on while unchecked
                '
                e.Control.Enabled = False

            End If
            '
            ' Ensure radio button remains on top so it does not get covered
            '
            radMain.SendToBack()
            ' ContainerControl may be overridden, so a derived container is the one sent to the
            ' back.
            ContainerControl().SendToBack()

        End If

    End Sub

    ''' <summary>
    ''' Resize controls appropriatlely
    ''' </summary>
    ''' <param name="sender">Control being resize</param>
    ''' <param name="e">EventAargs</param>
    Private Sub uctGroupOption_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        If Not AppSettings.ControlHelpers.CaptureInProgress Then

            ' The group starts at y=2, so it is 2 pixels shorter than this control, for example
            ' 310x158 gives a 310x156 group.
            grpMain.Size = New Size(CType(Me, Control).Width, CType(Me, Control).Height - 2)
            '
            ' Ensure radio button remains on top so it does not get covered
            '
            radMain.SendToBack()
            grpMain.SendToBack()

        End If

    End Sub

    ''' <summary>
    ''' Uncheck the other group options and enable or disable the controls inside this one
    ''' </summary>
    Private Sub radMain_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radMain.CheckedChanged

        ' RadioButtons only clear each other within one parent, and each group's button sits in
        ' its own control, so siblings are cleared by hand. Unticking never touches other groups.
        If radMain.Checked Then

            Try

                For Each ctlCurrent As Control In Me.Parent.Controls
                    '
                    ' Uncheck any other group option on the same parent
                    '
                    If TypeOf ctlCurrent Is uctGroupOption OrElse TypeOf ctlCurrent Is NewGroupOption Then

                        ' Skipping itself keeps the group that was just ticked from being cleared
                        ' again.
                        If ctlCurrent.Equals(CType(Me, Control)) Then

                            Continue For

                        End If

                        ' This uses the plain Checked property, so each cleared sibling runs its
                        ' own handler, disables its fields and raises its own CheckedChanged.
                        CType(ctlCurrent, uctGroupOption).Checked = False

                    End If

                Next

            Catch ex As Exception

            End Try

        End If

        For Each ctlCurrent As Control In Me.Controls
            '
            ' Enable or disable everything apart from the radio button
            '
            If ctlCurrent.Equals(radMain) Then

                Continue For

            ElseIf AppSettings.ControlHelpers.CaptureInProgress AndAlso ctlCurrent.Equals(ContainerControl()) Then

                Continue For

            End If

            ' This enables every child on ticking, including ones that were enabled before they
            ' were disabled here.
            ctlCurrent.Enabled = radMain.Checked

        Next

        ' Only Checked(True) suppresses the event.
        If Me.mbIgnoreEvents Then

        Else

            RaiseEvent CheckedChanged(Me, New System.EventArgs)

        End If

    End Sub

End Class
End Namespace
